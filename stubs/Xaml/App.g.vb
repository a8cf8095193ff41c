' Stand-in for what the Windows-only XAML compiler generates from App.xaml.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated>
Partial Class App
    Public Sub InitializeComponent()
        Windows.UI.Xaml.Application.LoadComponent(Me, New Uri("ms-appx:///App.xaml"))
    End Sub

    Shared Sub Main()
        Windows.UI.Xaml.Application.Start(Function(p) New App())
    End Sub
End Class
