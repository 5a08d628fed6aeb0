' Draws one map piece as a strip of tiles on a map form and lets the user edit it with the mouse.
' The constructor builds a PictureBox over an off-screen bitmap inside a coloured Panel, adds the
' panel to the form and draws each byte of the piece as an 8x8 tile from a shared tile sheet,
' doubled to 16 pixels. Dragging the panel moves the piece on an 8-by-4 grid, clicking a tile
' changes its byte, and the context menu shows and drives the vertical and compressed flags.
' Position changes are reported through the form's OnPositionChanged, and Detatch removes and
' disposes the controls and drawing objects.
Namespace DungeonMaster
Public Class MapDisplay
    Public WithEvents Container As Panel
    Public WithEvents Display As PictureBox
    Private gDisplay As Graphics
    Public MapItem As LevelInfo.LevelMap.MapItem
    Private Form As frmMap
    ''' <summary>
    ''' Horizontal tiles sit 16 pixels apart; vertical tiles are drawn 16 high but step 18 down the
    ''' strip, leaving a 2-pixel gap between them.
    ''' </summary>
    Public Const SnapWidth As Integer = 16
    Public Const SnapHeight As Integer = 18

    Private ReadOnly BackColor As Color = Color.FromArgb(255, 64, 64, 64)
    Private ReadOnly CompressedBackColor As Color = Color.FromArgb(255, 96, 0, 0)
    Private ReadOnly Highlight As Color = Color.Tan

    Public Event Selected(ByVal sender As MapDisplay, ByVal e As EventArgs)

    ''' <summary>
    ''' One tile sheet shared by every instance; the drawing code reads it as 8x8 tiles, 16 per row.
    ''' </summary>
    Private Shared MapTiles As Bitmap = frmMain.GetResourceImage("MapTiles")

    Sub New(ByVal MapItem As LevelInfo.LevelMap.MapItem, ByVal Form As frmMap)
        Me.MapItem = MapItem
        Display = New PictureBox
        Dim bmp As Bitmap
        If MapItem.Vertical = True Then
            ' Length*18-2 ends the box at the bottom of the last tile: with 3 tiles drawn at y =
            ' 0, 18 and 36, the height is 52. The 128-pixel bitmap covers the largest piece in
            ' either direction: 8 tiles of 16 across, or 4 tiles at an 18-pixel pitch down.
            Me.Display.Size = New Size(MapDisplay.SnapWidth, MapItem.Length * MapDisplay.SnapHeight - 2)
            bmp = New Bitmap(MapDisplay.SnapWidth, 128)
        Else
            Me.Display.Size = New Size(MapItem.Length * MapDisplay.SnapWidth, MapDisplay.SnapWidth)
            bmp = New Bitmap(128, MapDisplay.SnapWidth)
        End If
        gDisplay = Graphics.FromImage(bmp)
        gDisplay.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        gDisplay.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
        Display.Image = bmp
        ' SnapHeight \ 18 is 1, so the picture sits 8 pixels in from the left and 1 down, leaving
        ' a coloured panel margin that serves as the border and drag handle.
        Display.Location = New Point(MapDisplay.SnapWidth \ 2, MapDisplay.SnapHeight \ 18)
        Display.BackColor = Color.Black
        ReDraw()

        Container = New Panel()
        ' The panel is 9 pixels wider and 2 taller than the picture, giving the margin on each
        ' side.
        Container.Size = New Size(Display.Width + MapDisplay.SnapWidth \ 2 + 1, Display.Height + MapDisplay.SnapWidth \ 8)
        SetPosition()
        If MapItem.Compressed = True Then
            Container.BackColor = CompressedBackColor
        Else
            Container.BackColor = BackColor
        End If
        Container.Controls.Add(Display)
        Form.Controls.Add(Container)
        Form.lblBG.SendToBack()
        Me.Form = Form
    End Sub
    Private DragX, DragY As Integer
    Private Sub Container_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Container.MouseDown
        DragX = e.X
        ' DragY is rounded down to the start of the row so that vertical drags are measured in
        ' whole rows from that point.
        DragY = e.Y - (e.Y Mod MapDisplay.SnapHeight)
        Container.Focus()
        If e.Button = MouseButtons.Right AndAlso _menu IsNot Nothing Then
            ' Menu item 0 mirrors the vertical flag and item 1 the compressed flag; the Tag tells
            ' the menu's handlers which piece was clicked.
            _menu.MenuItems(0).Checked = MapItem.Vertical
            _menu.MenuItems(1).Checked = MapItem.Compressed
            _menu.Tag = Me
            _menu.Show(Container, New Point(e.X, e.Y))
        End If
    End Sub

    Dim _menu As ContextMenu
    Public Property Menu() As ContextMenu
        Get
            Return _menu
        End Get
        Set(ByVal value As ContextMenu)
            _menu = value
        End Set
    End Property

    Public Sub ToggleVertical()
        MapItem.ToggleVertical()
        Dim bmp As Bitmap, oldImage As Image, oldGraphics As Graphics
        ' The old image and graphics are kept until the new bitmap is in place and disposed only
        ' afterwards, so the picture never holds a disposed image.
        oldImage = Display.Image
        oldGraphics = gDisplay
        If MapItem.Vertical Then
            Me.Display.Size = New Size(MapDisplay.SnapWidth, MapItem.Length * MapDisplay.SnapHeight - 2)
            bmp = New Bitmap(MapDisplay.SnapWidth, 128)
            ' A vertical piece can hold at most 4 bytes (the grid height), so extra bytes are
            ' dropped before Y is clamped; a 4-byte piece ends up at Y = 0.
            If MapItem.Length > 4 Then
                Do Until MapItem.Length <= 4
                    MapItem.RemoveByte()
                Loop
            End If
            MapItem.Y = Math.Min(MapItem.Y, 4 - mapitemheight)
        Else
            Me.Display.Size = New Size(MapItem.Length * MapDisplay.SnapWidth, MapDisplay.SnapWidth)
            bmp = New Bitmap(128, MapDisplay.SnapWidth)
            ' Turning horizontal only clamps X: a 3-byte piece at X = 7 moves to X = 5.
            MapItem.X = Math.Min(MapItem.X, 8 - mapitemwidth)
        End If
        gDisplay = Graphics.FromImage(bmp)
        gDisplay.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        gDisplay.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
        Display.Image = bmp
        ResizeToFitData()
        SetPosition()
        Form.OnPositionChanged()
        oldGraphics.Dispose()
        oldImage.Dispose()
        ReDraw()
    End Sub
    Public Sub ToggleCompressed()
        ' The piece is cut to one byte before the flag flips, so it always comes out one tile
        ' long.
        Do Until MapItem.Length <= 1
            MapItem.RemoveByte()
        Loop
        MapItem.ToggleCompressed()
        If MapItem.Vertical Then
            Me.Display.Size = New Size(MapDisplay.SnapWidth, MapItem.Length * MapDisplay.SnapHeight - 2)
        Else
            Me.Display.Size = New Size(MapItem.Length * MapDisplay.SnapWidth, MapDisplay.SnapWidth)
        End If
        Container.Size = New Size(Display.Width + MapDisplay.SnapWidth \ 2 + 1, Display.Height + MapDisplay.SnapWidth \ 8)
        ReDraw()
    End Sub


    ''' <summary>
    ''' Number of grid columns the piece covers; mapitemheight gives the rows, and the drag and
    ''' toggle code clamps positions with them.
    ''' </summary>
    Private ReadOnly Property mapitemwidth() As Integer
        Get
            If MapItem.Vertical = True Then
                Return 1
            Else
                Return MapItem.Length
            End If
        End Get
    End Property
    Private ReadOnly Property mapitemheight() As Integer
        Get
            If MapItem.Vertical = True Then
                Return MapItem.Length
            Else
                Return 1
            End If
        End Get
    End Property
    Private Sub Container_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Container.MouseMove
        If e.Button = MouseButtons.Left Then
            ' Integer division truncates toward zero, so a pointer just left of or above the panel
            ' would give 0; the two adjustments below turn that into a one-cell step back.
            Dim dx As Integer = (e.X - DragX) \ MapDisplay.SnapWidth
            Dim dy As Integer = (e.Y - DragY) \ MapDisplay.SnapHeight
            If e.X < 0 Then dx -= 1
            If e.Y < 0 Then dy -= 1

            Dim newx As Integer = MapItem.X + dx
            ' X stays between 0 and 8 minus the width and Y between 0 and 4 minus the height; for
            ' example, a horizontal piece of length 3 can sit at X 0 to 5.
            newx = Math.Max(newx, 0)
            newx = Math.Min(newx, 8 - mapitemwidth)
            MapItem.X = newx
            Dim newy As Integer = MapItem.Y + dy
            newy = Math.Max(newy, 0)
            newy = Math.Min(newy, 4 - mapitemheight)
            MapItem.Y = newy

            ' The panel is moved only after a whole-cell step. Because the panel moves with the
            ' piece, later mouse coordinates are relative to its new place, and DragX/DragY remain
            ' a valid anchor.
            If dx <> 0 OrElse dy <> 0 Then
                SetPosition()
                Form.OnPositionChanged()
            End If
        End If
    End Sub

    Private Sub ReDraw()
        If MapItem.Vertical Then
            DrawVertical()
        Else
            DrawHorizontal()
        End If
        Display.Invalidate()
    End Sub
    Public Sub DrawHorizontal()
        Dim rectSource As New Rectangle(0, 0, 8, 8)
        Dim rectDest As New Rectangle(0, 0, MapDisplay.SnapWidth, MapDisplay.SnapWidth)

        For Index As Integer = 0 To Me.MapItem.Length - 1
            rectDest.X = Index * MapDisplay.SnapWidth
            ' A byte selects a tile by column = byte Mod 16 and row = byte \ 16, each 8 pixels:
            ' &H24 (36) reads from (32, 16).
            rectSource.X = (MapItem.GetByte(Index) Mod (MapDisplay.SnapWidth)) * (MapDisplay.SnapWidth \ 2)
            rectSource.Y = (MapItem.GetByte(Index) \ (MapDisplay.SnapWidth)) * (MapDisplay.SnapWidth \ 2)
            gDisplay.DrawImage(MapTiles, rectDest, rectSource, GraphicsUnit.Pixel)
        Next
    End Sub
    Public Sub DrawVertical()
        Dim rectSource As New Rectangle(0, 0, 8, 8)
        Dim rectDest As New Rectangle(0, 0, MapDisplay.SnapWidth, MapDisplay.SnapWidth)
        For Index As Integer = 0 To Me.MapItem.Length - 1
            rectDest.Y = Index * MapDisplay.SnapHeight
            rectSource.X = (MapItem.GetByte(Index) Mod (MapDisplay.SnapWidth)) * (MapDisplay.SnapWidth \ 2)
            rectSource.Y = (MapItem.GetByte(Index) \ (MapDisplay.SnapWidth)) * (MapDisplay.SnapWidth \ 2)
            gDisplay.DrawImage(MapTiles, rectDest, rectSource, GraphicsUnit.Pixel)
        Next
    End Sub
    Public Sub SetPosition()
        ' Grid cell to pixel position, with a 1-pixel offset inside the form.
        Container.Location = New Point(MapItem.X * MapDisplay.SnapWidth + 1, MapItem.Y * MapDisplay.SnapHeight + 1)
    End Sub

    Private Sub Container_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Container.GotFocus
        ' Focus marks the selected piece; raising Selected tells listeners which piece that is.
        Container.BackColor = Me.Highlight
        RaiseEvent Selected(Me, New EventArgs)
    End Sub
    Private Sub Container_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Container.LostFocus
        If MapItem.Compressed = True Then
            Container.BackColor = Me.CompressedBackColor
        Else
            Container.BackColor = Me.BackColor
        End If
    End Sub
    Public Sub AddTile()

        ' A piece holds at most one byte per grid cell it crosses: 8 across, 4 down.
        If MapItem.Length < If(MapItem.Vertical, 4, 8) Then
            MapItem.AddByte()
            ' The picture is resized before redrawing so that the new tile's area becomes visible;
            ' the bitmap is already large enough.
            ResizeToFitData()
            ReDraw()
        End If
    End Sub
    Private Sub ResizeToFitData()
        If MapItem.Vertical Then
            Me.Display.Size = New Size(MapDisplay.SnapWidth, MapItem.Length * MapDisplay.SnapHeight - 2)
        Else
            Me.Display.Size = New Size(MapItem.Length * MapDisplay.SnapWidth, MapDisplay.SnapWidth)
        End If
        Container.Size = New Size(Display.Width + MapDisplay.SnapWidth \ 2 + 1, Display.Height + MapDisplay.SnapWidth \ 8)
    End Sub
    Public Sub RemoveTile()
        If MapItem.Length > 1 Then
            MapItem.RemoveByte()
            If MapItem.Vertical = True Then
                ' The control shrinks by one tile pitch without a redraw, since the remaining
                ' tiles are unchanged.
                Container.Height = Container.Height - MapDisplay.SnapHeight
                Display.Height = Display.Height - MapDisplay.SnapHeight
            Else
                Container.Width = Container.Width - MapDisplay.SnapWidth
                Display.Width = Display.Width - MapDisplay.SnapWidth
            End If
        End If
    End Sub

    Private Sub Display_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Display.MouseDown
        Dim byteindex As Integer
        Dim tilePitch As Integer
        If MapItem.Vertical = True Then
            tilePitch = MapDisplay.SnapHeight
            ' The byte index comes from the click position along the strip, using the pitch of the
            ' piece's direction.
            byteindex = e.Y \ MapDisplay.SnapHeight
        Else
            tilePitch = MapDisplay.SnapWidth
            byteindex = e.X \ MapDisplay.SnapWidth
        End If
        Dim i As Integer
        If e.Button = MouseButtons.Left Then
            ' i is 0 for the top half of a 16-pixel tile and 1 for the bottom half; clicks in the
            ' 2-pixel gap of a vertical piece give 2 and take the top-half branch.
            i = (e.Y Mod tilePitch) \ 8
            Dim k As Byte = MapItem.GetByte(byteindex)
            ' The four values form two pairs: the bottom half swaps &H24 with &HFB and &H67 with
            ' &HFF, and the top half swaps &H24 with &H67 and &HFB with &HFF. Any other byte
            ' becomes &H24.
            If i = 1 Then
                Select Case (k)
                    Case &H24 : k = &HFB
                    Case &H67 : k = &HFF
                    Case &HFB : k = &H24
                    Case &HFF : k = &H67
                    Case Else : k = &H24
                End Select
            Else
                Select Case (k)
                    Case &H24 : k = &H67
                    Case &H67 : k = &H24
                    Case &HFB : k = &HFF
                    Case &HFF : k = &HFB
                    Case Else : k = &H24
                End Select
            End If
            MapItem.SetByte(byteindex, k)
            ReDraw()
        ElseIf e.Button = MouseButtons.Right Then
            ' A right click steps to the next tile index, with 255 wrapping to 0.
            MapItem.SetByte(byteindex, CByte((MapItem.GetByte(byteindex) + 1) Mod 256))
            ReDraw()
        End If
        ' Taking focus triggers GotFocus, which highlights this piece and raises Selected.
        Container.Focus()
    End Sub
    Public Sub Detatch()
        ' After this call the instance holds disposed objects and must not be drawn or moved
        ' again.
        Form.Controls.Remove(Container)
        gDisplay.Dispose()
        Display.Image.Dispose()
        Container.Dispose()
    End Sub

End Class
End Namespace
