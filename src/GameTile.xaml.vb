' Lets the user drag numbered tiles around a 3-by-3 grid of 130-unit cells on a Canvas, with
' coordinates 0, 130 and 260 on each axis. Each drag event moves the tile two units along
' whichever axis dominates the drag. The tile then hands the same event to the tile directly
' ahead, so a row or column of touching tiles slides together, each tile running the full handler
' in turn. After moving, a tile is clamped to the board, and three block checks snap it back to
' its recorded position when the way ahead is full or crossed by a sliding tile. The shared state
' is the parent Canvas and its Left and Top attached values, which every tile reads and writes.
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Shapes
Imports Windows.UI.Xaml.Controls.Primitives

''' <summary>
''' One tile; apart from its Canvas position, it keeps only the direction of the last decided drag
''' and the position recorded before its last shift.
''' </summary>
Public NotInheritable Class SlideTile
    Inherits UserControl

    'Variables
    Public WriteOnly Property TileNumber As Double
        Set(value As Double)
            ' The Double is converted implicitly to text, so 7 shows as "7"; the property cannot
            ' be read back.
            NumberTextBlock.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Set once on Loaded; every loop casts each child of this Canvas to SlideTile, so the canvas
    ''' must hold only tiles.
    ''' </summary>
    Dim parentCanvas As Canvas
    ''' <summary>
    ''' Top and left of this tile, read just before its latest two-unit shift; the block checks
    ''' compare neighbours against these, so snapping back means returning here.
    ''' </summary>
    Private y As Double
    Private x As Double
    ''' <summary>
    ''' Both sizes are 130, the spacing of grid positions 0, 130 and 260; several horizontal checks
    ''' use TILE_HEIGHT, which gives the same value.
    ''' </summary>
    Dim TILE_HEIGHT As Double = 130
    Dim TILE_WIDTH As Double = 130
    ''' <summary>
    ''' Scratch coordinates written by the neighbour searches; each tile has its own copies, so a
    ''' recursive call on another tile does not overwrite them.
    ''' </summary>
    Dim tl_Y As Double
    Dim tl_X As Double
    Dim tileCW_Y As Double
    Dim tileCW_X As Double
    Dim tY As Double
    Dim tX As Double
    ''' <summary>
    ''' Raw and absolute deltas from the current event; only their signs and which magnitude is
    ''' larger are used, never their size.
    ''' </summary>
    Dim vChange As Double
    Dim hChange As Double
    Dim absVChange As Double
    Dim absHChange As Double
    ''' <summary>
    ''' Fixed movement per drag event, however far the pointer moved; because 130 is a multiple of
    ''' 2, a tile starting on the grid reaches the next cell after exactly 65 events, which keeps
    ''' the exact equality tests working.
    ''' </summary>
    Const SHIFT As Double = 2
    Const LOWER_BOUND As Double = 0
    Const UPPER_BOUND As Double = 260
    ''' <summary>
    ''' Set only when one axis dominates; when both magnitudes are equal, including a zero delta, it
    ''' keeps its previous value and nothing moves, but the block checks still run with that old
    ''' direction.
    ''' </summary>
    Dim drctn As Direction

    ''' <summary>
    ''' Parent is assigned into a Canvas field, so the tile must sit directly in a Canvas.
    ''' </summary>
    Private Sub GameTile_Loaded(sender As Object, e As Windows.UI.Xaml.RoutedEventArgs) Handles Me.Loaded
        parentCanvas = Me.Parent
    End Sub

    ''' <summary>
    ''' Also called directly by a neighbouring tile with a null sender and the pusher's event, so
    ''' every tile in a chain reads the same deltas and takes the same direction.
    ''' </summary>
    Private Sub GameTileThumb_DragDelta(sender As Object, e As DragDeltaEventArgs) Handles GameTileThumb.DragDelta
        vChange = e.VerticalChange
        hChange = e.HorizontalChange
        absVChange = Math.Abs(e.VerticalChange)
        absHChange = Math.Abs(e.HorizontalChange)

        ' Example: a vertical change of 5 and a horizontal change of -3 give 5 > 3 with a positive
        ' vertical, so the tile moves down two units.
        If absVChange > absHChange Then
            If vChange > 0 Then
                drctn = Direction.Down
                MoveTileDownwards(e)

            Else
                drctn = Direction.Up
                MoveTileUpwards(e)

            End If
        ElseIf absHChange > absVChange Then
            If hChange > 0 Then
                drctn = Direction.Right
                MoveTileRight(e)

            Else
                drctn = Direction.Left
                MoveTileLeft(e)

            End If
        End If
        ' Clamping runs before the block checks, so a tile pushed off the edge returns to 0 or 260
        ' first; all three checks then run, and a later one can overwrite where an earlier one
        ' placed the tile.
        KeepInBounds()

        FullTileBlock()
        PartialTileBlock()
        PartialPlusFullTileBlock()

    End Sub

    ''' <summary>
    ''' Handles a blocker two cells ahead: the tile directly ahead is on the grid, and the cell
    ''' beyond it is partly covered by a tile sliding across, so this tile returns to its recorded
    ''' position.
    ''' </summary>
    Private Sub PartialPlusFullTileBlock()
        Select Case drctn
            Case Direction.Up
                For Each tl As SlideTile In parentCanvas.Children
                    tl_X = Canvas.GetLeft(tl)
                    tl_Y = Canvas.GetTop(tl)
                    If tl_X = x And tl_Y = y - TILE_HEIGHT Then
                        For Each tile As SlideTile In parentCanvas.Children
                            tX = Canvas.GetLeft(tile)
                            tY = Canvas.GetTop(tile)
                            ' Example: this tile at (130,260), its neighbour at (130,130) and a
                            ' tile at (200,0) mid-slide; 200 lies between 130 and 260, so top is
                            ' reset to 130+130 = 260.
                            If tY < tl_Y And tY = tl_Y - TILE_HEIGHT And tX > tl_X And tX < tl_X + TILE_WIDTH Then
                                Canvas.SetTop(Me, tl_Y + TILE_HEIGHT)
                                Exit Select

                            ElseIf tY < tl_Y And tY = tl_Y - TILE_HEIGHT And tX < tl_X And tX + TILE_WIDTH > tl_X Then
                                Canvas.SetTop(Me, tl_Y + TILE_HEIGHT)
                                Exit Select

                            End If
                        Next
                    End If
                Next

            Case Direction.Down
                For Each tl As SlideTile In parentCanvas.Children
                    tl_X = Canvas.GetLeft(tl)
                    tl_Y = Canvas.GetTop(tl)
                    If tl_X = x And tl_Y = y + TILE_HEIGHT Then
                        For Each tile As SlideTile In parentCanvas.Children
                            tX = Canvas.GetLeft(tile)
                            tY = Canvas.GetTop(tile)
                            If tY > tl_Y And tY = tl_Y + TILE_HEIGHT And tX > tl_X And tX < tl_X + TILE_WIDTH Then
                                Canvas.SetTop(Me, tl_Y - TILE_HEIGHT)
                                Exit Select

                            ElseIf tY > tl_Y And tY = tl_Y + TILE_HEIGHT And tX < tl_X And tX + TILE_WIDTH > tl_X Then
                                Canvas.SetTop(Me, tl_Y - TILE_HEIGHT)
                                Exit Select

                            End If
                        Next
                    End If
                Next

            Case Direction.Left
                For Each tl As SlideTile In parentCanvas.Children
                    tl_X = Canvas.GetLeft(tl)
                    tl_Y = Canvas.GetTop(tl)
                    If tl_Y = y And tl_X = x - TILE_HEIGHT Then
                        For Each tile As SlideTile In parentCanvas.Children
                            tX = Canvas.GetLeft(tile)
                            tY = Canvas.GetTop(tile)
                            If tX < tl_X And tX = tl_X - TILE_HEIGHT And tY > tl_Y And tY < tl_Y + TILE_WIDTH Then
                                Canvas.SetLeft(Me, tl_X + TILE_HEIGHT)
                                Exit Select

                            ElseIf tX < tl_X And tX = tl_X - TILE_HEIGHT And tY < tl_Y And tY + TILE_WIDTH > tl_Y Then
                                Canvas.SetLeft(Me, tl_X + TILE_HEIGHT)
                                Exit Select

                            End If
                        Next
                    End If
                Next

            Case Direction.Right
                For Each tl As SlideTile In parentCanvas.Children
                    tl_X = Canvas.GetLeft(tl)
                    tl_Y = Canvas.GetTop(tl)
                    If tl_Y = y And tl_X = x + TILE_HEIGHT Then
                        For Each tile As SlideTile In parentCanvas.Children
                            tX = Canvas.GetLeft(tile)
                            tY = Canvas.GetTop(tile)
                            If tX > tl_X And tX = tl_X + TILE_HEIGHT And tY > tl_Y And tY < tl_Y + TILE_WIDTH Then
                                Canvas.SetLeft(Me, tl_X - TILE_HEIGHT)
                                Exit Select

                            ElseIf tX > tl_X And tX = tl_X + TILE_HEIGHT And tY < tl_Y And tY + TILE_WIDTH > tl_Y Then
                                Canvas.SetLeft(Me, tl_X - TILE_HEIGHT)
                                Exit Select

                            End If
                        Next
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Stops this tile when the cell ahead is partly occupied by a tile sliding across it on the
    ''' other axis.
    ''' </summary>
    Private Sub PartialTileBlock()
        Select Case drctn
            Case Direction.Up
                For Each tl As SlideTile In parentCanvas.Children
                    tX = Canvas.GetLeft(tl)
                    tY = Canvas.GetTop(tl)
                    ' There are two overlap cases: the other tile's near edge lies strictly inside
                    ' this column, or the tile starts before the column and reaches past x; an
                    ' exactly aligned tile matches neither.
                    If tY < y And tY = y - TILE_HEIGHT And tX > x And tX < x + TILE_WIDTH Then
                        Canvas.SetTop(Me, tY + TILE_HEIGHT)
                        Exit Select

                    ElseIf tY < y And tY = y - TILE_HEIGHT And tX < x And tX + TILE_WIDTH > x Then
                        Canvas.SetTop(Me, tY + TILE_HEIGHT)
                        Exit Select

                    End If
                Next

            Case Direction.Down
                For Each tl As SlideTile In parentCanvas.Children
                    tX = Canvas.GetLeft(tl)
                    tY = Canvas.GetTop(tl)
                    If tY > y And tY = y + TILE_HEIGHT And tX > x And tX < x + TILE_WIDTH Then
                        Canvas.SetTop(Me, tY - TILE_HEIGHT)
                        Exit Select

                    ElseIf tY > y And tY = y + TILE_HEIGHT And tX < x And tX + TILE_WIDTH > x Then
                        Canvas.SetTop(Me, tY - TILE_HEIGHT)
                        Exit Select

                    End If
                Next

            Case Direction.Left
                For Each tl As SlideTile In parentCanvas.Children
                    tX = Canvas.GetLeft(tl)
                    tY = Canvas.GetTop(tl)
                    If tX < x And tX = x - TILE_HEIGHT And tY > y And tY < y + TILE_WIDTH Then
                        Canvas.SetLeft(Me, tX + TILE_HEIGHT)
                        Exit Select

                    ElseIf tX < x And tX = x - TILE_HEIGHT And tY < y And tY + TILE_WIDTH > y Then
                        ' Example: this tile at (130,130) moving left and a tile at (0,80)
                        ' mid-slide; 80 < 130 and 80+130 = 210 > 130, so left is reset to 0+130 =
                        ' 130.
                        Canvas.SetLeft(Me, tX + TILE_HEIGHT)
                        Exit Select

                    End If
                Next

            Case Direction.Right
                For Each tl As SlideTile In parentCanvas.Children
                    tX = Canvas.GetLeft(tl)
                    tY = Canvas.GetTop(tl)
                    If tX > x And tX = x + TILE_HEIGHT And tY > y And tY < y + TILE_WIDTH Then
                        Canvas.SetLeft(Me, tX - TILE_HEIGHT)
                        Exit Select

                    ElseIf tX > x And tX = x + TILE_HEIGHT And tY < y And tY + TILE_WIDTH > y Then
                        Canvas.SetLeft(Me, tX - TILE_HEIGHT)
                        Exit Select

                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Stops this tile when the tiles ahead fill its row or column to the board edge, so pushing
    ''' cannot make room.
    ''' </summary>
    Private Sub FullTileBlock()
        Select Case drctn
            Case Direction.Up
                For Each tl As SlideTile In parentCanvas.Children
                    tX = Canvas.GetLeft(tl)
                    tY = Canvas.GetTop(tl)
                    ' A single tile lies between this tile and the edge: it is directly above and
                    ' already in the top row.
                    If tX = x And tY = y - TILE_HEIGHT And tY = LOWER_BOUND Then
                        Canvas.SetTop(Me, tY + TILE_HEIGHT)
                        Exit Select

                    ElseIf tX = x And tY = y - TILE_HEIGHT And tY = LOWER_BOUND + TILE_HEIGHT Then
                        ' The neighbour above is in the middle row, so the column is full only if
                        ' another tile also occupies the top cell.
                        For Each secondTile As SlideTile In parentCanvas.Children
                            If Canvas.GetLeft(secondTile) = x And Canvas.GetTop(secondTile) = LOWER_BOUND Then
                                ' Example: this tile at (0,260), a neighbour at (0,130) and
                                ' another at (0,0); top becomes 130+130 = 260, undoing the shift.
                                Canvas.SetTop(Me, tY + TILE_HEIGHT)
                                Exit Select
                            End If
                        Next
                    End If
                Next

            Case Direction.Down
                For Each tl As SlideTile In parentCanvas.Children
                    tX = Canvas.GetLeft(tl)
                    tY = Canvas.GetTop(tl)
                    If tX = x And tY = y + TILE_HEIGHT And tY = UPPER_BOUND Then
                        Canvas.SetTop(Me, tY - TILE_HEIGHT)
                        Exit Select

                    ElseIf tX = x And tY = y + TILE_HEIGHT And tY = LOWER_BOUND + TILE_HEIGHT Then
                        ' The middle-row neighbour below (LOWER_BOUND + TILE_HEIGHT is 130) blocks
                        ' only together with a tile in the bottom row.
                        For Each secondTile As SlideTile In parentCanvas.Children
                            If Canvas.GetLeft(secondTile) = x And Canvas.GetTop(secondTile) = UPPER_BOUND Then
                                Canvas.SetTop(Me, tY - TILE_HEIGHT)
                                Exit Select
                            End If
                        Next
                    End If
                Next

            Case Direction.Left
                For Each tl As SlideTile In parentCanvas.Children
                    tX = Canvas.GetLeft(tl)
                    tY = Canvas.GetTop(tl)
                    If tY = y And tX = x - TILE_WIDTH And tX = LOWER_BOUND Then
                        Canvas.SetLeft(Me, tX + TILE_WIDTH)
                        Exit Select

                    ElseIf tY = y And tX = x - TILE_WIDTH And tX = LOWER_BOUND + TILE_WIDTH Then
                        For Each secondTile As SlideTile In parentCanvas.Children
                            If Canvas.GetTop(secondTile) = y And Canvas.GetLeft(secondTile) = LOWER_BOUND Then
                                Canvas.SetLeft(Me, tX + TILE_WIDTH)
                                Exit Select
                            End If
                        Next
                    End If
                Next

            Case Direction.Right
                For Each tl As SlideTile In parentCanvas.Children
                    tX = Canvas.GetLeft(tl)
                    tY = Canvas.GetTop(tl)
                    If tY = y And tX = x + TILE_HEIGHT And tX = UPPER_BOUND Then
                        Canvas.SetLeft(Me, tX - TILE_HEIGHT)
                        Exit Select

                    ElseIf tY = y And tX = x + TILE_WIDTH And tX = UPPER_BOUND - TILE_WIDTH Then
                        ' UPPER_BOUND - TILE_WIDTH in the test above is also 130, the middle
                        ' column, so this looks for a tile in the last column.
                        For Each secondTile As SlideTile In parentCanvas.Children
                            If Canvas.GetTop(secondTile) = y And Canvas.GetLeft(secondTile) = UPPER_BOUND Then
                                Canvas.SetLeft(Me, tX - TILE_WIDTH)
                                Exit Select
                            End If
                        Next
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Records the position, then shifts only if the tile is exactly in a grid column, so a tile
    ''' stopped partway across cannot start a vertical move; for example, left 128 fails all three
    ''' tests.
    ''' </summary>
    Private Sub MoveTileUpwards(e As DragDeltaEventArgs)
        y = Canvas.GetTop(Me)
        x = Canvas.GetLeft(Me)
        If x = LOWER_BOUND Or x = TILE_WIDTH Or x = UPPER_BOUND Then
            Canvas.SetTop(Me, y - SHIFT)
            ' Pushing uses the recorded y, so the tile found is exactly one cell above the old
            ' position.
            MoveTileAbove(e)
        End If
    End Sub

    ''' <summary>
    ''' Finds at most one tile and runs the whole drag handler on it, which moves it, pushes the
    ''' next tile, clamps it and applies its own block checks before control returns here.
    ''' </summary>
    Private Sub MoveTileAbove(e As DragDeltaEventArgs)
        For Each tl As SlideTile In parentCanvas.Children
            tl_X = Canvas.GetLeft(tl)
            tl_Y = Canvas.GetTop(tl)
            If tl_X = x And tl_Y = y - TILE_HEIGHT Then
                tl.GameTileThumb_DragDelta(Nothing, e)
                Exit Sub
            End If
        Next
    End Sub

    Private Sub MoveTileDownwards(e As DragDeltaEventArgs)
        y = Canvas.GetTop(Me)
        x = Canvas.GetLeft(Me)
        If x = LOWER_BOUND Or x = TILE_WIDTH Or x = UPPER_BOUND Then
            Canvas.SetTop(Me, y + SHIFT)
            MoveTileBelow(e)
        End If
    End Sub

    Private Sub MoveTileBelow(e As DragDeltaEventArgs)
        For Each tl As SlideTile In parentCanvas.Children
            tl_X = Canvas.GetLeft(tl)
            tl_Y = Canvas.GetTop(tl)
            If tl_X = x And tl_Y = y + TILE_HEIGHT Then
                tl.GameTileThumb_DragDelta(Nothing, e)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Horizontal moves require the tile to be exactly in a grid row (0, 130 or 260) before it
    ''' shifts.
    ''' </summary>
    Private Sub MoveTileLeft(e As DragDeltaEventArgs)
        y = Canvas.GetTop(Me)
        x = Canvas.GetLeft(Me)
        If y = LOWER_BOUND Or y = TILE_HEIGHT Or y = UPPER_BOUND Then
            Canvas.SetLeft(Me, x - SHIFT)
            MoveLeftTile(e)
        End If
    End Sub

    ''' <summary>
    ''' The neighbour test uses TILE_HEIGHT as the horizontal step, which equals TILE_WIDTH.
    ''' </summary>
    Private Sub MoveLeftTile(e As DragDeltaEventArgs)
        For Each tl As SlideTile In parentCanvas.Children
            tl_X = Canvas.GetLeft(tl)
            tl_Y = Canvas.GetTop(tl)
            If tl_Y = y And tl_X = x - TILE_HEIGHT Then
                tl.GameTileThumb_DragDelta(Nothing, e)
                Exit Sub
            End If
        Next
    End Sub

    Private Sub MoveTileRight(e As DragDeltaEventArgs)
        y = Canvas.GetTop(Me)
        x = Canvas.GetLeft(Me)
        If y = LOWER_BOUND Or y = TILE_HEIGHT Or y = UPPER_BOUND Then
            Canvas.SetLeft(Me, x + SHIFT)
            MoveRightTile(e)
        End If
    End Sub

    Private Sub MoveRightTile(e As DragDeltaEventArgs)
        For Each tl As SlideTile In parentCanvas.Children
            tl_X = Canvas.GetLeft(tl)
            tl_Y = Canvas.GetTop(tl)
            If tl_Y = y And tl_X = x + TILE_HEIGHT Then
                tl.GameTileThumb_DragDelta(Nothing, e)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Corrects at most one coordinate per call because of the ElseIf chain, which is enough since
    ''' each event moves a tile along one axis. Example: top at 0 moving up becomes -2 and is set
    ''' back to 0.
    ''' </summary>
    Private Sub KeepInBounds()
        If Canvas.GetLeft(Me) < LOWER_BOUND Then
            Canvas.SetLeft(Me, LOWER_BOUND)
        ElseIf Canvas.GetTop(Me) < LOWER_BOUND Then
            Canvas.SetTop(Me, LOWER_BOUND)
        ElseIf Canvas.GetTop(Me) > UPPER_BOUND Then
            Canvas.SetTop(Me, UPPER_BOUND)
        ElseIf Canvas.GetLeft(Me) > UPPER_BOUND Then
            Canvas.SetLeft(Me, UPPER_BOUND)
        ElseIf Canvas.GetTop(Me) = LOWER_BOUND And Canvas.GetLeft(Me) > UPPER_BOUND Then
            Canvas.SetLeft(Me, UPPER_BOUND)
        End If

    End Sub
End Class
