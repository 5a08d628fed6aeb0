' Part of the main editor form that opens a ROM image, loads one dungeon level at a time and lets
' the user edit the selected screen's layout, doors, items, enemies and flags. OpenRom builds the
' Rom, points the file watcher at it, paints the 64 layout thumbnails, chooses a starting level
' from the overworld map cell under the current screen, sets up the offset draggers and then hands
' off to LoadLevel. LoadLevel picks the level's graphics, underworld map and level record, and
' redraws the dependent panels. Editing handlers write straight into CurrentScreen and then
' redraw. Drawing goes into private back-buffer bitmaps that are bound to picture boxes, so each
' draw is followed by an Invalidate.
Imports System.Drawing.Imaging
Imports System.IO

Imports DungeonMaster.Rom

Namespace DungeonMaster

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created in OpenRom, so both draggers stay Nothing until a ROM has been opened.
    ''' </summary>
    Private WithEvents OffsetDragger As Dragger
    Private WithEvents SsOffsetDragger As Dragger

#Region "Fields"

    ''' <summary>
    ''' Zero-based level index. CompositeMap receives it plus one, and the quest menus pass it
    ''' through their item tags.
    ''' </summary>
    Private CurrentLevelIndex As Integer = 0    'Corr. to '#' in status bar
    ''' <summary>
    ''' Only 1 or 2. LoadLevel resets it to 1 and sets it to 2 only for second-quest loads.
    ''' </summary>
    Private CurrentQuestIndex As Integer = 1    'Corr. to 'Q' in status bar

    'Source images
    Private bCombos As New Bitmap(16 * 12, 16 * 7)
    ''' <summary>
    ''' Door buffers are two by three tiles for side doors and three by two for top and bottom
    ''' doors, matching the 32x48 and 48x32 cells cut from the door sheets.
    ''' </summary>
    Private bDoorLeft As New Bitmap(16 * 2, 16 * 3)
    Private bDoorRight As New Bitmap(16 * 2, 16 * 3)
    Private bDoorTop As New Bitmap(16 * 3, 16 * 2)
    Private bDoorBottom As New Bitmap(16 * 3, 16 * 2)
    Private bItems As Bitmap = GetResourceImage("ItemList2")
    Private bMapStair As Bitmap = GetResourceImage("LittleStairs")
    ''' <summary>
    ''' Holds all 64 layout thumbnails in an 8 by 8 grid of 25x15 pixel cells, which gives exactly
    ''' 200x120.
    ''' </summary>
    Private bMipMap As New Bitmap(200, 120)
    ''' <summary>
    ''' LoadLevelGraphics replaces both door sheets with the level's own, so these resource images
    ''' only serve until the first level load.
    ''' </summary>
    Private bSrcDoorsH As Bitmap = GetResourceImage("DoorsH")
    Private bSrcDoorsV As Bitmap = GetResourceImage("DoorsV")
    Private bSrcTiles As Bitmap = GetResourceImage("Tiles")
    Private bMapTiles As Bitmap = GetResourceImage("MapTiles")

    'Drawing occurs on the back buffers
    Private gCombos As Graphics = Graphics.FromImage(bCombos)
    ''' <summary>
    ''' Each Graphics stays bound to its bitmap for the life of the form, so whatever is drawn
    ''' through it shows in the picture box that displays that bitmap once that box is invalidated.
    ''' </summary>
    Private gDoorLeft As Graphics = Graphics.FromImage(bDoorLeft)
    Private gDoorRight As Graphics = Graphics.FromImage(bDoorRight)
    Private gDoorTop As Graphics = Graphics.FromImage(bDoorTop)
    Private gDoorBottom As Graphics = Graphics.FromImage(bDoorBottom)
    Private gMipMap As Graphics = Graphics.FromImage(bMipMap)

    ''' <summary>
    ''' Level 1's graphics serve as the default until LoadLevelGraphics swaps them.
    ''' </summary>
    Private currentLevelGraphics As LevelGraphics = LevelGraphics.GetGraphics(1)
    ''' <summary>
    ''' 0 or 1 for the first quest, with 2 added for the second quest, so 0 to 3. It is set in
    ''' LoadLevel.
    ''' </summary>
    Private currentUnderworldMap As Integer = 0

    Private EnemyForm As New frmEnemy
    Private MoreIcon As Bitmap = My.Resources.More.ToBitmap
    Private LessIcon As Bitmap = My.Resources.Less.ToBitmap

    Private bLevelMap As New Bitmap(16 * 4, 16 * 2)
    Private gLevelMap As Graphics = Graphics.FromImage(bLevelMap)

    Private bSubMap As New Bitmap(128, 64)
    Private gSubMap As Graphics = Graphics.FromImage(bSubMap)

    Private bSubMapMini As New Bitmap(128, 32)
    Private gSubMapMini As Graphics = Graphics.FromImage(bSubMapMini)

    ' Used to ignore the changed dialog on first request to save
    Private supressChangedDialog As Boolean = False
    Dim Expanded As Boolean = False

    ''' <summary>
    ''' 32-bit ARGB so that item sprites drawn into the spot can keep transparent pixels.
    ''' </summary>
    Private bmpItemSpot As New Bitmap(16, 16, PixelFormat.Format32bppArgb)
    Private gItemSpot As Graphics = Graphics.FromImage(bmpItemSpot)

    ''' <summary>
    ''' Eight entries, which matches the cycle in picArrow_MouseDown, where OptionsValue wraps Mod 8
    ''' through 0 to 7. Entry 0 is empty.
    ''' </summary>
    Public Options() As String = _
        {"", _
         "Kill enemies for shutter", _
         "Ring-leader", _
         "No item", _
         "Push block for shutter", _
         "Push block for stairs", _
         "Secret enemy for shutter", _
         "Kill enemies for item/shutter"}

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Reflects the saved setting before any handlers run.
        btnAutomaticLevelLoad.Checked = Settings.CurrentSettings.AutomaticLevelLoad

        'Use the background buffer
        picItemSpot.Image = bmpItemSpot
        If Program.WarningText IsNot Nothing Then
            WarningButton.Visible = True
        End If

        'Add any initialization after the InitializeComponent() call.

        '16 x 16 blocks, which belong together in units of 2 blocks
        pnlCombos.BackgroundImage = bCombos
        picDoorLeft.Image = bDoorLeft
        picDoorRight.Image = bDoorRight
        picDoorTop.Image = bDoorTop
        picDoorBottom.Image = bDoorBottom
        ' Draws straight into the image the designer assigned to picItem, so that box must have an
        ' image by this point.
        gRoomItem = Graphics.FromImage(picItem.Image)

        ' Shares the enemy dialog's bitmap, so the enemy picture box only needs an Invalidate
        ' after the dialog changes it.
        picEnemies.Image = EnemyForm.EnemyImage

        SplashLogo.BringToFront()

        ApplyExpansion()

        'Used for placing items in passages
        PassageItemDisplay.Image = New Bitmap(16, 16)
        gPassageItemDisplay = Graphics.FromImage(PassageItemDisplay.Image)

        'This is done in the designer, but gratuitously fails to stick some of the time
        SplashLogo.Location = New Point(0, 28)
        FileChangedPanel.Location = New Point(0, 28)

        ' The composite map renders into its own image. Stretch scales it to the panel.
        pnlOffset.BackgroundImage = CompositeMap.MapImage
        pnlOffset.BackgroundImageLayout = ImageLayout.Stretch

        picTinyMap.Image = bLevelMap
    End Sub

    ''' <summary>
    ''' Layout 13 gives column 5 and row 1, so it is drawn at (126, 16) at 24x14. The one-pixel gap
    ''' on each side leaves black separators between cells.
    ''' </summary>
    Sub DrawMipmapOnMenu(ByVal layoutIndex As Integer)
        'Draw the MipMap out for 1 screen
        Dim x As Integer = layoutIndex Mod 8
        Dim y As Integer = layoutIndex \ 8

        gMipMap.DrawImage(CurrentRom.MipMap(layoutIndex), x * 25 + 1, y * 15 + 1, 24, 14)
    End Sub

    Public Sub OpenRom(ByVal ShowDialog As Boolean)
        If ShowDialog OrElse CurrentRom Is Nothing Then
            If cdgOpenROM.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
        End If

        ' The chosen file name is reused later by the watcher and by save-and-play. When no dialog
        ' is shown, the previous file is reopened.
        CurrentRom = New Rom(cdgOpenROM.FileName)
        CompositeMap.Rom = CurrentRom

        ' The watcher covers only the opened file. The filter goes first: Mono's watcher starts
        ' when the path is set and keeps the filter it started with.
        FileWatcher.Filter = System.IO.Path.GetFileName(cdgOpenROM.FileName)
        FileWatcher.Path = System.IO.Path.GetDirectoryName(cdgOpenROM.FileName)

        '**********************************
        'Below are graphics-related stuff

        'Background of the MipMap
        gMipMap.Clear(Color.Black)

        'Draw statically
        gMipMap.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        gMipMap.SmoothingMode = Drawing2D.SmoothingMode.None
        gMipMap.PixelOffsetMode = Drawing2D.PixelOffsetMode.None

        For i As Integer = 0 To 63
            DrawMipmapOnMenu(i)
        Next

        ' Set to -1 before the first DrawMap. The real value is only assigned at the end, after
        ' LoadLevel has run.
        CompositeMap.CurrentLevelIndex = -1

        DrawMap()

        ' The map cell under the current screen holds a level number where 0 means none.
        ' Subtracting 1 turns 0 into -1 (replaced by level 0 here) and maps the value 11 to 10,
        ' which marks the current level, so its index is kept. Example: screen 37 reads column 5,
        ' row 2.
        Dim tempLevel As Integer = CompositeMap.GetMapData(CurrentScreenIndex Mod 16, CurrentScreenIndex \ 16) - 1
        If tempLevel = 10 Then
            tempLevel = CurrentLevelIndex
        ElseIf tempLevel = -1 Then
            tempLevel = 0
        End If

        picMap.Image = bLevelMap
        picSubmapOffset.Image = bLevelMap
        picSubMap.Image = bSubMap
        pnlSSOffset.BackgroundImage = bSubMapMini

        'Never dispose of this dragger
        OffsetDragger = New Dragger(Me.picLittleMap)
        ' Steps eight pixels along X only, limited to -7 through 15. The submap dragger below uses
        ' the same limits with an 8x8 grid.
        OffsetDragger.GridSize = New Size(8, 1)
        OffsetDragger.ScrollY = False
        OffsetDragger.MaxValues = New Point(15, 0)
        OffsetDragger.MinValues = New Point(-7, 0)

        SsOffsetDragger = New Dragger(picSubmapOffset)
        SsOffsetDragger.GridSize = New Size(8, 8)
        SsOffsetDragger.ScrollY = False
        SsOffsetDragger.MaxValues = New Point(15, 0)
        SsOffsetDragger.MinValues = New Point(-7, 0)

        ' Passing the quest as a Boolean keeps the quest that was active before a reopen, because
        ' LoadLevel rebuilds CurrentQuestIndex from it.
        LoadLevel(tempLevel, CurrentQuestIndex = 2)

        DrawMap()

        ' Runs after LoadLevel, so the screen is shown from the newly chosen underworld map.
        SelectAndShowScreen(CurrentScreenIndex)

        EnableControls()
        SplashLogo.Visible = False

        ' Repeats what LoadLevel set, then forces a redraw of the composite map with the final
        ' state.
        CompositeMap.CurrentLevelIndex = CurrentLevelIndex + 1
        CompositeMap.UnderworldMapIndex = currentUnderworldMap
        CompositeMap.RedrawMap()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Set before Save so the flag is already up when the watcher reports the change this save
        ' makes to the file.
        supressChangedDialog = True
        CurrentRom.Save()
    End Sub

    Private Sub btnSaveAndPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAndPlay.Click
        supressChangedDialog = True
        CurrentRom.Save()
        ' Process.Start opens the image with the program the shell associates with its extension.
        ' Mono cannot start a file that is no program, so there the desktop's opener gets it.
        ' Saving first means that program reads the edited data.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", """" & cdgOpenROM.FileName & """")
        Else
            Process.Start(cdgOpenROM.FileName)
        End If
    End Sub

#Region "Graphics functions"

    ''' <summary>
    ''' Name "Tiles" reads the embedded resource "DungeonMaster.Tiles.bmp".
    ''' </summary>
    Public Shared Function GetResourceImage(ByVal Name As String) As Bitmap
        Dim stream As Stream = _
            System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("DungeonMaster." + Name + ".bmp")
        ' A copy, since a bitmap read from a stream needs that stream for its whole life.
        Using source As New Bitmap(stream)
            GetResourceImage = New Bitmap(source)
        End Using
        ' The returned copy does not depend on the stream, so closing it here is fine.
        stream.Close()
    End Function

    ''' <summary>
    ''' Fills the 12 by 7 tile combo buffer. Layout(i) picks the combo for column i, and that
    ''' combo's seven bytes give the tile for each row. Tile sheet rows are 16 pixels high per
    ''' palette, so palette 2 and tile byte 5 copy the source square at (80, 32) into column i, row
    ''' j.
    ''' </summary>
    Private Sub DrawLayout(ByVal Layout As RoomLayout, ByVal palette As Integer, ByVal dark As Boolean)
        Dim sourceCombo As Rectangle = New Rectangle(0, palette * 16, 16, 16)
        Dim destCombo As Rectangle = sourceCombo

        For i As Integer = 0 To 11
            Dim b() As Byte = CurrentRom.Combo(Layout(i))
            destCombo.X = i * 16
            For j As Integer = 0 To 6
                destCombo.Y = j * 16
                sourceCombo.X = b(j) * 16

                'Direct orange combos
                gCombos.DrawImage(currentLevelGraphics.Tiles, destCombo, sourceCombo, GraphicsUnit.Pixel)
            Next
        Next

        'Do the level-wide 'tint'
        If dark Then
            Dim b As New SolidBrush(Color.FromArgb(128, 0, 0, 0))
            gCombos.FillRectangle(b, 0, 0, 12 * 16, 7 * 16)
            b.Dispose()
        End If

        ' The buffer is the panel's background image, so the panel must be invalidated to show the
        ' new tiles.
        pnlCombos.Invalidate()
    End Sub

#End Region

#Region "Door-related functions"

    Private Sub DrawLeftDoor(ByVal Screen As Scrn)
        ' Each door type takes one 32-pixel column of the horizontal door sheet. Left doors come
        ' from the lower half, starting at y 48, and right doors from the upper half. Type 3 reads
        ' x 96.
        Dim bSrcLeftDoor As New Rectangle(Screen.LeftDoor * 32, 48, 32, 48)
        Dim bDestLeftDoor As New Rectangle(0, 0, 2 * 16, 3 * 16)

        gDoorLeft.DrawImage(bSrcDoorsH, bDestLeftDoor, bSrcLeftDoor, GraphicsUnit.Pixel)
        picDoorLeft.Invalidate()
    End Sub

    Private Sub DrawRightDoor(ByVal Screen As Scrn)
        'Rectangle(X, Y, Width, Height)
        Dim bSrcRightDoor As New Rectangle(Screen.RightDoor * 32, 0, 32, 48)
        Dim bDestRightDoor As New Rectangle(0, 0, 2 * 16, 3 * 16)

        gDoorRight.DrawImage(bSrcDoorsH, bDestRightDoor, bSrcRightDoor, GraphicsUnit.Pixel)
        picDoorRight.Invalidate()

    End Sub

    Private Sub DrawTopDoor(ByVal Screen As Scrn)
        'Rectangle(X, Y, Width, Height)
        Dim bSrcTopDoor As New Rectangle(Screen.TopDoor * 48, 0, 48, 32)
        Dim bDestTopDoor As New Rectangle(0, 0, 3 * 16, 2 * 16)

        gDoorTop.DrawImage(bSrcDoorsV, bDestTopDoor, bSrcTopDoor, GraphicsUnit.Pixel)

        picDoorTop.Invalidate()
    End Sub

    Private Sub DrawBottomDoor(ByVal Screen As Scrn)
        'Rectangle(X, Y, Width, Height)
        Dim bSrcBottomDoor As New Rectangle(Screen.BottomDoor * 48, 32, 48, 32)
        Dim bDestBottomDoor As New Rectangle(0, 0, 3 * 16, 2 * 16)

        gDoorBottom.DrawImage(bSrcDoorsV, bDestBottomDoor, bSrcBottomDoor, GraphicsUnit.Pixel)
        picDoorBottom.Invalidate()
    End Sub

    ''' <summary>
    ''' A right click moves to the next door type and a left click to the previous one. The Scrn
    ''' helpers decide how the types wrap.
    ''' </summary>
    Private Function UpdateRomDoorType(ByVal oldType As Scrn.DoorType, ByVal mouseButton As MouseButtons) As Scrn.DoorType
        If mouseButton = MouseButtons.Right Then
            Return Scrn.IncrementDoorType(oldType)
        Else
            If mouseButton = MouseButtons.Left Then
                Return Scrn.DecrementDoorType(oldType)
            End If
        End If
    End Function

#End Region

    ''' <summary>
    ''' Arrow keys move the selection within the 16 by 8 screen grid and do nothing at its edges.
    ''' Each handled key is turned into Keys.None before it reaches the base class, so focused
    ''' controls do not also act on it. Ctrl+S saves only while a ROM is loaded. Ctrl+O works even
    ''' with no ROM open.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        'KeyData is a compound key -- in this case, a given key plus modifiers
        ' CTRL, SHIFT, ALT, etc.

        If CurrentRom IsNot Nothing Then
            ' Index 37 is column 5, row 2. Left goes to 36 and Up to 21.
            If (keyData = Keys.Left AndAlso CurrentScreenIndex Mod 16 <> 0) Then
                CurrentScreenIndex -= 1
                SelectAndShowScreen(CurrentScreenIndex Mod 16, CurrentScreenIndex \ 16)
                keyData = Keys.None
            End If

            If (keyData = Keys.Right AndAlso CurrentScreenIndex Mod 16 <> 15) Then
                CurrentScreenIndex += 1
                SelectAndShowScreen(CurrentScreenIndex Mod 16, CurrentScreenIndex \ 16)
                keyData = Keys.None
            End If
            If (keyData = Keys.Up AndAlso CurrentScreenIndex \ 16 <> 0) Then
                CurrentScreenIndex -= 16
                SelectAndShowScreen(CurrentScreenIndex Mod 16, CurrentScreenIndex \ 16)
                keyData = Keys.None
            End If

            ' The grid has eight rows, 0 to 7, so Down stops when the row reaches 7.
            If (keyData = Keys.Down AndAlso CurrentScreenIndex \ 16 < 7) Then
                CurrentScreenIndex += 16
                SelectAndShowScreen(CurrentScreenIndex Mod 16, CurrentScreenIndex \ 16)
                keyData = Keys.None
            End If

            If (keyData = (Keys.Control Or Keys.S)) Then
                supressChangedDialog = True
                CurrentRom.Save()
                keyData = Keys.None
            End If
        End If
        If (keyData = (Keys.Control Or Keys.O)) Then
            OpenRom(True)
            keyData = Keys.None
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

#Region "Events"

    'Somehow this particular event (KeyDown) doesn't trigger on ProcessCmdKey
    ' so it has to go in here.
    Protected Overloads Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Delete and Backspace both clear the selected screen. Marking them handled stops any
        ' further key handling.
        If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back Then
            e.Handled = True
            ClearCurrentScreen()
        End If
        MyBase.OnKeyDown(e)
    End Sub

#Region "Room and details events"

    Private Sub picDoorLeft_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picDoorLeft.MouseDown
        ' Updates the screen data first, then the map cell, then the door picture, so both redraws
        ' read the new door type.
        CurrentScreen.LeftDoor = UpdateRomDoorType(CurrentScreen.LeftDoor, e.Button)
        DrawCurrentMapRoom()
        DrawLeftDoor(CurrentScreen)
    End Sub

    Private Sub picDoorRight_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picDoorRight.MouseDown
        CurrentScreen.RightDoor = UpdateRomDoorType(CurrentScreen.RightDoor, e.Button)
        DrawCurrentMapRoom()
        DrawRightDoor(CurrentScreen)
    End Sub

    Private Sub picDoorTop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picDoorTop.MouseDown
        CurrentScreen.TopDoor = UpdateRomDoorType(CurrentScreen.TopDoor, e.Button)
        DrawCurrentMapRoom()
        DrawTopDoor(CurrentScreen)
    End Sub

    Private Sub picDoorBottom_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picDoorBottom.MouseDown
        CurrentScreen.BottomDoor = UpdateRomDoorType(CurrentScreen.BottomDoor, e.Button)
        DrawCurrentMapRoom()
        DrawBottomDoor(CurrentScreen)
    End Sub

    Private Sub chkBlock_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBlock.ValueChanged
        ' BoolState turns the tri-state check control into the flag stored on the screen.
        CurrentScreen.BlockCanMove = chkBlock.BoolState
    End Sub

    Private Sub chkDark_ValueChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles chkDark.ValueChanged
        ' The dark flag only affects the tint pass in DrawLayout, so the whole layout is redrawn
        ' here.
        CurrentScreen.RoomIsDark = chkDark.BoolState

        'Redraw to reflect any changes
        DrawLayout(CurrentScreen.Layout, CurrentScreen.Palette, CurrentScreen.RoomIsDark)
    End Sub

#Region "Sounds Tab"

    Private Sub tglSound_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tglSound.Click

        ' The toggle's state number is stored directly as a SoundEffect value, so the toggle's
        ' states must follow the order of that enum.
        CurrentScreen.Sound = CType(tglSound.State, Rom.SoundEffect)

    End Sub

#End Region

    Private Sub picArrow_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Steps through the eight option values and wraps 7 back to 0. The item display is
        ' refreshed because the sign is drawn in the item spot.
        CurrentScreen.OptionsValue = (CurrentScreen.OptionsValue + 1) Mod 8

        UpdateOptions()
        'The sign is not an item per se, but work like them
        UpdateItemDisplay()

    End Sub

    Private Sub tglborderColorOld_ValueChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles tglborderColorOld.ValueChanged
        ' Also refreshes the palette togglers so the other palette control shows the new value.
        ' The newer toggler below stores the value only.
        CurrentScreen.BorderPalette = tglborderColorOld.State
        UpdatePaletteTogglers()
    End Sub

    Private Sub tglBorderPalette_ValueChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles tglBorderPalette.ValueChanged
        CurrentScreen.BorderPalette = tglBorderPalette.State
    End Sub

#End Region

#Region "Items"

    Private Sub cmnItemList_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmnItemList.Click
        ' The menu's Tag holds the control it was opened from, which ShowItemMenu sets. The click
        ' point is taken relative to that control.
        Dim mousePos As Point = DirectCast(cmnItemList.Tag, Control).PointToClient(Control.MousePosition)
        ' The item grid has eight cells per row, each 20 pixels, with a 4-pixel margin. A click at
        ' (47, 27) gives column 2 and row 1, so item 10.
        Dim index As Integer = (mousePos.X - 4) \ 20 + ((mousePos.Y - 4) \ 20) * 8
        CurrentScreen.Item = CType(index, Rom.GameItem)

        UpdateItemPicturebox()
        UpdateItemDisplay()
    End Sub

    Private Sub picItem_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picItem.MouseUp
        ShowItemMenu(picItem)
    End Sub

    Private Sub ShowItemMenu(ByVal owner As Control)
        ' The same context menu serves both lists. Only the item list is shown, and the owner is
        ' stored in Tag for cmnItemList_Click.
        cmnItemList.Visible = True
        cmnItemMap.Visible = False
        cmnItemList.Tag = owner
        cmnItem.Show(owner, New Point(0, 0))
    End Sub

    Private Sub cmnItemMap_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmnItemMap.Click
        Dim mousePos As Point = pnlCombos.PointToClient(Control.MousePosition)
        ' Reverses the thumbnail grid of DrawMipmapOnMenu: 25x15 cells, eight per row, 3-pixel
        ' offset. The range check below drops clicks that fall outside the 64 layouts.
        Dim index As Integer = (mousePos.X - 3) \ 25 + ((mousePos.Y - 3) \ 15) * 8

        If index >= 0 AndAlso index <= 63 Then
            CurrentScreen.LayoutIndex = index
            ShowSelectedScreen()
        End If
    End Sub

#End Region

#Region "Enemy Form"

    Private Sub picEnemies_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles picEnemies.Click
        ' The dialog is loaded from the screen, shown modally, and its values are copied back
        ' whatever way it was closed.
        EnemyForm.EnemyNumber = CurrentScreen.EnemyType
        EnemyForm.SetEnemyCount(CurrentScreen.EnemyCount)
        EnemyForm.AltEnemyFlag = CurrentScreen.AltEnemyFlag

        EnemyForm.ShowDialog()

        CurrentScreen.EnemyType = EnemyForm.EnemyNumber
        CurrentScreen.EnemyCount = EnemyForm.EnemyCount
        CurrentScreen.AltEnemyFlag = EnemyForm.AltEnemyFlag

        picEnemies.Invalidate()
    End Sub

#End Region

#Region "Misc Menubar Buttons"

    Private Sub tglItemPos_ValueChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles tglItemPos.ValueChanged
        ' The toggle's state is the item location index. The item spot is redrawn at the new
        ' place.
        CurrentScreen.ItemLocation = tglItemPos.State
        UpdateItemDisplay()
    End Sub

    Private Sub OnFirstQuestLevelSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQ1L1.Click, btnQ1L2.Click, btnQ1L3.Click, btnQ1L4.Click, btnQ1L5.Click, btnQ1L6.Click, btnQ1L7.Click, btnQ1L8.Click, btnQ1L9.Click
        Dim tagIndex As String
        If TypeOf sender Is MenuItem Then
            ' The level index comes from the menu item's Tag, which works for both classic menu
            ' items and ToolStrip items.
            tagIndex = DirectCast(sender, MenuItem).Tag.ToString
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            tagIndex = DirectCast(sender, ToolStripMenuItem).Tag.ToString
        Else : Exit Sub
        End If

        Dim index As Integer = Integer.Parse(tagIndex)
        ' False makes LoadLevel switch to the first quest, even when a second-quest level was
        ' open.
        LoadLevel(index, False)
        ShowSelectedScreen()
    End Sub

    Private Sub OnSecondQuestLevelSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQ2L1.Click, btnQ2L2.Click, btnQ2L3.Click, btnQ2L4.Click, btnQ2L5.Click, btnQ2L6.Click, btnQ2L7.Click, btnQ2L8.Click, btnQ2L9.Click
        Dim tagIndex As String = Nothing
        If TypeOf sender Is MenuItem Then
            tagIndex = DirectCast(sender, MenuItem).Tag.ToString
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            tagIndex = DirectCast(sender, ToolStripMenuItem).Tag.ToString
        End If

        Dim StartLevelIndex As Integer = Integer.Parse(tagIndex)

        ' LoadLevel sets both of these fields again from its own arguments.
        CurrentLevelIndex = StartLevelIndex
        CurrentQuestIndex = 2
        LoadLevel(CurrentLevelIndex, True)

        ShowSelectedScreen()

    End Sub

    ''' <summary>
    ''' Graphics are loaded before the index changes. Levels 6 and up use underworld map 1 and lower
    ''' ones map 0, and the second quest adds 2, so index 7 in the second quest uses map 3. The
    ''' screen index stays the same, so the same map cell is shown on the new underworld map.
    ''' </summary>
    Private Sub LoadLevel(ByVal index As Integer, ByVal secondQuest As Boolean)
        LoadLevelGraphics(index)

        CurrentLevelIndex = index

        CurrentQuestIndex = 1

        currentUnderworldMap = 0
        If CurrentLevelIndex >= 6 Then
            currentUnderworldMap = 1
        End If

        If secondQuest Then
            CurrentQuestIndex = 2
            currentUnderworldMap += 2
        End If
        ' The room shown follows the level onto its underworld map.
        CurrentScreen = CurrentRom.Screen(currentUnderworldMap, CurrentScreenIndex)

        ' CompositeMap counts levels from 1.
        CompositeMap.CurrentLevelIndex = CurrentLevelIndex + 1
        CompositeMap.UnderworldMapIndex = currentUnderworldMap
        ' The level record must be set before the redraw calls below, which read CurrentLevel.
        CurrentLevel = CurrentRom.Level(CurrentLevelIndex, CurrentQuestIndex)

        UpdateFormText()
        DisplayLevelInfo()
        DrawMap()
        DisplayCurrentLevelEnemyGroups()
        ShowItemPositions()
        pnlOffset.Invalidate()
    End Sub

#Region "Items"

    ''' <summary>
    ''' Places the four item draggers on the level's four item tiles, given in screen tile
    ''' coordinates.
    ''' </summary>
    Public Sub ShowItemPositions()

        Dim itemTile0 As PointB = CurrentLevel.ItemTile(0)
        ItemPos1Dragger.DragPosition = New Point(itemTile0.ScreenTileX, itemTile0.ScreenTileY)

        Dim itemTile1 As PointB = CurrentLevel.ItemTile(1)
        ItemPos2Dragger.DragPosition = New Point(itemTile1.ScreenTileX, itemTile1.ScreenTileY)

        Dim itemTile2 As PointB = CurrentLevel.ItemTile(2)
        ItemPos3Dragger.DragPosition = New Point(itemTile2.ScreenTileX, itemTile2.ScreenTileY)

        Dim itemTile3 As PointB = CurrentLevel.ItemTile(3)
        ItemPos4Dragger.DragPosition = New Point(itemTile3.ScreenTileX, itemTile3.ScreenTileY)

    End Sub

#End Region

#End Region

#Region "Level loading"

    ''' <summary>
    ''' Swaps the border image, the stair image and both door sheets. The door pictures are not
    ''' redrawn here, so they change on their next Draw*Door call.
    ''' </summary>
    Public Sub LoadLevelGraphics(ByVal index As Integer)

        currentLevelGraphics = LevelGraphics.GetGraphics(index)

        'Room Borders
        picRoom.Image = currentLevelGraphics.Borders

        bSrcDoorsH = currentLevelGraphics.DoorsH
        bSrcDoorsV = currentLevelGraphics.DoorsV
        picHiddenStair.Image = currentLevelGraphics.Stairs

    End Sub

#End Region

#End Region

End Class

End Namespace
