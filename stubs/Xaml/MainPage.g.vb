' Stand-in for what the Windows-only XAML compiler generates from MainPage.xaml.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated>
Partial Class MainPage
    Friend WithEvents BlueThemeStoryboard As Windows.UI.Xaml.Media.Animation.Storyboard
    Friend WithEvents GreenThemeStoryboard As Windows.UI.Xaml.Media.Animation.Storyboard
    Friend WithEvents RedThemeStoryboard As Windows.UI.Xaml.Media.Animation.Storyboard
    Friend WithEvents tpAppBar As Windows.UI.Xaml.Controls.AppBar
    Friend WithEvents SetWallpaperButton As Windows.UI.Xaml.Controls.Button
    Friend WithEvents RemoveWallpaperButton As Windows.UI.Xaml.Controls.Button
    Friend WithEvents GreenButton As Windows.UI.Xaml.Controls.Button
    Friend WithEvents RedButton As Windows.UI.Xaml.Controls.Button
    Friend WithEvents BlueButton As Windows.UI.Xaml.Controls.Button
    Friend WithEvents btmAppBar As Windows.UI.Xaml.Controls.AppBar
    Friend WithEvents ShuffleButton As Windows.UI.Xaml.Controls.Button
    Friend WithEvents BackgroundImage As Windows.UI.Xaml.Controls.Image
    Friend WithEvents GameGrid As Windows.UI.Xaml.Controls.Grid
    Friend WithEvents OuterEdge As Windows.UI.Xaml.Shapes.Path
    Friend WithEvents InnerSurface As Windows.UI.Xaml.Shapes.Path
    Friend WithEvents WallpaperImage As Windows.UI.Xaml.Controls.Image
    Friend WithEvents GameCanvas As Windows.UI.Xaml.Controls.Canvas

    Public Sub InitializeComponent()
        Windows.UI.Xaml.Application.LoadComponent(Me, New Uri("ms-appx:///MainPage.xaml"))
    End Sub
End Class
