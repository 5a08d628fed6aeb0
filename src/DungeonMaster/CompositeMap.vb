' Draws a 16-by-8 grid of dungeon rooms into a 128-by-64 bitmap that serves as the panel's
' background, colouring each room by the level that occupies it. It also lets the user select a
' room and place, drag, edit or remove up to ten stair markers for the current level. Rom,
' UnderworldMapIndex and CurrentLevelIndex must be set first. RedrawMap then rebuilds mapData,
' paints every cell from it and repositions the stair icons, in that order, because painting reads
' mapData. Menu and icon events come back to handlers that write stair slots and raise
' EditStairData for the host.
Namespace DungeonMaster

    Public Class CompositeMap

        Inherits Panel

        Sub New()

            MyBase.New()
            InitializeComponent()

        End Sub

        ''' <summary>
        ''' One pixel grid of 8x8 cells per room: 16 columns by 8 rows gives 128 by 64 pixels, drawn
        ''' through gBackground.
        ''' </summary>
        Private background As New Bitmap(128, 64, Imaging.PixelFormat.Format24bppRgb)
        Private gBackground As Graphics = Graphics.FromImage(background)

        ''' <summary>
        ''' Per-room colour codes indexed (column, row): 0 empty, 1 to 9 the level number, 10 where
        ''' two levels overlap, 11 the current level; each value is an index into LevelBrushes.
        ''' </summary>
        Private mapData As Byte(,) = New Byte(15, 7) {}

        ''' <summary>
        ''' Twelve brushes so every mapData value from 0 to 11 has one; index 10 (red) marks
        ''' overlaps and index 11 (white) the current level.
        ''' </summary>
        Private LevelBrushes As Brush() = {Brushes.Black, Brushes.Teal, Brushes.Blue, Brushes.Green, New SolidBrush(Color.FromArgb(128, 128, 0)), New SolidBrush(Color.FromArgb(64, 128, 64)), New SolidBrush(Color.FromArgb(148, 108, 0)), Brushes.DarkGreen, Brushes.CornflowerBlue, Brushes.Gray, Brushes.Red, Brushes.White}

        Private _selection As Point
        ''' <summary>
        ''' Slot of the stair icon last pressed, or -1 when none; the Edit and Remove handlers read
        ''' it.
        ''' </summary>
        Private clickedStairsIndex As Integer = -1
        ''' <summary>
        ''' Cell under the last mouse press of any button, copied to clickedMapLocation when the map
        ''' menu opens.
        ''' </summary>
        Private mapLocationUnderMouse As Point
        Private clickedMapLocation As Point
        Private selectionLabel As Label
        Private stairIcons As CompositeMapStairIcon()

        Private WithEvents menu As New CompositeMapMenu
        Private WithEvents stairMenu As New CompositeMapStairMenu

        Public Sub InitializeComponent()

            selectionLabel = New Label

            selectionLabel.AutoSize = False
            selectionLabel.Text = ""
            selectionLabel.Size = New Size(6, 6)
            selectionLabel.BackColor = Color.Magenta

            Me.Controls.Add(selectionLabel)

            stairIcons = New CompositeMapStairIcon(9) {}

            For index As Integer = 0 To 9
                stairIcons(index) = New CompositeMapStairIcon
                stairIcons(index).StairIndex = index
                stairIcons(index).ContextMenuStrip = stairMenu
                AddHandler stairIcons(index).MouseDown, AddressOf OnClickStairItem
                AddHandler stairIcons(index).DoubleClick, AddressOf OnDoubleClickStairIcon
                AddHandler stairIcons(index).MapLocationPicked, AddressOf OnDragStairItem
                Me.Controls.Add(stairIcons(index))
            Next

            PositionSelectionLabel()
            MyBase.BackgroundImage = background
            Me.ContextMenuStrip = menu

        End Sub

        ''' <summary>
        ''' Rebuilds mapData from the levels of the current underworld map: indexes 2 and 3 use
        ''' quest 2, odd indexes cover levels 7 to 9, even ones levels 1 to 6.
        ''' </summary>
        Private Sub CreateMapData()

            If _Rom Is Nothing Then Return 'still loading

            Dim firstLevel As Byte = 1
            Dim lastLevel As Byte = 6
            Dim quest As Integer = 1

            If _underworldMapIndex = 2 OrElse _underworldMapIndex = 3 Then
                quest = 2
            End If

            If _underworldMapIndex Mod 2 = 1 Then
                firstLevel = 7
                lastLevel = 9
            End If

            ' 128 is the full 16 by 8 array, so every cell starts empty before the levels are
            ' layered in.
            Array.Clear(mapData, 0, 128)

            For level As Byte = firstLevel To lastLevel

                ' level counts from 1 while Level takes a 0-based index.
                Dim lev = _Rom.Level(level - 1, quest)
                ' levelData is read as 8 columns by 4 rows, each byte covering two stacked map
                ' rows.
                Dim levelData = lev.ExtractLevelMap

                ' Shifts the level's columns across the map; with MapOffset 3, level column 5
                ' lands on map column 2, and columns that fall outside 0 to 15 are skipped.
                Dim offset = -lev.MapOffset

                Dim displayLevel = level

                ' CurrentLevelIndex is 1-based like level, so the matching level is painted with
                ' code 11 instead of its number.
                If level = CurrentLevelIndex Then
                    displayLevel = mapValues.currentLevel
                End If

                For x As Integer = 0 To 7

                    If (x + offset < 16) AndAlso (x + offset >= 0) Then

                        For y As Integer = 0 To 3

                            ' &H67 or 255 fills the upper cell (row y*2); a cell that already
                            ' holds a nonzero code becomes 10 to flag the overlap.
                            If (levelData(x, y) = &H67) OrElse (levelData(x, y) = 255) Then
                                If mapData(x + offset, y * 2) Then
                                    mapData(x + offset, y * 2) = 10
                                Else
                                    mapData(x + offset, y * 2) = displayLevel
                                End If
                            End If

                            ' 251 or 255 fills the lower cell (row y*2+1), with the same overlap
                            ' rule; so 255 fills both cells of the pair.
                            If (levelData(x, y) = 251) OrElse (levelData(x, y) = 255) Then
                                If mapData(x + offset, y * 2 + 1) Then
                                    mapData(x + offset, y * 2 + 1) = 10
                                Else
                                    mapData(x + offset, y * 2 + 1) = displayLevel
                                End If
                            End If

                        Next

                    End If

                Next

            Next

        End Sub

        ''' <summary>
        ''' Repaints all 128 cells without per-cell invalidation; RedrawMap invalidates the whole
        ''' panel afterwards.
        ''' </summary>
        Private Sub RenderMap()

            If Rom Is Nothing Then Return

            gBackground.Clear(Color.Transparent)

            For x As Integer = 0 To 15

                For y As Integer = 0 To 7

                    DrawMapRoom(x, y, False)

                Next

            Next

        End Sub

        ''' <summary>
        ''' Repaints only the selected cell and invalidates just its rectangle, for a change to a
        ''' single room.
        ''' </summary>
        Public Sub DrawCurrentMapRoom()

            DrawMapRoom(_selection.X, _selection.Y, True)

        End Sub

        Public Sub RedrawMap()

            CreateMapData()

            RenderMap()

            UpdateStairs()

            Invalidate()

        End Sub

        ''' <summary>
        ''' Paints cell (x, y) as a 6x6 block inset one pixel, plus a 2-pixel stub at the middle of
        ''' each edge whose door is not a wall, so open sides join neighbouring cells visually.
        ''' Rooms are read from the screen list at index x + y*16.
        ''' </summary>
        Private Sub DrawMapRoom(ByVal x As Integer, ByVal y As Integer, ByVal isUpdate As Boolean)

            Dim br As Brush
            Dim screen As Rom.Scrn
            Dim rct As Rectangle

            screen = _Rom.Screen(_underworldMapIndex, x + y * 16)

            rct = New Rectangle(x * 8, y * 8, 8, 8)

            Dim screenRect As New Rectangle(x * 8 + 1, y * 8 + 1, 6, 6)

            br = LevelBrushes(mapData(x, y))

            ' A single-cell update must erase the old block and door stubs first, because the full
            ' redraw is the only path that clears the bitmap.
            If isUpdate Then gBackground.FillRectangle(Brushes.Black, rct)

            gBackground.FillRectangle(br, screenRect)

            If screen.TopDoor <> Rom.Scrn.DoorType.Wall Then
                gBackground.FillRectangle(br, rct.X + 3, rct.Y, 2, 1)
            End If
            If screen.BottomDoor <> Rom.Scrn.DoorType.Wall Then
                gBackground.FillRectangle(br, rct.X + 3, rct.Y + 7, 2, 1)
            End If
            If screen.LeftDoor <> Rom.Scrn.DoorType.Wall Then
                gBackground.FillRectangle(br, rct.X, rct.Y + 3, 1, 2)
            End If
            If screen.RightDoor <> Rom.Scrn.DoorType.Wall Then
                gBackground.FillRectangle(br, rct.X + 7, rct.Y + 3, 1, 2)
            End If

            If isUpdate Then Invalidate(rct)

        End Sub

        ''' <summary>
        ''' Shows each of the ten staircase slots of the current level whose Value is below 128 at
        ''' its cell and hides the rest.
        ''' </summary>
        Public Sub UpdateStairs()

            If _Rom Is Nothing Then Return

            ' CurrentLevelIndex is 1-based, so 0 or less means no level is chosen and stair data
            ' cannot be looked up.
            If _currentLevelIndex < 1 Then Return

            For index As Integer = 0 To 9

                Dim stair As PointB = currentLevel.StairCaseDataRoom(index)

                If stair.Value < 128 Then
                    stairIcons(index).Location = New Point(stair.X * 8, stair.Y * 8)
                    stairIcons(index).Visible = True
                Else
                    stairIcons(index).Visible = False
                End If

            Next

        End Sub

        ''' <summary>
        ''' Same quest rule as CreateMapData: map indexes above 1 belong to quest 2.
        ''' </summary>
        Private ReadOnly Property currentQuest() As Integer
            Get
                If _underworldMapIndex > 1 Then
                    Return 2
                End If
                Return 1
            End Get
        End Property

        Private ReadOnly Property currentLevel() As LevelInfo
            Get
                Return _Rom.Level(_currentLevelIndex - 1, currentQuest)
            End Get
        End Property

        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

            MyBase.OnMouseDown(e)
            ' Integer division by 8 turns pixels into a cell; a press at (37, 20) is cell (4, 2).
            mapLocationUnderMouse = New Point(e.X \ 8, e.Y \ 8)
            If e.Button = Windows.Forms.MouseButtons.Left Then
                SetSelection(e.X \ 8, e.Y \ 8)
            End If

        End Sub

        ''' <summary>
        ''' Puts the new stair in the first slot whose Value is &amp;HFF, at the cell where the map
        ''' menu was opened, then clears that screen's stair descriptor and asks the host to edit
        ''' it. When all ten slots are taken, nothing happens.
        ''' </summary>
        Private Sub OnAddItemClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu.AddButtonClicked

            For index As Integer = 0 To 9
                Dim stair As PointB = currentLevel.StairCaseDataRoom(index)
                If stair.Value = &HFF Then
                    stair.X = clickedMapLocation.X
                    stair.Y = clickedMapLocation.Y
                    stairIcons(index).ShowAt(stair)
                    _Rom.Screen(_underworldMapIndex, stair.Value).ToStairDescriptor.ClearData()
                    Dim stairData As Rom.StairDescriptor = _Rom.Screen(_underworldMapIndex, stair.Value).ToStairDescriptor
                    Dim args As New EditStairDataEventArgs(index, stairData)
                    RaiseEvent EditStairData(Me, args)
                    Exit For
                End If
            Next

        End Sub

        ''' <summary>
        ''' Frees the slot by setting Value to &amp;HFF, the marker the Add handler searches for,
        ''' and forgets the pressed icon.
        ''' </summary>
        Private Sub OnRemoveItemClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles stairMenu.RemoveButtonClicked
            If clickedStairsIndex = -1 Then Exit Sub
            Dim stair As PointB = currentLevel.StairCaseDataRoom(clickedStairsIndex)
            stair.Value = &HFF
            stairIcons(clickedStairsIndex).Visible = False
            clickedStairsIndex = -1
        End Sub

        Private Sub OnEditItemClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles stairMenu.EditButtonClicked
            If clickedStairsIndex = -1 Then Exit Sub
            Dim stair As PointB = currentLevel.StairCaseDataRoom(clickedStairsIndex)
            Dim screen As Rom.Scrn = _Rom.Screen(_underworldMapIndex, stair.Value)
            Dim data As Rom.StairDescriptor = screen.ToStairDescriptor
            Dim args As New EditStairDataEventArgs(clickedStairsIndex, data)
            RaiseEvent EditStairData(Me, args)
        End Sub

        ''' <summary>
        ''' Raised on double-click, so the icon's MouseDown has already stored the slot in
        ''' clickedStairsIndex before this runs.
        ''' </summary>
        Private Sub OnDoubleClickStairIcon(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim stair As PointB = currentLevel.StairCaseDataRoom(DirectCast(sender, CompositeMapStairIcon).StairIndex)
            Dim screen As Rom.Scrn = _Rom.Screen(_underworldMapIndex, stair.Value)
            Dim data As Rom.StairDescriptor = screen.ToStairDescriptor
            Dim args As New EditStairDataEventArgs(clickedStairsIndex, data)
            RaiseEvent EditStairData(Me, args)
        End Sub

        ''' <summary>
        ''' Runs on every press of an icon, including the right press that opens stairMenu, so Edit
        ''' and Remove know which slot they act on.
        ''' </summary>
        Private Sub OnClickStairItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            clickedStairsIndex = DirectCast(sender, CompositeMapStairIcon).StairIndex
        End Sub

        ''' <summary>
        ''' Writes the icon's new cell back into its staircase slot after each step of a drag.
        ''' </summary>
        Private Sub OnDragStairItem(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim icon As CompositeMapStairIcon = CType(sender, CompositeMapStairIcon)
            Dim stair As PointB = currentLevel.StairCaseDataRoom(icon.StairIndex)
            stair.X = icon.MapLocation.X
            stair.Y = icon.MapLocation.Y
        End Sub

        ''' <summary>
        ''' Freezes the cell where the menu was opened, so the Add handler still uses it after the
        ''' mouse has moved onto the menu.
        ''' </summary>
        Private Sub OnMenuOpening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles menu.Opening
            clickedMapLocation = mapLocationUnderMouse
        End Sub

        ''' <summary>
        ''' Clamps to the grid and raises MapRoomSelected only on a real change; SetSelection(20,
        ''' -3) selects (15, 0).
        ''' </summary>
        Public Sub SetSelection(ByVal x As Integer, ByVal y As Integer)

            Dim sel As New Point(Bound(x, 0, 15), Bound(y, 0, 7))

            If sel <> _selection Then
                _selection = sel
                PositionSelectionLabel()
                RaiseEvent MapRoomSelected(Me, New System.EventArgs)
            End If

        End Sub

        Public Event MapRoomSelected(ByVal sender As Object, ByVal e As EventArgs)

        Public Event EditStairData(ByVal sender As Object, ByVal e As EditStairDataEventArgs)

        ''' <summary>
        ''' Places the 6x6 marker over the selected cell's inner block, at the same one-pixel inset
        ''' DrawMapRoom uses.
        ''' </summary>
        Public Sub PositionSelectionLabel()

            selectionLabel.Location = New Point(_selection.X * 8 + 1, _selection.Y * 8 + 1)

        End Sub

        Private Shared Function Bound(ByVal value As Integer, ByVal min As Integer, ByVal max As Integer) As Integer

            If value > max Then
                Return max
            ElseIf value < min Then
                Return min
            End If
            Return value

        End Function

        ''' <summary>
        ''' Names for the special mapData codes; invalid (10) is the overlap code, which is also the
        ''' red brush.
        ''' </summary>
        Enum mapValues As Byte
            currentLevel = 11
            invalid = &HA
            empty = &H0
        End Enum

        Public Function GetMapData(ByVal x As Integer, ByVal y As Integer) As Integer

            Return mapData(x, y)

        End Function

        ''' <summary>
        ''' Reads give Nothing and assignments are ignored; the map bitmap is set through MyBase in
        ''' InitializeComponent and exposed through MapImage.
        ''' </summary>
        Public Overloads Property BackgroundImage() As Image
            Get
                Return Nothing
            End Get
            Set(ByVal value As Image)
            End Set
        End Property

        ''' <summary>
        ''' The live bitmap that gBackground draws into, not a copy, so later redraws change what
        ''' callers hold.
        ''' </summary>
        Public ReadOnly Property MapImage() As Bitmap
            Get
                Return background
            End Get
        End Property

        Public ReadOnly Property SelectedRoom() As Point
            Get
                Return _selection
            End Get
        End Property

        ''' <summary>
        ''' Raw mapData code of the selected room, which can be 10 or 11 as well as a level number.
        ''' </summary>
        Public ReadOnly Property SelectedLevel() As Integer
            Get
                Return mapData(_selection.X, _selection.Y)
            End Get
        End Property

        Private _Rom As Rom

        ''' <summary>
        ''' Setting Rom does not redraw; call RedrawMap afterwards. The same holds for the two index
        ''' properties below.
        ''' </summary>
        Public Property Rom() As Rom
            Get
                Return _Rom
            End Get
            Set(ByVal value As Rom)
                _Rom = value
            End Set
        End Property

        Private _currentLevelIndex As Integer

        Public Property CurrentLevelIndex() As Integer
            Get
                Return _currentLevelIndex
            End Get
            Set(ByVal value As Integer)
                _currentLevelIndex = value
            End Set
        End Property

        Private _underworldMapIndex As Integer

        Public Property UnderworldMapIndex() As Integer
            Get
                Return _underworldMapIndex
            End Get
            Set(ByVal value As Integer)
                _underworldMapIndex = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Carries the staircase slot number and the stair descriptor of its screen to an EditStairData
    ''' handler.
    ''' </summary>
    Public Class EditStairDataEventArgs

        Inherits EventArgs

        Private _Index As Integer
        Private _Data As Rom.StairDescriptor

        Public Sub New(ByVal index As Integer, ByVal data As Rom.StairDescriptor)
            _Index = index
            _Data = data
        End Sub

        Public ReadOnly Property Index() As Integer
            Get
                Return _Index
            End Get
        End Property

        Public ReadOnly Property Data() As Rom.StairDescriptor
            Get
                Return _Data
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One-item map menu that forwards its item's Click as AddButtonClicked, with the menu as
    ''' sender.
    ''' </summary>
    Public Class CompositeMapMenu

        Inherits System.Windows.Forms.ContextMenuStrip


        Public Sub New()

            MyBase.New()
            InitializeComponent()

        End Sub

        Private AddButton As ToolStripMenuItem

        Public Event AddButtonClicked(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub InitializeComponent()

            AddButton = New ToolStripMenuItem("Add Stairway Data")
            AddHandler AddButton.Click, AddressOf OnAddButtonClicked
            Items.Add(AddButton)

        End Sub

        Public Sub OnAddButtonClicked(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent AddButtonClicked(Me, New EventArgs)
        End Sub

    End Class

    ''' <summary>
    ''' Stair icon menu that forwards Edit and Remove clicks as its own events, with the menu as
    ''' sender.
    ''' </summary>
    Public Class CompositeMapStairMenu

        Inherits System.Windows.Forms.ContextMenuStrip

        Public Sub New()

            MyBase.New()

            InitializeComponent()

        End Sub

        Private RemoveButton As ToolStripMenuItem
        Private EditButton As ToolStripMenuItem

        Public Event EditButtonClicked(ByVal sender As Object, ByVal e As EventArgs)
        Public Event RemoveButtonClicked(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub InitializeComponent()

            EditButton = New ToolStripMenuItem("Edit Stairway Data")
            AddHandler EditButton.Click, AddressOf OnEditButtonClicked
            Items.Add(EditButton)

            RemoveButton = New ToolStripMenuItem("Remove Stairway Data")
            AddHandler RemoveButton.Click, AddressOf OnRemoveButtonClicked
            Items.Add(RemoveButton)

        End Sub

        Public Sub OnRemoveButtonClicked(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent RemoveButtonClicked(Me, New EventArgs)
        End Sub

        Public Sub OnEditButtonClicked(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent EditButtonClicked(Me, New EventArgs)
        End Sub

    End Class

    ''' <summary>
    ''' 8x8 stair marker that snaps to map cells while dragged with the left button and shows a
    ''' highlighted image while hovered; hidden until positioned.
    ''' </summary>
    Public Class CompositeMapStairIcon

        Inherits PictureBox

        Private _normalImage As Bitmap = My.Resources.LittleStairs
        Private _hotImage As Bitmap = My.Resources.LittleStairsHot

        Public Sub New()

            MyBase.New()

            Image = _normalImage
            Size = New Size(8, 8)

            Visible = False

        End Sub

        Private _stairIndex As Integer

        Public Property StairIndex() As Integer
            Get
                Return _stairIndex
            End Get
            Set(ByVal value As Integer)
                _stairIndex = value
            End Set
        End Property

        Public Sub ShowAt(ByVal location As PointB)
            Me.Location = New Point(location.X * 8, location.Y * 8)
            Me.Show()
        End Sub

        Private dragTileX As Integer
        Private dragTileY As Integer
        Private dragging As Boolean

        ''' <summary>
        ''' Remembers which of the icon's own cells was grabbed; with an 8x8 icon that is normally
        ''' (0, 0).
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

            MyBase.OnMouseDown(e)

            If e.Button = Windows.Forms.MouseButtons.Left Then
                dragging = True
                dragTileX = e.X \ 8
                dragTileY = e.Y \ 8
            End If

        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

            MyBase.OnMouseUp(e)
            dragging = False

        End Sub

        ''' <summary>
        ''' Measures how many cells the pointer has moved from the grabbed cell. The icon itself
        ''' moves after each step, so later deltas stay relative to its new position.
        ''' </summary>
        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

            MyBase.OnMouseMove(e)

            If dragging Then
                Dim currentTileX As Integer = e.X \ 8
                Dim currentTileY As Integer = e.Y \ 8
                Dim dragdx As Integer = currentTileX - dragTileX
                Dim dragdy As Integer = currentTileY - dragTileY
                ' Integer division truncates toward zero, so e.X = -3 gives cell 0; the extra -1
                ' makes a move just past the left or top edge count as one cell.
                If e.X < 0 Then dragdx -= 1
                If e.Y < 0 Then dragdy -= 1

                If dragdx OrElse dragdy Then

                    ' Turns the cell delta into a target cell, clamped to 0 to 15 across and 0 to
                    ' 7 down.
                    Dim x As Integer = Me.Left \ 8 + dragdx
                    Dim y As Integer = Me.Top \ 8 + dragdy
                    If x < 0 Then x = 0
                    If x > 15 Then x = 15
                    If y < 0 Then y = 0
                    If y > 7 Then y = 7

                    Me.Location = New Point(x * 8, y * 8)
                    RaiseEvent MapLocationPicked(Me, New EventArgs)

                End If
            End If

        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)

            MyBase.OnMouseEnter(e)
            Me.Image = _hotImage

        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)

            MyBase.OnMouseLeave(e)
            Me.Image = _normalImage

        End Sub

        ''' <summary>
        ''' Cell the icon sits in, derived from its pixel position; read by the map after
        ''' MapLocationPicked.
        ''' </summary>
        Public ReadOnly Property MapLocation() As Point
            Get
                Return New Point(Me.Left \ 8, Me.Top \ 8)
            End Get
        End Property

        Public Event MapLocationPicked As EventHandler

    End Class

    ''' <summary>
    ''' Moves any attached control by the raw pixel distance the pointer travels while the left
    ''' button is down, with no grid and no limits.
    ''' </summary>
    Public Class ControlDragger

        Inherits System.ComponentModel.Component

        Private _control As Control

        Public Property Control() As Control
            Get
                Return _control
            End Get
            Set(ByVal value As Control)

                ' Unhooks the previous control first, so a control set twice or swapped out does
                ' not keep firing these handlers.
                If _control Is Nothing = False Then
                    RemoveHandler _control.MouseDown, AddressOf OnMouseDown
                    RemoveHandler _control.MouseMove, AddressOf OnMouseMove
                    RemoveHandler _control.MouseUp, AddressOf OnMouseUp
                End If

                _control = value

                If _control Is Nothing = False Then
                    AddHandler _control.MouseDown, AddressOf OnMouseDown
                    AddHandler _control.MouseMove, AddressOf OnMouseMove
                    AddHandler _control.MouseUp, AddressOf OnMouseUp
                End If

            End Set
        End Property

        Dim dragx As Integer
        Dim dragy As Integer
        Dim dragging As Boolean

        Private Sub OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            dragging = False
        End Sub

        Private Sub OnMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)

            If Not dragging Then Exit Sub

            ' The control moves along with the pointer, so e stays relative to the grab point and
            ' each move applies only the new offset.
            Dim dx As Integer = e.X - dragx
            Dim dy As Integer = e.Y - dragy

            If dx Or dy Then

                Dim pt As Point

                pt = Control.Location
                pt.X += dx
                pt.Y += dy
                Control.Location = pt

            End If

        End Sub

        Private Sub OnMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)

            If e.Button = Windows.Forms.MouseButtons.Left Then
                dragging = True
                dragx = e.X
                dragy = e.Y
            End If

        End Sub

    End Class

End Namespace
