Imports System.IO
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Xunit

''' <summary>
''' Tests that launch the app share the stand-in's window and settings, so they run one at a time.
''' </summary>
<CollectionDefinition("App")>
Public Class AppCollection
End Class

''' <summary>
''' Launches the app as its start command does, and reads and sets the board.
''' </summary>
Public Module Board

    ''' <summary>
    ''' Runs the program's entry point with input as its standard input, in a new local folder unless
    ''' keepFolder, and returns what it printed.
    ''' </summary>
    Public Function Launch(Optional input As String = "", Optional keepFolder As Boolean = False) As String
        If Not keepFolder Then Environment.SetEnvironmentVariable("XDG_DATA_HOME", Directory.CreateTempSubdirectory().FullName)
        Console.SetIn(New StringReader(input))
        Dim output As New StringWriter
        Console.SetOut(output)
        GetType(MainPage).Assembly.EntryPoint.Invoke(Nothing, Nothing)
        Return output.ToString()
    End Function

    Public Function Page() As Page
        Return DirectCast(Window.Current.Content, Frame).Content
    End Function

    Public Function Tiles() As List(Of FrameworkElement)
        Return DirectCast(Page().FindName("GameCanvas"), Canvas).Children.Cast(Of FrameworkElement)().ToList()
    End Function

    Public Function Tile(number As String) As FrameworkElement
        Return Tiles().First(Function(t) DirectCast(t.FindName("NumberTextBlock"), TextBlock).Text = number)
    End Function

    ''' <summary>
    ''' The board row by row, a character a cell: the tile's number, or "." where no tile sits exactly on it.
    ''' </summary>
    Public Function Cells() As String
        Dim grid = ".........".ToCharArray()
        For number = 1 To 8
            Dim left = Canvas.GetLeft(Tile(number)), top = Canvas.GetTop(Tile(number))
            If left Mod 130 = 0 AndAlso top Mod 130 = 0 Then grid(CInt(top / 130 * 3 + left / 130)) = CStr(number)
        Next
        Return New String(grid)
    End Function

    ''' <summary>
    ''' Places the tiles as Cells shows them.
    ''' </summary>
    Public Sub SetCells(grid As String)
        For number = 1 To 8
            Dim cell = grid.IndexOf(CStr(number))
            Canvas.SetLeft(Tile(number), (cell Mod 3) * 130)
            Canvas.SetTop(Tile(number), (cell \ 3) * 130)
        Next
    End Sub

    Public Function Positions() As String
        Return String.Join(" ", Enumerable.Range(1, 8).Select(Function(n) $"{n}@{Canvas.GetLeft(Tile(n))},{Canvas.GetTop(Tile(n))}"))
    End Function
End Module
