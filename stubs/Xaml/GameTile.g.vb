' Stand-in for what the Windows-only XAML compiler generates from GameTile.xaml.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated>
Partial Class SlideTile
    Friend WithEvents LayoutRoot As Windows.UI.Xaml.Controls.Grid
    Friend WithEvents GameTile As Windows.UI.Xaml.Controls.Viewbox
    Friend WithEvents GameTileCanvas As Windows.UI.Xaml.Controls.Canvas
    Friend WithEvents Rect1 As Windows.UI.Xaml.Shapes.Path
    Friend WithEvents Rect2 As Windows.UI.Xaml.Shapes.Path
    Friend WithEvents Rect3 As Windows.UI.Xaml.Shapes.Path
    Friend WithEvents Rect4 As Windows.UI.Xaml.Shapes.Path
    Friend WithEvents StickerRct As Windows.UI.Xaml.Shapes.Path
    Friend WithEvents NumberTextBlock As Windows.UI.Xaml.Controls.TextBlock
    Friend WithEvents Shine As Windows.UI.Xaml.Shapes.Path
    Friend WithEvents GameTileThumb As Windows.UI.Xaml.Controls.Primitives.Thumb

    Public Sub InitializeComponent()
        Windows.UI.Xaml.Application.LoadComponent(Me, New Uri("ms-appx:///GameTile.xaml"))
    End Sub
End Class
