' Stand-in for the screen and the pointer of the Windows Runtime: what the window shows, as text, and the
' commands that click a button and drag a tile.
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives
Imports Windows.UI.Xaml.Media
Imports Windows.UI.Xaml.Shapes

Namespace Windows.UI.Xaml

    Public NotInheritable Class Host

        Private Shared Function Shown() As IEnumerable(Of FrameworkElement)
            Return DirectCast(Window.Current.Content, FrameworkElement).Descendants()
        End Function

        Private Shared Function Placed(element As FrameworkElement) As Boolean
            Return element.Values.ContainsKey("Canvas.Left") OrElse element.Values.ContainsKey("Canvas.Top")
        End Function

        Private Shared Function TextOf(element As FrameworkElement) As String
            Return String.Join(" ", element.Descendants().OfType(Of TextBlock)().Select(Function(block) block.Text))
        End Function

        ''' <summary>
        ''' Each named shape's fill, each named image's source, and each element placed on a canvas with
        ''' its text and position; a blank line ends it.
        ''' </summary>
        Public Shared Function Screen() As String
            Dim text As New Text.StringBuilder
            For Each element In Shown()
                Dim shape = TryCast(element, Shape), image = TryCast(element, Image)
                If shape?.Fill IsNot Nothing AndAlso element.Name <> "" Then text.AppendLine($"{element.Name} {DirectCast(shape.Fill, SolidColorBrush).Color}")
                If image IsNot Nothing AndAlso element.Name <> "" Then text.AppendLine($"{element.Name} {If(image.Source?.ToString(), "none")}")
                If Placed(element) Then text.AppendLine($"{TextOf(element)} at {Canvas.GetLeft(element)},{Canvas.GetTop(element)}")
            Next
            Return text.AppendLine().ToString()
        End Function

        ''' <summary>
        ''' click NAME raises Click on the button of that name. drag TEXT DX DY drags the Thumb of the placed
        ''' element that shows TEXT: one DragDelta for each pixel of the longer axis, each with its share.
        ''' </summary>
        Public Shared Sub Execute(command As String)
            Dim words = command.Split(" "c, StringSplitOptions.RemoveEmptyEntries)
            Select Case words.FirstOrDefault()
                Case "click"
                    DirectCast(DirectCast(Window.Current.Content, FrameworkElement).FindName(words(1)), Button).OnClick()
                Case "drag"
                    Dim thumb = Shown().First(Function(element) Placed(element) AndAlso TextOf(element) = words(1)).Descendants().OfType(Of Thumb)().First()
                    Dim dx = CDbl(words(2)), dy = CDbl(words(3))
                    Dim steps = Math.Max(Math.Abs(dx), Math.Abs(dy))
                    For i = 1 To steps
                        thumb.OnDragDelta(New DragDeltaEventArgs(dx / steps, dy / steps))
                    Next
                Case Else
                    Console.WriteLine($"unknown command: {command}")
            End Select
        End Sub
    End Class
End Namespace
