' Stand-in for the Windows Runtime (Windows.UI, Windows.UI.Xaml.Media, .Media.Animation, .Media.Imaging and
' .Shapes): colours, brushes, images that hold the bytes they were loaded from, and storyboards that apply
' their colour animations at once.
Imports System.Text.RegularExpressions
Imports Windows.Storage.Streams
Imports Windows.UI.Xaml.Media

Namespace Windows.UI

    Public Structure Color
        Public A, R, G, B As Byte

        ''' <summary>
        ''' Reads #AARRGGBB.
        ''' </summary>
        Friend Shared Function Parse(text As String) As Color
            Dim argb = BitConverter.GetBytes(Convert.ToUInt32(text.TrimStart("#"c), 16))
            Return New Color With {.A = argb(3), .R = argb(2), .G = argb(1), .B = argb(0)}
        End Function

        Public Overrides Function ToString() As String
            Return $"#{A:X2}{R:X2}{G:X2}{B:X2}"
        End Function
    End Structure
End Namespace

Namespace Windows.UI.Xaml.Media

    Public Class Brush
        Inherits DependencyObject
    End Class

    Public NotInheritable Class SolidColorBrush
        Inherits Brush
        Public Property Color As Color
    End Class

    Public Class ImageSource
        Inherits DependencyObject
    End Class
End Namespace

Namespace Windows.UI.Xaml.Media.Imaging

    Public NotInheritable Class BitmapImage
        Inherits ImageSource
        Private source As Uri
        Private bytes As Byte()

        Public Property UriSource As Uri
            Get
                Return source
            End Get
            Set(value As Uri)
                source = value
                ' The file is read at once, so a missing one throws here, unlike the Windows
                ' Runtime, which loads it later and raises ImageFailed.
                bytes = IO.File.ReadAllBytes(Application.AppFile(value))
            End Set
        End Property

        Public Sub SetSource(streamSource As IRandomAccessStream)
            Dim buffer As New IO.MemoryStream
            streamSource.AsStream().CopyTo(buffer)
            bytes = buffer.ToArray()
        End Sub

        ''' <summary>
        ''' The uri it was loaded from, if any, and the size of what it holds.
        ''' </summary>
        Public Overrides Function ToString() As String
            If bytes Is Nothing Then Return "empty"
            Return $"{source} {bytes.Length} bytes".TrimStart()
        End Function
    End Class
End Namespace

Namespace Windows.UI.Xaml.Media.Animation

    Public Class Timeline
        Inherits DependencyObject
    End Class

    Public NotInheritable Class ColorAnimation
        Inherits Timeline
        Public Property [To] As Color
    End Class

    Public NotInheritable Class Storyboard
        Inherits Timeline
        Public ReadOnly Property Children As New List(Of Timeline)
        Friend Scope As FrameworkElement

        ''' <summary>
        ''' Sets each animation's To on its target's property path, such as (Shape.Fill).(SolidColorBrush.Color).
        ''' </summary>
        Public Sub Begin()
            ' Each ColorAnimation jumps to its To at once, with no duration or easing, and other
            ' timelines are skipped, unlike the Windows Runtime, which animates over time.
            For Each colorChange In Children.OfType(Of ColorAnimation)()
                Dim target As Object = Scope.FindName(colorChange.GetValue("Storyboard.TargetName"))
                Dim path = Regex.Matches(colorChange.GetValue("Storyboard.TargetProperty"), "\.(\w+)\)").Select(Function(m) m.Groups(1).Value).ToArray()
                For Each name In path.Take(path.Length - 1)
                    target = CallByName(target, name, CallType.Get)
                Next
                CallByName(target, path.Last(), CallType.Let, colorChange.To)
            Next
        End Sub
    End Class
End Namespace

Namespace Windows.UI.Xaml.Shapes

    Public Class Shape
        Inherits FrameworkElement
        Public Property Fill As Brush
    End Class

    Public NotInheritable Class Path
        Inherits Shape
    End Class
End Namespace
