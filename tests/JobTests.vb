Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' One test a job, through the launched app as the start command runs it.
''' </summary>
<Collection("App")>
Public Class JobTests

    Private Shared Function Dealt() As String
        Return String.Concat(Cells().Where(Function(c) c <> "."c).Order())
    End Function

    <Fact>
    Public Sub LaunchDealsEightTilesOnDistinctCells()
        Dim shown = Regex.Matches(Launch(), "^\d at (0|130|260),(0|130|260)$", RegexOptions.Multiline)
        Assert.Equal(8, shown.Select(Function(m) m.Value.Substring(2)).Distinct().Count())
        Assert.Equal("12345678", Dealt())
    End Sub
End Class
