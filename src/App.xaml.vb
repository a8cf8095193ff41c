''' <summary>
''' The start: shows MainPage in a Frame in the window.
''' </summary>
NotInheritable Class App
    Inherits Application

    Protected Overrides Sub OnLaunched(e As Windows.ApplicationModel.Activation.LaunchActivatedEventArgs)
        Dim rootFrame As New Frame
        Window.Current.Content = rootFrame
        rootFrame.Navigate(GetType(MainPage))
        Window.Current.Activate()
    End Sub
End Class
