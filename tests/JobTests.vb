Imports System.IO
Imports System.Text.RegularExpressions
Imports Windows.Storage.AccessCache
Imports Windows.UI.Xaml
Imports Xunit

''' <summary>
''' One test a job, through the launched app as the start command runs it.
''' </summary>
<Collection("App")>
Public Class JobTests

    ''' <summary>
    ''' Drops every gap character from the Cells text and sorts what is left, so "1234567.8" becomes
    ''' "12345678"; matching "12345678" means tiles 1 to 8 each occupy exactly one cell.
    ''' </summary>
    Private Shared Function Dealt() As String
        Return String.Concat(Cells().Where(Function(c) c <> "."c).Order())
    End Function

    ''' <summary>
    ''' Each call writes a zero-filled file of exactly size bytes into its own fresh temp folder, so
    ''' the "N bytes" the screen reports identifies which picked file is in use.
    ''' </summary>
    Private Shared Function Picture(extension As String, size As Integer) As String
        Dim picked = Path.Combine(Directory.CreateTempSubdirectory().FullName, "picture" & extension)
        File.WriteAllBytes(picked, New Byte(size - 1) {})
        Return picked
    End Function

    <Fact>
    Public Sub LaunchDealsEightTilesOnDistinctCells()
        ' Only lines of a digit placed on the 0/130/260 grid count; Substring(2) drops the digit
        ' and its space, so eight distinct "at x,y" values mean eight different cells.
        Dim shown = Regex.Matches(Launch(), "^\d at (0|130|260),(0|130|260)$", RegexOptions.Multiline)
        Assert.Equal(8, shown.Select(Function(m) m.Value.Substring(2)).Distinct().Count())
        Assert.Equal("12345678", Dealt())
    End Sub

    <Fact>
    Public Sub ShuffleDealsAgain()
        Launch()
        Dim deals As New HashSet(Of String)
        For i = 1 To 4
            Dim before = Tiles()
            Host.Execute("click ShuffleButton")
            Assert.Equal(8, Tiles().Count)
            ' An empty intersection means no element of the earlier Tiles result survives a
            ' shuffle.
            Assert.Empty(Tiles().Intersect(before))
            Assert.Equal("12345678", Dealt())
            deals.Add(Cells())
        Next
        ' Across four shuffles, at least two must produce different layouts.
        Assert.True(deals.Count > 1)
    End Sub

    <Fact>
    Public Sub DraggedTileSlidesOntoTheGapAndNoFurther()
        Launch()
        ' With the gap last, tile 8 sits directly left of it, so a 130 drag to the right moves it
        ' exactly one cell: index 7 becomes the gap and index 8 holds 8.
        SetCells("12345678.")
        Host.Execute("drag 8 130 0")
        Assert.Equal("1234567.8", Cells())
    End Sub

    <Theory>
    <InlineData("Green", "#FF2E7D32")>
    <InlineData("Red", "#FFB71C1C")>
    <InlineData("Blue", "#FF1E4E9C")>
    Public Sub ThemeColoursTheBoardAndIsRestored(theme As String, colour As String)
        ' RedButton is clicked before the chosen theme, so each theme, Red included, is applied by
        ' a click; the loop then checks the live screen and a relaunch that keeps the folder.
        Launch($"click RedButton{vbLf}click {theme}Button{vbLf}")
        For Each screen In {Host.Screen(), Launch(keepFolder:=True)}
            Assert.Matches($"BackgroundImage ms-appx:///Images/Background{theme}.png \d+ bytes", screen)
            Assert.Contains($"InnerSurface {colour}", screen)
        Next
    End Sub

    <Fact>
    Public Sub PickedWallpaperIsShownAndRestored()
        Launch($"click SetWallpaperButton{vbLf}{Picture(".png", 10)}{vbLf}click SetWallpaperButton{vbLf}{Picture(".jpg", 20)}{vbLf}")
        ' After two picks the access list holds one entry, so the second pick replaces the first
        ' instead of adding to it.
        Assert.Single(StorageApplicationPermissions.FutureAccessList.Entries)
        Assert.Contains("WallpaperImage 20 bytes", Launch(keepFolder:=True))
    End Sub

    <Fact>
    Public Sub CancelledPickKeepsTheWallpaper()
        ' The empty line cancels the second pick and the .txt is the third; both must leave the
        ' 10-byte png in place.
        Launch($"click SetWallpaperButton{vbLf}{Picture(".png", 10)}{vbLf}click SetWallpaperButton{vbLf}{vbLf}click SetWallpaperButton{vbLf}{Picture(".txt", 30)}{vbLf}")
        Assert.Contains("WallpaperImage 10 bytes", Host.Screen())
        Assert.Contains("WallpaperImage 10 bytes", Launch(keepFolder:=True))
    End Sub

    <Fact>
    Public Sub RemovedWallpaperIsForgotten()
        Launch($"click SetWallpaperButton{vbLf}{Picture(".png", 10)}{vbLf}click RemoveWallpaperButton{vbLf}")
        Assert.Contains("WallpaperImage none", Host.Screen())
        Assert.Contains("WallpaperImage none", Launch(keepFolder:=True))
    End Sub

    <Fact>
    Public Sub DeletedWallpaperFileLaunchesWithoutWallpaper()
        Dim picked = Picture(".png", 10)
        Launch($"click SetWallpaperButton{vbLf}{picked}{vbLf}")
        ' The deleted file is gone before the relaunch, so the stored choice has nothing left to
        ' load.
        File.Delete(picked)
        Assert.Contains("WallpaperImage none", Launch(keepFolder:=True))
    End Sub
End Class
