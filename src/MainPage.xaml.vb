' A sliding-tile puzzle page that places eight numbered tiles at random on a 3x3 grid of 130-pixel
' cells, leaving one cell empty, and can reshuffle them. It also lets the user pick a PNG or JPEG
' wallpaper, which is remembered across launches as the single entry in the app's future-access
' list. A Blue, Green or Red theme is saved in local settings. When the page loads it lays out the
' tiles, then restores the theme, then the wallpaper.
Imports Windows.UI.Xaml.Controls
Imports Windows.Storage
Imports Windows.Storage.Pickers
Imports Windows.Storage.AccessCache
Imports Windows.Storage.Streams
Imports Windows.UI.Xaml.Media.Imaging
Public NotInheritable Class MainPage
    Inherits Page
    ''' <summary>
    ''' Holds the chosen cell indexes (0 to 8) in draw order, so tile N sits in cell rndList(N-1);
    ''' LoadTiles expects it to be empty when it starts.
    ''' </summary>
    Private rndList As New List(Of Integer)
    Private gameTile As SlideTile
    Private num, x, y As Integer
    ''' <summary>
    ''' Left and top pixel offsets for the nine cells in row-major order; for example, index 4 is
    ''' (130, 130), the centre cell.
    ''' </summary>
    Private TileCoords As Double()() = {
        New Double() {0, 0}, New Double() {130, 0}, New Double() {260, 0},
        New Double() {0, 130}, New Double() {130, 130}, New Double() {260, 130},
        New Double() {0, 260}, New Double() {130, 260}, New Double() {260, 260}}

    Protected Overrides Sub OnNavigatedTo(e As Windows.UI.Xaml.Navigation.NavigationEventArgs)

    End Sub

    Private Sub MainPage_Loaded(sender As Object, e As Windows.UI.Xaml.RoutedEventArgs) Handles Me.Loaded
        LoadTiles()
        LoadTheme()
        LoadWallpaper()
    End Sub

    Private Sub ShuffleButton_Click(sender As Object, e As Windows.UI.Xaml.RoutedEventArgs) Handles ShuffleButton.Click
        ShuffleTiles()
    End Sub


    Private Async Sub LoadWallpaper()
        ' Only the first entry is read, which works because SetWallpaper keeps at most one entry
        ' in the list.
        Dim fileCount = StorageApplicationPermissions.FutureAccessList.Entries.Count
        If fileCount > 0 Then
            Dim entry = StorageApplicationPermissions.FutureAccessList.Entries.First()
            Dim token = entry.Token
            Try
                Dim file As StorageFile = Await StorageApplicationPermissions.FutureAccessList.GetFileAsync(token)
                Dim rndStream As IRandomAccessStream = Await file.OpenAsync(FileAccessMode.Read)
                Dim bmp As BitmapImage = New BitmapImage()
                bmp.SetSource(rndStream)
                rndStream.Dispose()
                WallpaperImage.Source = bmp
            Catch ex As IO.FileNotFoundException
                ' The stored file was deleted or moved since it was picked, so no wallpaper is shown.
            End Try
        End If
    End Sub

    Private Sub SetWallpaperButton_Click(sender As Object, e As Windows.UI.Xaml.RoutedEventArgs) Handles SetWallpaperButton.Click
        SetWallpaper()
    End Sub

    Private Async Sub SetWallpaper()
        Dim filePicker As FileOpenPicker = New FileOpenPicker
        With filePicker
            .ViewMode = PickerViewMode.Thumbnail
            .SuggestedStartLocation = PickerLocationId.PicturesLibrary
            .FileTypeFilter.Add(".png")
            .FileTypeFilter.Add(".jpg")
            .FileTypeFilter.Add(".jpeg")
        End With
        Dim file As StorageFile = Await filePicker.PickSingleFileAsync()
        If file IsNot Nothing Then
            Dim rndStream As IRandomAccessStream = Await file.OpenAsync(FileAccessMode.Read)
            Dim bmp As BitmapImage = New BitmapImage()
            bmp.SetSource(rndStream)
            rndStream.Dispose()
            WallpaperImage.Source = bmp
            ' Clearing the list before adding keeps a single entry, so LoadWallpaper and
            ' RemoveWallpaper, which look only at the first entry, find this file.
            StorageApplicationPermissions.FutureAccessList.Clear()
            StorageApplicationPermissions.FutureAccessList.Add(file)
        End If
    End Sub

    Private Sub RemoveWallpaperButton_Click(sender As Object, e As Windows.UI.Xaml.RoutedEventArgs) Handles RemoveWallpaperButton.Click
        RemoveWallpaper()
    End Sub

    ''' <summary>
    ''' Forgetting the token means no wallpaper is restored on the next launch; if nothing is
    ''' stored, the current image is left unchanged.
    ''' </summary>
    Public Sub RemoveWallpaper()
        Dim fileCount = StorageApplicationPermissions.FutureAccessList.Entries.Count
        If fileCount > 0 Then
            Dim token = StorageApplicationPermissions.FutureAccessList.Entries.First().Token
            StorageApplicationPermissions.FutureAccessList.Remove(token)
            WallpaperImage.Source = Nothing
        End If
    End Sub

    Private Sub BlueButton_Click(sender As Object, e As Windows.UI.Xaml.RoutedEventArgs) Handles BlueButton.Click
        SetTheme("Blue")
    End Sub

    Private Sub RedButton_Click(sender As Object, e As Windows.UI.Xaml.RoutedEventArgs) Handles RedButton.Click
        SetTheme("Red")
    End Sub

    Private Sub GreenButton_Click(sender As Object, e As Windows.UI.Xaml.RoutedEventArgs) Handles GreenButton.Click
        SetTheme("Green")
    End Sub

    Private Sub LoadTiles()
        Dim rnd As Random = New Random()
        Dim number As Integer = 1

        ' Draws cells until eight distinct ones are chosen, skipping repeated draws; the one cell
        ' never drawn stays empty as the gap. If the list already held eight entries, the loop
        ' would add a ninth and never reach a count of eight.
        Do
            num = rnd.Next(0, 9) ' returns random num up to but not including max set
            If Not rndList.Contains(num) Then
                rndList.Add(num)
            End If
        Loop While rndList.Count <> 8

        ' For example, if the list begins {4, 0}, tile 1 is placed at (130, 130) and tile 2 at (0,
        ' 0).
        For Each i As Integer In rndList
            x = CInt(TileCoords(i)(0))
            y = CInt(TileCoords(i)(1))
            gameTile = New SlideTile
            gameTile.TileNumber = number
            Canvas.SetLeft(gameTile, x)
            Canvas.SetTop(gameTile, y)
            GameCanvas.Children.Add(gameTile)
            number = number + 1
        Next
    End Sub

    ''' <summary>
    ''' Both the list and the canvas are emptied first, so LoadTiles starts with no indexes and the
    ''' old tiles are not left under the new ones.
    ''' </summary>
    Private Sub ShuffleTiles()
        rndList.Clear()
        GameCanvas.Children.Clear()
        LoadTiles()
    End Sub


    Private Sub LoadTheme()
        Dim localSettings As ApplicationDataContainer = ApplicationData.Current.LocalSettings
        ' The container exists only after SetTheme has run at least once, so on a first launch the
        ' default background is kept.
        If localSettings.Containers.ContainsKey("ThemeContainer") Then
            Dim theme As String = CStr(localSettings.Containers("ThemeContainer").Values("ThemeSetting"))
            SetTheme(theme)
        End If
    End Sub


    ''' <summary>
    ''' With the Always disposition, an existing container is opened or a new one is created. A
    ''' string that matches no case gets an image with no source and runs no storyboard, but it is
    ''' still saved.
    ''' </summary>
    Private Sub SetTheme(theme As String)
        Dim localSettings As ApplicationDataContainer = ApplicationData.Current.LocalSettings
        localSettings.CreateContainer("ThemeContainer", ApplicationDataCreateDisposition.Always)
        Dim bitmap = New BitmapImage()
        Select Case theme
            Case "Blue"
                bitmap.UriSource = New Uri(Me.BaseUri, "/Images/BackgroundBlue.png")
                BlueThemeStoryboard.Begin()
            Case "Green"
                bitmap.UriSource = New Uri(Me.BaseUri, "/Images/BackgroundGreen.png")
                GreenThemeStoryboard.Begin()
            Case "Red"
                bitmap.UriSource = New Uri(Me.BaseUri, "/Images/BackgroundRed.png")
                RedThemeStoryboard.Begin()
        End Select
        ' Saving the name lets LoadTheme apply the same theme on the next launch.
        localSettings.Containers("ThemeContainer").Values("ThemeSetting") = theme
        BackgroundImage.Source = bitmap
    End Sub
End Class
