Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Xunit

''' <summary>
''' SlideTile's rules, on a board laid out after launch: a grid as Board.Cells shows it, one tile nudged off
''' its cell ("tile@left,top") where a row says so, then "drag TEXT DX DY" as the host runs it.
''' </summary>
<Collection("App")>
Public Class SlideRuleTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from its own launch.
    ''' </summary>
    Public Sub New()
        Launch()
    End Sub

    ''' <summary>
    ''' The nudge "1@64,0" splits on '@' and ',' into {"1","64","0"}, placing tile 1 at left 64, top
    ''' 0; an empty nudge leaves the grid untouched.
    ''' </summary>
    Private Shared Sub LayOut(grid As String, nudge As String)
        SetCells(grid)
        If nudge <> "" Then
            Dim parts = nudge.Split("@"c, ","c)
            Canvas.SetLeft(Tile(parts(0)), CDbl(parts(1)))
            Canvas.SetTop(Tile(parts(0)), CDbl(parts(2)))
        End If
    End Sub

    ''' <summary>
    ''' Positions are captured before the drag, and any change at all fails the test.
    ''' </summary>
    Private Shared Sub AssertNothingMoves(grid As String, nudge As String, drag As String)
        LayOut(grid, nudge)
        Dim before = Positions()
        Host.Execute("drag " & drag)
        Assert.Equal(before, Positions())
    End Sub

    ''' <summary>
    ''' "12.345678" with "1 65 0": tiles 1 and 2 share the top row with the gap at its end, so both
    ''' shift right, giving ".12345678".
    ''' </summary>
    <Theory>
    <InlineData("12.345678", "1 65 0", ".12345678")>
    <InlineData(".12345678", "2 -65 0", "12.345678")>
    <InlineData("12345678.", "3 0 65", "12.453786")>
    <InlineData("12.345678", "8 0 -65", "12534867.")>
    Public Sub LineWithTheGapAtItsEndMovesAsAChain(grid As String, drag As String, expected As String)
        LayOut(grid, "")
        Host.Execute("drag " & drag)
        Assert.Equal(expected, Cells())
    End Sub

    ''' <summary>
    ''' Tile 1 is dragged up or left out of the top-left corner, and tile 8 down or right out of the
    ''' bottom-right; none of them has a cell to enter.
    ''' </summary>
    <Theory>
    <InlineData("12345678.", "1 0 -20")>
    <InlineData("12345678.", "1 -20 0")>
    <InlineData("1234567.8", "8 0 20")>
    <InlineData("1234567.8", "8 20 0")>
    Public Sub TileAgainstTheEdgeStays(grid As String, drag As String)
        AssertNothingMoves(grid, "", drag)
    End Sub

    ''' <summary>
    ''' The dragged tile's row or column holds no gap, so the whole line returns to its start.
    ''' </summary>
    <Theory>
    <InlineData("12345678.", "1 65 0")>
    <InlineData("12345678.", "3 -65 0")>
    <InlineData("12345678.", "7 0 -65")>
    <InlineData("12345678.", "1 0 65")>
    Public Sub FullLineSnapsBack(grid As String, drag As String)
        AssertNothingMoves(grid, "", drag)
    End Sub

    ''' <summary>
    ''' Tile 1 at left 64 sits between cells 0 and 1, so neither 3 nor 4 may move up into the space
    ''' it half covers.
    ''' </summary>
    <Theory>
    <InlineData("1.2345678", "1@64,0", "3 0 -65")>
    <InlineData("1.2345678", "1@64,0", "4 0 -65")>
    <InlineData("123456.78", "7@64,260", "4 0 65")>
    <InlineData("123.45678", "1@0,64", "4 -65 0")>
    <InlineData("12345.678", "3@260,64", "5 65 0")>
    <InlineData(".12345678", "1@64,0", "6 0 -65")>
    <InlineData("123456.78", "7@64,260", "1 0 65")>
    <InlineData("123.45678", "1@0,64", "5 -65 0")>
    <InlineData("12345.678", "3@260,64", "4 65 0")>
    Public Sub StraddlingTileBlocks(grid As String, nudge As String, drag As String)
        AssertNothingMoves(grid, nudge, drag)
    End Sub

    ''' <summary>
    ''' Tile 8 at left 194 lies between columns 1 and 2, so it is off its column and an upward drag
    ''' leaves it in place.
    ''' </summary>
    <Theory>
    <InlineData("12345678.", "8@194,260", "8 0 -65")>
    <InlineData("12345678.", "6@260,194", "6 -65 0")>
    Public Sub TileOffItsLineDoesNotMoveAlongIt(grid As String, nudge As String, drag As String)
        AssertNothingMoves(grid, nudge, drag)
    End Sub
End Class
