' Drives the main editor window's display of the selected dungeon level and screen. Selecting a
' map cell flows through SelectAndShowScreen into ShowSelectedScreen and UpdateScreenEditor, which
' read CurrentScreen and push its values into togglers, pictures and link labels. The form-wide
' state (CurrentRom, CurrentLevel, CurrentLevelIndex, CurrentScreen, CurrentScreenIndex and
' CurrentScreenStairData) is shared by the handlers here, so CurrentScreen must be set before the
' Update methods run. Editing handlers write back into CurrentScreen or CurrentLevel and then call
' the matching Update or Draw method. Several pictures are drawn into off-screen Graphics objects
' such as gMipMap, gLevelMap and gSubMap and then invalidated so their controls show the new
' pixels.
Namespace DungeonMaster
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps the level's enemy and boss group values onto three-state togglers: A gives 0, B gives
    ''' 1, and any other value gives 2. The ROM level number is one more than CurrentLevelIndex, so
    ''' index 0 reads the groups for level 1. EnemyGroupToggler_ValueChanged and
    ''' BossGroupToggler_ValueChanged convert the states back.
    ''' </summary>
    Private Sub DisplayCurrentLevelEnemyGroups()
        Dim levelEnemyGroup As EnemyGroup = CurrentRom.GetEnemyGroup(CurrentLevelIndex + 1)
        Dim levelBossGroup As EnemyGroup = CurrentRom.GetBossGroup(CurrentLevelIndex + 1)

        If levelEnemyGroup = EnemyGroup.EnemiesA Then
            EnemyGroupToggler.State = 0
        ElseIf levelEnemyGroup = EnemyGroup.EnemiesB Then
            EnemyGroupToggler.State = 1
        Else
            EnemyGroupToggler.State = 2
        End If
        If levelBossGroup = EnemyGroup.BossesA Then
            BossGroupToggler.State = 0
        ElseIf levelBossGroup = EnemyGroup.BossesB Then
            BossGroupToggler.State = 1
        Else
            BossGroupToggler.State = 2
        End If
    End Sub

    Private Sub UpdateFormText()
        ' The title shows the one-based level number, so CurrentLevelIndex 3 shows "Level 4".
        Me.Text = "Dungeon Master - Level " + (CurrentLevelIndex + 1).ToString()
    End Sub

    ''' <summary>
    ''' Fixed dimensions for the owner-drawn entry. DrawItem paints bItems unscaled into this area,
    ''' so these numbers decide how much of that image is visible.
    ''' </summary>
    Private Sub cmnItemList_MeasureItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles cmnItemList.MeasureItem
        e.ItemWidth = 147
        e.ItemHeight = 79
    End Sub


    ''' <summary>
    ''' The image is drawn at (-1, -1), one pixel up and to the left of the drawing surface's
    ''' origin.
    ''' </summary>
    Private Sub cmnItemList_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmnItemList.DrawItem
        ' Mono asks hidden menu items to draw too, and this one paints the whole menu.
        If Not cmnItemList.Visible Then Exit Sub
        'Render the items image on it
        e.Graphics.DrawImageUnscaled(bItems, -1, -1)
    End Sub

    ''' <summary>
    ''' Height matches the mip-map bitmap, but the item area is 12 pixels narrower than the image
    ''' DrawItem paints into it.
    ''' </summary>
    Private Sub cmnItemMap_MeasureItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles cmnItemMap.MeasureItem
        e.ItemWidth = bMipMap.Width - 12
        e.ItemHeight = bMipMap.Height
    End Sub

    Private Sub cmnItemMap_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmnItemMap.DrawItem
        ' Uses the same guard as cmnItemList_DrawItem, so nothing is painted while this menu entry
        ' is hidden.
        If Not cmnItemMap.Visible Then Exit Sub
        e.Graphics.DrawImageUnscaled(bMipMap, 0, 0)
    End Sub

    'Map stuff..

    Private Sub DrawMap()
        CompositeMap.RedrawMap()
    End Sub

    Private Sub DrawCurrentMapRoom()
        CompositeMap.DrawCurrentMapRoom()
    End Sub

    ''' <summary>
    ''' Converts a flat screen index into map coordinates with 16 columns per row, so index 37
    ''' becomes X 5, Y 2.
    ''' </summary>
    Private Sub SelectAndShowScreen(ByVal index As Integer)
        SelectAndShowScreen(index Mod 16, index \ 16)
    End Sub

    ''' <summary>
    ''' Central entry for choosing a room. It marks the cell on the composite map, may switch
    ''' levels, then loads the screen record and refreshes every panel through ShowSelectedScreen.
    ''' </summary>
    Private Sub SelectAndShowScreen(ByVal X As Integer, ByVal Y As Integer)
        CompositeMap.SetSelection(X, Y)

        ' Automatic loading happens only for a SelectedLevel below 10 other than 0. LoadLevel
        ' takes a zero-based index, so SelectedLevel 4 loads index 3. The second argument is true
        ' only when CurrentQuestIndex is 2.
        If Settings.CurrentSettings.AutomaticLevelLoad AndAlso CompositeMap.SelectedLevel < 10 AndAlso CompositeMap.SelectedLevel <> 0 Then
            LoadLevel(CompositeMap.SelectedLevel - 1, CurrentQuestIndex = 2)
        End If

        ' Uses the same 16-per-row numbering as the one-argument overload, so X 5, Y 2 gives 37.
        ' TryFindStairDescriptor and btnGoToDest_LinkClicked compare stair entrances against this
        ' value.
        CurrentScreenIndex = X + Y * 16
        CurrentScreen = CurrentRom.Screen(currentUnderworldMap, X, Y)
        ShowSelectedScreen()
    End Sub

    ''' <summary>
    ''' Refreshes everything derived from CurrentScreen. btnEditLayout_Click calls it again after a
    ''' layout edit without changing the selection.
    ''' </summary>
    Private Sub ShowSelectedScreen()
        CurrentStairs = CurrentScreen.ToStairDescriptor

        DrawLayout(CurrentScreen.Layout, CurrentScreen.Palette, CurrentScreen.RoomIsDark)

        UpdateOptions()
        UpdateItemPicturebox()
        ' The position toggler is set here, and UpdateScreenEditor later redraws the item itself
        ' from the same ItemLocation.
        tglItemPos.State = CurrentScreen.ItemLocation

        ' DrawSelection reads the previous ShowingLayout to erase its outline before it records
        ' this layout index.
        DrawSelection(CurrentScreen.LayoutIndex)

        lblHex.Text = CurrentScreen.ScreenDataString

        Dim blockTile As Point
        ' When no pushable block exists, blockTile keeps its default value and the block is hidden,
        ' so its location does not matter.
        MovableBlock.Visible = CurrentScreen.Layout.TryGetPushableBlockLocation(blockTile)
        ' Block tiles are 16 pixels, and 8 is subtracted on each axis, so tile (3, 2) is placed at
        ' (40, 24).
        MovableBlock.Location = New Point(blockTile.X * 16 - 8, blockTile.Y * 16 - 8)
        MovableBlock.Movable = CurrentScreen.BlockCanMove

        UpdateScreenEditor()
    End Sub

    ''' <summary>
    ''' Copies the screen's door, flag, sound, palette and enemy values into their editors, then
    ''' refreshes the item and stair displays. picEnemies is invalidated only after all three
    ''' EnemyForm values are set, so its next repaint sees them together.
    ''' </summary>
    Private Sub UpdateScreenEditor()
        DrawLeftDoor(CurrentScreen)
        DrawRightDoor(CurrentScreen)
        DrawTopDoor(CurrentScreen)
        DrawBottomDoor(CurrentScreen)

        chkBlock.BoolState = CurrentScreen.BlockCanMove
        chkDark.BoolState = CurrentScreen.RoomIsDark
        tglSound.State = CurrentScreen.Sound

        UpdatePaletteTogglers()

        EnemyForm.EnemyNumber = CurrentScreen.EnemyType
        EnemyForm.EnemyCount = CurrentScreen.EnemyCount
        EnemyForm.AltEnemyFlag = CurrentScreen.AltEnemyFlag
        picEnemies.Invalidate()

        UpdateItemDisplay()

        UpdateStairLinks()
    End Sub

    ''' <summary>
    ''' Chooses which stair controls appear. An item-room descriptor shows the edit link and the
    ''' item picture, a passage descriptor shows the edit and go-to links, and no match hides all
    ''' three. A found descriptor is kept in CurrentScreenStairData for the link handlers.
    ''' </summary>
    Private Sub UpdateStairLinks()
        Dim sd As Rom.StairDescriptor
        If TryFindStairDescriptor(sd) Then
            CurrentScreenStairData = sd
            If sd.IsItemRoom Then

                btnEditScreenStairs.Visible = True
                btnGoToDest.Visible = False

                ' Clearing to transparent first keeps the previous item from showing through the
                ' new one.
                gPassageItemDisplay.Clear(Color.Transparent)
                ' Items sit in a single row of 16-pixel cells, so item 5 is copied from x 80.
                gPassageItemDisplay.DrawImage(itemsBox.Image, New Rectangle(0, 0, 16, 16), New Rectangle(sd.Item * 16, 0, 16, 16), GraphicsUnit.Pixel)

                PassageItemDisplay.Invalidate()
                PassageItemDisplay.Visible = True
            Else
                btnEditScreenStairs.Visible = True
                btnGoToDest.Visible = True
                PassageItemDisplay.Visible = False
            End If
        Else
            btnEditScreenStairs.Visible = False
            btnGoToDest.Visible = False
            PassageItemDisplay.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Scans the level's first ten PointB entries and treats each value under 128 as a screen index
    ''' whose stair data may link to the current screen. The first match wins, and result is left
    ''' untouched when nothing matches.
    ''' </summary>
    Private Function TryFindStairDescriptor(ByRef result As Rom.StairDescriptor) As Boolean
        For i As Integer = 0 To 9
            Dim st As PointB = CurrentLevel(i)
            If st.Value < 128 Then 'Ignore dead ends and doors
                Dim stairData As Rom.StairDescriptor = CurrentRom.Screen(currentUnderworldMap, st.Value).ToStairDescriptor

                'Check to see if this stair descriptor has the same screen coord as one of our enterance/exit points.
                'If it doesn't, ignore it
                If stairData.IsItemRoom Then
                    ' For an item room only Enterance1 is compared, while a passage matches on
                    ' either end.
                    If stairData.Enterance1.Value = CurrentScreenIndex Then
                        result = stairData
                        Return True
                    End If
                Else
                    If stairData.Enterance1.Value = CurrentScreenIndex OrElse stairData.Enterance2.Value = CurrentScreenIndex Then
                        result = stairData
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Redraws the item picture, moves it to the tile chosen by ItemLocation, and decides whether
    ''' the picture or the place-item link is shown.
    ''' </summary>
    Private Sub UpdateItemDisplay()
        gItemSpot.Clear(Color.Transparent)
        gItemSpot.DrawImage(itemsBox.Image, New Rectangle(0, 0, 16, 16), New Rectangle(CurrentScreen.Item * 16, 0, 16, 16), GraphicsUnit.Pixel)
        picItemSpot.Invalidate()

        ' loc.Y sets the horizontal position and loc.X the vertical one, offset by 2 and 6 tiles.
        ' A tile with X 8 and Y 5 lands at (48, 32).
        Dim loc As PointB = CurrentLevel.ItemTile(CurrentScreen.ItemLocation)
        picItemSpot.Location = New Point(16 * (loc.Y - 2), 16 * (loc.X - 6))

        ' The item is hidden when the screen's condition is Never, or when it holds the
        ' Magic_Sword under the Always condition. Otherwise the item is shown and the place-item
        ' link is hidden.
        If CurrentScreen.Options.HasItem = Rom.Scrn.ScreenOptions.Condition.Never OrElse (CurrentScreen.Item = Rom.GameItem.Magic_Sword And CurrentScreen.Options.HasItem = Rom.Scrn.ScreenOptions.Condition.Always) Then
            picItemSpot.Visible = False
            btnPlaceItem.Visible = CurrentScreen.OptionsValue <> 3 'Show the "Place item" link unless the screen is marked as "Never eat reset"
        Else
            picItemSpot.Visible = True
            btnPlaceItem.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Each outline is two nested rectangles one pixel apart, in a mip-map grid of 8 per row with
    ''' 25 by 15 pixel cells. The old layout's outline is redrawn in black before ShowingLayout
    ''' changes, then the new one is drawn in red, so layout 10 is outlined at (50, 15).
    ''' </summary>
    Private Sub DrawSelection(ByVal Index As Integer)
        Dim r As New Rectangle((ShowingLayout Mod 8) * 25, (ShowingLayout \ 8) * 15, 24, 14)

        gMipMap.DrawRectangle(Pens.Black, r)
        r.Inflate(1, 1)
        gMipMap.DrawRectangle(Pens.Black, r)

        ShowingLayout = Index

        ' Undoes the earlier Inflate so the new outline starts at the same 24 by 14 size before it
        ' is moved.
        r.Inflate(-1, -1)
        r.Location = New Point((ShowingLayout Mod 8) * 25, (ShowingLayout \ 8) * 15)

        gMipMap.DrawRectangle(Pens.Red, r)
        r.Inflate(1, 1)
        gMipMap.DrawRectangle(Pens.Red, r)
    End Sub

    ''' <summary>
    ''' The hidden-stair marker shows only when the options flag is set, the block can move and the
    ''' layout actually contains a pushable block. AndAlso skips the layout lookup if either earlier
    ''' test fails.
    ''' </summary>
    Private Sub UpdateOptions()
        OptionToggler.State = CurrentScreen.OptionsValue
        OptionsLabel.Text = Options(OptionToggler.State)

        Dim pushableBlockLocation As Point

        picHiddenStair.Visible = CurrentScreen.Options.HasHiddenStairs AndAlso CurrentScreen.BlockCanMove AndAlso CurrentScreen.Layout.TryGetPushableBlockLocation(pushableBlockLocation)
    End Sub

    Private Sub UpdatePaletteTogglers()
        tglBorderPalette.State = CurrentScreen.BorderPalette
    End Sub

    ''' <summary>
    ''' Item cells are copied into picItem's bitmap at an offset of 2 pixels right and 1 down.
    ''' </summary>
    Private Sub UpdateItemPicturebox()
        ' The sheet has 8 items per row in 20 px cells, so item 11 reads from (60, 20).
        Dim destLoc As New Rectangle(2, 1, 20, 20)
        Dim srcLoc As New Rectangle(0, 0, 20, 20)

        srcLoc.X = (CurrentScreen.Item Mod 8) * 20
        srcLoc.Y = (CurrentScreen.Item \ 8) * 20

        gRoomItem.DrawImage(bItems, destLoc, srcLoc, GraphicsUnit.Pixel)
        picItem.Invalidate()
    End Sub

    ''' <summary>
    ''' Pressing a marker label records it as the item to drag. A press on picMap itself leaves
    ''' ActiveMapItem as it was.
    ''' </summary>
    Private Sub Map_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseDown, lblStart.MouseDown, lblBoss.MouseDown, lblCompass.MouseDown
        'Get Item to drag
        If sender IsNot picMap Then ActiveMapItem = sender
    End Sub

    ''' <summary>
    ''' Converts the pointer position to a map cell that is 16 pixels wide and 8 tall, clamped to
    ''' 0..7 on each axis. e is relative to the sender, so the sender's offset from picMap is added
    ''' first. A label at picMap.Left+32 with e.X 5 gives column 2.
    ''' </summary>
    Private Sub Map_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseMove, lblStart.MouseMove, lblBoss.MouseMove, lblCompass.MouseMove
        'Move item
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso ActiveMapItem IsNot Nothing Then
            Dim ctrl As Control = sender

            Dim x As Integer = e.X + ctrl.Left - picMap.Left
            Dim y As Integer = e.Y + ctrl.Top - picMap.Top

            x = x \ 16
            x = Math.Max(0, Math.Min(x, 7))
            y = y \ 8
            y = Math.Max(0, Math.Min(y, 7))

            Dim p As PointB
            If ActiveMapItem Is lblStart Then p = CurrentLevel.StartPoint
            If ActiveMapItem Is lblBoss Then p = CurrentLevel.BossRoom
            If ActiveMapItem Is lblCompass Then p = CurrentLevel.CompassPointer

            ' The stored X is relative to MapOffset, the inverse of UpdateMarkLabels, which adds
            ' MapOffset back. With MapOffset 2, column 5 is stored as X 3.
            p.X = x - CurrentLevel.MapOffset
            p.Y = y
            UpdateMarkLabels()
        End If
    End Sub

    ''' <summary>
    ''' Keeps each marker's X inside the eight columns visible at the current offset, from
    ''' -MapOffset to -MapOffset+7. With MapOffset 2, X is held to the range -2..5.
    ''' </summary>
    Private Sub CheckMarkBounds()
        Dim p As PointB = CurrentLevel.BossRoom
        p.X = Math.Max(-CurrentLevel.MapOffset, p.X)
        p.X = Math.Min(-CurrentLevel.MapOffset + 7, p.X)
        p = CurrentLevel.CompassPointer
        p.X = Math.Max(-CurrentLevel.MapOffset, p.X)
        p.X = Math.Min(-CurrentLevel.MapOffset + 7, p.X)
        p = CurrentLevel.StartPoint
        p.X = Math.Max(-CurrentLevel.MapOffset, p.X)
        p.X = Math.Min(-CurrentLevel.MapOffset + 7, p.X)
    End Sub

    ''' <summary>
    ''' Places each marker label over its map cell at 16 pixels per column after adding MapOffset
    ''' and 8 pixels per row, with a 4 and 1 pixel inset.
    ''' </summary>
    Private Sub UpdateMarkLabels()
        lblStart.Left = picMap.Left + (CurrentLevel.StartPoint.X + CurrentLevel.MapOffset) * 16 + 4
        lblStart.Top = picMap.Top + CurrentLevel.StartPoint.Y * 8 + 1

        lblBoss.Left = picMap.Left + (CurrentLevel.BossRoom.X + CurrentLevel.MapOffset) * 16 + 4
        lblBoss.Top = picMap.Top + CurrentLevel.BossRoom.Y * 8 + 1

        lblCompass.Left = picMap.Left + (CurrentLevel.CompassPointer.X + CurrentLevel.MapOffset) * 16 + 4
        lblCompass.Top = picMap.Top + CurrentLevel.CompassPointer.Y * 8 + 1
    End Sub

    Public Sub SetOWMap(ByVal Map As Image)
        pnlOffset.BackgroundImage = CompositeMap.MapImage
    End Sub

    ''' <summary>
    ''' Repaints every level-wide display: the offset draggers, the 8 by 4 level map, a transparent
    ''' copy of it for the offset panel, both subscreen maps and the marker labels.
    ''' </summary>
    Public Sub DisplayLevelInfo()

        'Level number
        lblLevel.Text = "Level " + CurrentLevel.LevelNumber.ToString

        'Level map
        OffsetDragger.Value = New Point(-CurrentLevel.MapOffset, 0)
        ' The subscreen dragger shows the subscreen offset relative to the map offset.
        ' SsOffsetDragger_ValueChanged reverses this by adding MapOffset back.
        SsOffsetDragger.Value = New Point(-CurrentLevel.MapOffset + CurrentLevel.SubscreenMapOffset, 0)

        Dim levelMap As Byte(,) = CurrentLevel.ExtractLevelMap()
        Dim r As New Rectangle(0, 0, 8, 8)
        Dim dest As New Rectangle(0, 0, 8, 8)
        ' Each level-map byte picks an 8-pixel tile from bMapTiles, which has 16 tiles per row, so
        ' byte 35 reads from (24, 16).
        For x As Integer = 0 To 7
            dest.X = x * 8
            For y As Integer = 0 To 3
                dest.Y = y * 8

                r.X = (levelMap(x, y) Mod 16) * 8
                r.Y = (levelMap(x, y) \ 16) * 8

                gLevelMap.DrawImage(bMapTiles, dest, r, GraphicsUnit.Pixel)
            Next
        Next

        picMap.Invalidate()
        picTinyMap.Invalidate()

        ' The copy is taken from picMap.Image after the redraw, and black is made transparent so
        ' the map can overlay the offset panel's background.
        Dim Map As New Bitmap(picMap.Image)
        Map.MakeTransparent(Color.Black)
        ' The copy made last time is released; the level map itself stays.
        If picSubmapOffset.Image IsNot Nothing AndAlso picSubmapOffset.Image IsNot bLevelMap Then picSubmapOffset.Image.Dispose()
        picSubmapOffset.Image = Map

        'Subscreen map
        gSubMap.Clear(picSubMap.BackColor)
        gSubMapMini.Clear(picSubMap.BackColor)

        ' Each SubScreenMapByte holds one column, with the top row in bit 7, so a byte of &H90
        ' fills rows 0 and 3. The mini map draws the same cells with 4-pixel rows.
        For x As Integer = 0 To 15
            For y As Integer = 0 To 7
                If CurrentLevel.SubScreenMapByte(x) And (128 >> y) Then
                    gSubMap.FillRectangle(Brushes.Brown, x * 8, y * 8, 7, 7)
                    gSubMapMini.FillRectangle(Brushes.Brown, x * 8, y * 4, 7, 3)
                End If
            Next
        Next

        picSubMap.Invalidate()
        pnlSSOffset.Invalidate()

        'Indicators
        UpdateMarkLabels()
    End Sub

    ''' <summary>
    ''' Toggles the subscreen cell under the pointer and repaints only that cell in both the full
    ''' and mini maps. Positions outside the 16 by 8 grid fall back to column or row 0.
    ''' </summary>
    Private Sub picSubMap_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picSubMap.MouseDown
        Dim X As Integer = e.X \ 8
        Dim Y As Integer = e.Y \ 8

        If X < 0 Or X > 15 Then X = 0
        If Y < 0 Or Y > 7 Then Y = 0

        ' Xor flips the single bit for row Y, so a second click on the same cell clears it.
        CurrentLevel.SubScreenMapByte(X) = CurrentLevel.SubScreenMapByte(X) Xor (128 >> Y)

        Dim br As Brush
        Dim backBrush As Brush
        backBrush = New SolidBrush(picSubMap.BackColor)
        br = backBrush

        If CurrentLevel.SubScreenMapByte(X) And (128 >> Y) Then br = Brushes.Brown

        gSubMap.FillRectangle(br, X * 8, Y * 8, 7, 7)
        gSubMapMini.FillRectangle(br, X * 8, Y * 4, 7, 3)

        ' Only the locally created brush is disposed, because br may point to the shared
        ' Brushes.Brown.
        backBrush.Dispose()

        picSubMap.Invalidate()
        pnlSSOffset.Invalidate()
    End Sub

    ''' <summary>
    ''' Redraws all 128 subscreen cells, filling empty cells with a fixed colour instead of the back
    ''' colour used by DisplayLevelInfo. The mini map is left as it is.
    ''' </summary>
    Private Sub DrawSubScreenMap()
        Dim br As Brush = New SolidBrush(Color.FromArgb(&HFC, &H98, &H9C))

        For x As Integer = 0 To 15
            Dim cellBrush As Brush
            For y As Integer = 0 To 7
                cellBrush = br
                If CurrentLevel.SubScreenMapByte(x) And (128 >> y) Then
                    cellBrush = Brushes.Brown
                End If
                gSubMap.FillRectangle(cellBrush, x * 8, y * 8, 7, 7)
            Next
        Next
        ' The same rule applies here: cellBrush may be the stock Brushes.Brown, so only the locally
        ' created brush is disposed.
        br.Dispose()

        picSubMap.Invalidate()
    End Sub

    ''' <summary>
    ''' The map dialog is modal, so the level displays and the composite map are redrawn only after
    ''' it closes.
    ''' </summary>
    Private Sub picMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMap.Click
        Dim f As New frmMap
        f.Map = CurrentLevel.GetLevelMap
        f.ShowDialog()
        f.Dispose()
        DisplayLevelInfo()
        DrawMap()
    End Sub

    ''' <summary>
    ''' The dragger's X is the negated map offset, so dragging to 3 sets MapOffset to -3. The
    ''' subscreen dragger is then moved to keep the same relative subscreen offset, the markers are
    ''' clamped into the new window, and DoEvents lets the panels repaint during the drag.
    ''' </summary>
    Private Sub OffsetDragger_ValueChanged(ByVal sender As DungeonMaster.Dragger, ByVal Value As System.Drawing.Point) Handles OffsetDragger.ValueChanged
        CurrentLevel.MapOffset = 0 - OffsetDragger.Value.X
        SsOffsetDragger.Value = New Point(-CurrentLevel.MapOffset + CurrentLevel.SubscreenMapOffset, 0)
        CheckMarkBounds()
        UpdateMarkLabels()
        DrawMap()
        pnlOffset.Invalidate()
        picLittleMap.Invalidate()
        Application.DoEvents()
    End Sub

    Private Sub SsOffsetDragger_ValueChanged(ByVal sender As DungeonMaster.Dragger, ByVal Value As System.Drawing.Point) Handles SsOffsetDragger.ValueChanged
        ' Inverse of the value set in DisplayLevelInfo. With MapOffset -3 and dragger X 5,
        ' SubscreenMapOffset becomes 2.
        CurrentLevel.SubscreenMapOffset = CurrentLevel.MapOffset + SsOffsetDragger.Value.X
    End Sub

    Private Sub pnlCombos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlCombos.Click
    End Sub

    ''' <summary>
    ''' Reuses one StairForm across calls and creates a new one only after the old one is disposed.
    ''' The stair links are refreshed after the modal dialog closes so that edits to the descriptor
    ''' show.
    ''' </summary>
    Private Sub EditStairData(ByVal data As Rom.StairDescriptor)
        If _StairForm Is Nothing OrElse _StairForm.IsDisposed Then
            _StairForm = New StairForm
        End If
        _StairForm.Data = data
        _StairForm.Map = CompositeMap.MapImage
        _StairForm.ShowDialog()

        UpdateStairLinks()
    End Sub

    Private Sub lblLevel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLevel.Click
        Dim p As New Popup
        p.ShowInfo("Dungeon Master", "This is a test of the emergency broadcasting system. If this were a real emergency your pants would be on fire. " + _
                                     "This is a test of the emergency broadcasting system. If this were a real emergency your pants would be on fire. " + _
                                     "This is a test of the emergency broadcasting system. If this were a real emergency your pants would be on fire. " + _
                                     "This is a test of the emergency broadcasting system. If this were a real emergency your pants would be on fire. " + _
                                     "This is a test of the emergency broadcasting system. If this were a real emergency your pants would be on fire. " + _
                                     "This is a test of the emergency broadcasting system. If this were a real emergency your pants would be on fire. " + _
                                     "This is a test of the emergency broadcasting system. If this were a real emergency your pants would be on fire. ", _
                   "Yes/No", "Last", "Longest", True)
    End Sub

    ''' <summary>
    ''' Writes the chosen options value to the screen, then refreshes the hidden-stair marker and
    ''' the item visibility, because both depend on it.
    ''' </summary>
    Private Sub OptionToggler_ValueChanged(ByVal Sender As Object, ByVal e As EventArgs) Handles OptionToggler.ValueChanged
        CurrentScreen.OptionsValue = OptionToggler.State
        UpdateOptions()
        UpdateItemDisplay()
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ClearCurrentScreen()
    End Sub

    ''' <summary>
    ''' After clearing, the screen is reselected from the composite map so every panel reloads, and
    ''' its room is redrawn on the map.
    ''' </summary>
    Public Sub ClearCurrentScreen()
        CurrentScreen.ClearData()
        SelectAndShowScreen(CompositeMap.SelectedRoom.X, CompositeMap.SelectedRoom.Y)
        DrawCurrentMapRoom()
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        OpenRom(True)
    End Sub

    Private Sub EnableControls()
        For Each tsi As ToolStripItem In ToolStrip1.Items
            tsi.Enabled = True
        Next
    End Sub

    Private Sub BtnToggleExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnToggleExpand.Click
        Expanded = Not Expanded
        ApplyExpansion()
    End Sub

    ''' <summary>
    ''' The expanded width reaches ExtrasPanel's right edge and the collapsed width stops at its
    ''' left edge, so the panel is either fully shown or cut off. The height is kept.
    ''' </summary>
    Private Sub ApplyExpansion()
        If Expanded Then
            'Pad the window size out to fit the expanded ui
            ClientSize = New Size(ExtrasPanel.Right, ClientSize.Height)

            BtnToggleExpand.Image = MoreIcon
            BtnToggleExpand.Text = "Less"
        Else
            ClientSize = New Size(ExtrasPanel.Left, ClientSize.Height)

            BtnToggleExpand.Image = LessIcon
            BtnToggleExpand.Text = "More"
        End If
    End Sub

    ''' <summary>
    ''' After the modal layout editor closes, the cached mip-map for this layout is discarded so it
    ''' is rebuilt from the edited data, and then the room is redrawn.
    ''' </summary>
    Private Sub EditCurrentLayout()
        Dim layoutEditor As New LayoutEditor
        layoutEditor.LayoutIndex = CurrentScreen.LayoutIndex
        layoutEditor.TileSourceImage = bSrcTiles
        layoutEditor.ROM = CurrentRom
        layoutEditor.ShowDialog()

        CurrentRom.DiscardMipmap(CurrentScreen.LayoutIndex)
        DrawLayout(CurrentScreen.Layout, CurrentScreen.Palette, CurrentScreen.RoomIsDark)
    End Sub

    ''' <summary>
    ''' Inverse of DisplayCurrentLevelEnemyGroups. State 2 writes the C group, which that method
    ''' shows for any value other than A or B.
    ''' </summary>
    Private Sub EnemyGroupToggler_ValueChanged(ByVal Sender As Object, ByVal e As EventArgs) Handles EnemyGroupToggler.ValueChanged
        Select Case EnemyGroupToggler.State
            Case 0
                CurrentRom.SetEnemyGroup(CurrentLevelIndex + 1, EnemyGroup.EnemiesA)
            Case 1
                CurrentRom.SetEnemyGroup(CurrentLevelIndex + 1, EnemyGroup.EnemiesB)
            Case 2
                CurrentRom.SetEnemyGroup(CurrentLevelIndex + 1, EnemyGroup.EnemiesC)
        End Select
    End Sub

    Private Sub BossGroupToggler_ValueChanged(ByVal Sender As Object, ByVal e As EventArgs) Handles BossGroupToggler.ValueChanged
        Select Case BossGroupToggler.State
            Case 0
                CurrentRom.SetBossGroup(CurrentLevelIndex + 1, EnemyGroup.BossesA)
            Case 1
                CurrentRom.SetBossGroup(CurrentLevelIndex + 1, EnemyGroup.BossesB)
            Case 2
                CurrentRom.SetBossGroup(CurrentLevelIndex + 1, EnemyGroup.BossesC)
        End Select
    End Sub

    Private Sub BossGroupToggler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnEditScreenStairs_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles btnEditScreenStairs.LinkClicked
        EditStairData(CurrentScreenStairData)
    End Sub

    ''' <summary>
    ''' Jumps to the other end of the passage: when the current screen is Enterance1 the destination
    ''' is Enterance2, and otherwise it is Enterance1.
    ''' </summary>
    Private Sub btnGoToDest_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles btnGoToDest.LinkClicked
        Dim p As PointB
        If CurrentScreenStairData.Enterance1.Value = CurrentScreenIndex Then
            p = CurrentScreenStairData.Enterance2
        Else
            p = CurrentScreenStairData.Enterance1
        End If

        SelectAndShowScreen(p.X, p.Y)
    End Sub

    Private Sub PassageItemDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PassageItemDisplay.Click
        EditStairData(CurrentScreenStairData)
    End Sub

    Private Sub btnEditLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditLayout.Click
        ' Layouts from index 42 up ask for confirmation, and any answer other than OK stops the
        ' edit. After editing, the menu mip-map is redrawn and the screen is refreshed.
        If CurrentScreen.LayoutIndex >= 42 AndAlso MessageBox.Show("The current layout is composed of data intended for other purposes. Editing this layout could result in corruption of the ROM.", "Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        EditCurrentLayout()
        DrawMipmapOnMenu(CurrentScreen.LayoutIndex)
        ShowSelectedScreen()
    End Sub

    ''' <summary>
    ''' Only Changed events count. When supressChangedDialog is true it absorbs one event and is
    ''' cleared, so the next change shows the panel again.
    ''' </summary>
    Private Sub FileWatcher_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileWatcher.Changed
        If e.ChangeType <> System.IO.WatcherChangeTypes.Changed Then Exit Sub
        If Not supressChangedDialog Then
            ShowFileChangedDialog()
        Else
            supressChangedDialog = False
        End If
    End Sub

    ''' <summary>
    ''' Asks only when a ROM is loaded and reports changes. Yes saves before closing, Cancel stops
    ''' the close, and No closes without saving.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If CurrentRom IsNot Nothing AndAlso CurrentRom.CheckForChanges Then
            'Offer to save the changes before closing
            Select Case MessageBox.Show("Would you like to save your changes?", "Save Changes", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case Windows.Forms.DialogResult.Yes
                    CurrentRom.Save()
                Case Windows.Forms.DialogResult.Cancel
                    e.Cancel = True
            End Select
        End If
        MyBase.OnClosing(e)
    End Sub

    ''' <summary>
    ''' Disables the toolbar while the panel asks whether to reload. Both panel buttons turn it back
    ''' on.
    ''' </summary>
    Private Sub ShowFileChangedDialog()
        ToolStrip1.Enabled = False
        FileChangedPanel.Visible = True
        FileChangedPanel.BringToFront()
    End Sub

    Private Sub ReloadChangedFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReloadChangedFileButton.Click
        OpenRom(False)
        FileChangedPanel.Hide()
        ToolStrip1.Enabled = True
    End Sub

    Private Sub IgnoreChangedFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IgnoreChangedFileButton.Click
        FileChangedPanel.Hide()
        ToolStrip1.Enabled = True
    End Sub

    ''' <summary>
    ''' A right click opens the item menu. A left click moves the item to the next of its four
    ''' positions, with 3 wrapping to 0, and keeps the toggler in step.
    ''' </summary>
    Private Sub picItemSpot_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picItemSpot.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ShowItemMenu(picItemSpot)
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            CurrentScreen.ItemLocation = (CurrentScreen.ItemLocation + 1) Mod 4
            tglItemPos.State = CurrentScreen.ItemLocation
            UpdateItemDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Copies the block control's Movable state to the screen. UpdateOptions runs again because
    ''' hidden-stair visibility depends on that state.
    ''' </summary>
    Private Sub MovableBlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovableBlock.Click
        CurrentScreen.BlockCanMove = MovableBlock.Movable
        UpdateOptions()
    End Sub

    Private Sub btnAutomaticLevelLoad_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutomaticLevelLoad.CheckedChanged
        Settings.CurrentSettings.AutomaticLevelLoad = btnAutomaticLevelLoad.Checked
    End Sub

    Private Sub btnDismissWarning_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Program.DismissWarning()
    End Sub

    ''' <summary>
    ''' Shows the warning text, records the dismissal and hides the button.
    ''' </summary>
    Private Sub WarningDropdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarningButton.Click
        MessageBox.Show(Program.WarningText, "Dungeon Master - Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Program.DismissWarning()
        WarningButton.Visible = False
    End Sub

    Private Sub btnViewMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewMap.Click
        ' The image covers the 8x8 window of the level starting at column -MapOffset. Only the
        ' rooms of the current level are drawn, shifted by MapOffset.
        Dim mm As New MapMaker(New Rectangle(-CurrentLevel.MapOffset, 0, 8, 8))
        mm.Images = currentLevelGraphics
        mm.Rom = CurrentRom
        mm.MapIndex = currentUnderworldMap
        For X As Integer = 0 To 15
            For Y As Integer = 0 To 7
                ' Only cells that the composite map marks as belonging to the current level are
                ' drawn. The screen index is X + 16*Y, and each room is shifted by MapOffset to
                ' match the rectangle passed to MapMaker.
                If CompositeMap.GetMapData(X, Y) = CompositeMap.mapValues.currentLevel Then
                    Dim roomScreen As Rom.Scrn = CurrentRom.Screen(currentUnderworldMap, X + Y * 16)
                    mm.DrawScreen(roomScreen, X + CurrentLevel.MapOffset, Y)
                End If
            Next
        Next
        MapViewer.ShowImage(mm.MapImage)
    End Sub

    Private Sub CompositeMap_MapRoomSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompositeMap.MapRoomSelected
        SelectAndShowScreen(CompositeMap.SelectedRoom.X, CompositeMap.SelectedRoom.Y)
    End Sub

    Private Sub CompositeMap_EditStairData(ByVal sender As Object, ByVal e As DungeonMaster.EditStairDataEventArgs) Handles CompositeMap.EditStairData
        EditStairData(e.Data)
    End Sub

    Private Sub btnShowItemPositions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowItemPositions.Click
        ItemPos1.Visible = btnShowItemPositions.Checked
        ItemPos2.Visible = btnShowItemPositions.Checked
        ItemPos3.Visible = btnShowItemPositions.Checked
        ItemPos4.Visible = btnShowItemPositions.Checked
    End Sub

    ''' <summary>
    ''' Copies the dragger position into item tile 0's ScreenTileX and ScreenTileY, then calls
    ''' UpdateItemDisplay, which reads ItemTile again to place the picture. The next three handlers
    ''' do the same for tiles 1 to 3.
    ''' </summary>
    Private Sub ItemPos1Dragger_ControlDragged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemPos1Dragger.ControlDragged
        Dim it As PointB = CurrentLevel.ItemTile(0)
        it.ScreenTileX = ItemPos1Dragger.DragPosition.X
        it.ScreenTileY = ItemPos1Dragger.DragPosition.Y

        UpdateItemDisplay()
    End Sub

    Private Sub ItemPos2Dragger_ControlDragged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemPos2Dragger.ControlDragged
        Dim it As PointB = CurrentLevel.ItemTile(1)
        it.ScreenTileX = ItemPos2Dragger.DragPosition.X
        it.ScreenTileY = ItemPos2Dragger.DragPosition.Y

        UpdateItemDisplay()
    End Sub

    Private Sub ItemPos3Dragger_ControlDragged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemPos3Dragger.ControlDragged
        Dim it As PointB = CurrentLevel.ItemTile(2)
        it.ScreenTileX = ItemPos3Dragger.DragPosition.X
        it.ScreenTileY = ItemPos3Dragger.DragPosition.Y

        UpdateItemDisplay()
    End Sub

    Private Sub ItemPos4Dragger_ControlDragged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemPos4Dragger.ControlDragged
        Dim it As PointB = CurrentLevel.ItemTile(3)
        it.ScreenTileX = ItemPos4Dragger.DragPosition.X
        it.ScreenTileY = ItemPos4Dragger.DragPosition.Y

        UpdateItemDisplay()
    End Sub

    ''' <summary>
    ''' A right click swaps which owner-drawn entry is visible, showing the mip-map instead of the
    ''' item list, then opens cmnItem at the panel's top-left corner.
    ''' </summary>
    Private Sub pnlCombos_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlCombos.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then

        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            cmnItemList.Visible = False
            cmnItemMap.Visible = True
            cmnItem.Show(pnlCombos, New Point(0, 0))
        End If
    End Sub

    ''' <summary>
    ''' A left press moves the room palette to the next of its four values, with 3 wrapping to 0,
    ''' and redraws the layout with it.
    ''' </summary>
    Private Sub pnlCombos_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlCombos.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            CurrentScreen.Palette = (CurrentScreen.Palette + 1) Mod 4
            DrawLayout(CurrentScreen.Layout, CurrentScreen.Palette, CurrentScreen.RoomIsDark)
        End If
    End Sub

    ''' <summary>
    ''' Places a Key on the screen and redraws. UpdateItemDisplay then uses the screen options to
    ''' decide whether the key is shown.
    ''' </summary>
    Private Sub btnPlaceItem_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles btnPlaceItem.LinkClicked
        CurrentScreen.Item = Rom.GameItem.Key
        UpdateItemDisplay()
    End Sub

    ''' <summary>
    ''' One help window is reused until it is disposed. Show is modeless, so the window stays open
    ''' beside the editor.
    ''' </summary>
    Private Sub helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        If helpForm Is Nothing OrElse helpForm.IsDisposed Then helpForm = New HelpForm
        helpForm.Show()
        helpForm.ShowHelp("About")
    End Sub

    ''' <summary>
    ''' The toolbar is disabled whenever the form loses focus, and frmMain_Activated turns it back
    ''' on.
    ''' </summary>
    Private Sub frmMain_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ToolStrip1.Enabled = False
    End Sub

    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The toolbar stays off while the file-changed panel waits for Reload or Ignore.
        ToolStrip1.Enabled = Not FileChangedPanel.Visible
    End Sub

End Class
End Namespace
