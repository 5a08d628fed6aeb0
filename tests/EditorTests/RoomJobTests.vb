Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports DungeonMaster

Namespace EditorTests
''' <summary>
''' The main window's jobs on a made-up image, each driven through frmMain's own handlers on a window
''' that Program.Main shows. Dialogs and menus that wait for the user (file dialog, message boxes, the
''' enemy window, the item menu) are answered by steps posted to the window's queue before they open.
''' </summary>
Public Class RoomJobTests
    Inherits EditorFolder

    ''' <summary>
    ''' Built once for each test and never changed, so the saved file can be checked against it byte
    ''' by byte and ScreenHex can show what lblHex should display.
    ''' </summary>
    Private ReadOnly original() As Byte = TestImage.Build()

    Public Sub New()
        ' Every test starts from the same bytes on disk, because the constructor runs once for
        ' each test.
        File.WriteAllBytes(image, original)
    End Sub

    <Fact>
    Public Sub OpenShowsTheMapTheLevelUnderTheScreenAndWatchesTheFile()
        ' The step that presses Cancel is queued before btnOpen opens the modal file dialog. Once
        ' cancelled, nothing is loaded: the splash stays, saving is off and the watcher has no
        ' path.
        RunEditor(Sub(main)
                      Answer(main, AddressOf IsFileDialog, Sub(dialog) CType(dialog.CancelButton, Button).PerformClick())
                      main.btnOpen.PerformClick()
                      Assert.True(main.SplashLogo.Visible)
                      Assert.False(main.btnSave.Enabled)
                      Assert.Equal("", main.FileWatcher.Path)

                      OpenImage(main, image)
                      Assert.False(main.SplashLogo.Visible)
                      Assert.True(main.btnSave.Enabled AndAlso main.btnSaveAndPlay.Enabled AndAlso main.ToolStripDropDownButton1.Enabled)
                      ' The watcher path may end in a slash, so it is trimmed before being
                      ' compared with the test folder.
                      Assert.Equal(folder, main.FileWatcher.Path.TrimEnd("/"c))
                      Assert.Equal("dungeon.nes", main.FileWatcher.Filter)
                      Assert.True(main.FileWatcher.EnableRaisingEvents)
                      ' Screen 0 lies in level 2: it is loaded and drawn as the current level (white).
                      Assert.Equal("Dungeon Master - Level 2", main.Text)
                      Assert.Equal("Level 2", main.lblLevel.Text)
                      ' Screen (0,0) is a level 2 room, (6,7) is Level1Entrance (level 1's column
                      ' 2 plus its four-column shift), and (8,0) lies outside both levels.
                      Assert.Equal(11, main.CompositeMap.GetMapData(0, 0))
                      Assert.Equal(1, main.CompositeMap.GetMapData(6, 7))
                      Assert.Equal(0, main.CompositeMap.GetMapData(8, 0))
                      ' Each screen is an 8-pixel cell of the map image, and the +3 samples inside
                      ' the cell. The current level's rooms are white and level 1's rooms are
                      ' teal.
                      Assert.Equal(Color.White.ToArgb(), main.CompositeMap.MapImage.GetPixel(3, 3).ToArgb())
                      Assert.Equal(Color.Teal.ToArgb(), main.CompositeMap.MapImage.GetPixel(6 * 8 + 3, 7 * 8 + 3).ToArgb())
                      Assert.Equal(ScreenHex(0, 0), main.lblHex.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub LevelItemsLoadTheLevelAndAutomaticLoadIsTurnedOffAndSaved()
        RunEditor(Sub(main)
                      OpenImage(main, image)
                      ' Level 7 is written into underworld map 1, and its rooms are columns 0 and
                      ' 1 of rows 0 and 1, so (1,1) is one of them.
                      main.btnQ1L7.PerformClick()
                      Assert.Equal("Dungeon Master - Level 7", main.Text)
                      Assert.Equal("Level 7", main.lblLevel.Text)
                      Assert.Equal(1, main.CompositeMap.UnderworldMapIndex)
                      Assert.Equal(11, main.CompositeMap.GetMapData(1, 1))

                      ' Quest 2 level 1 sits in map 2 at columns 2 to 4, rows 2 and 3. (3,2) is
                      ' one of its rooms, and map 2 has no room at (0,0).
                      main.btnQ2L1.PerformClick()
                      Assert.Equal(2, main.CompositeMap.UnderworldMapIndex)
                      ' The room view shows the selected screen of the new map.
                      Assert.Equal(ScreenHex(2, 0), main.lblHex.Text)
                      Assert.Equal(11, main.CompositeMap.GetMapData(3, 2))
                      Assert.Equal(0, main.CompositeMap.GetMapData(0, 0))

                      main.btnQ1L1.PerformClick()
                      main.btnAutomaticLevelLoad.PerformClick()
                      Assert.False(main.btnAutomaticLevelLoad.Checked)
                      ' Without automatic load a room of level 2 is shown and level 1 stays loaded.
                      Click(main.CompositeMap, MouseButtons.Left, 1 * 8 + 3, 1 * 8 + 3)
                      Assert.Equal("Dungeon Master - Level 1", main.Text)
                      Assert.Equal(ScreenHex(0, 1 + 16), main.lblHex.Text)
                  End Sub)

        ' Closing keeps the choice for the next start.
        Assert.Contains("<AutomaticLevelLoad>false</AutomaticLevelLoad>", File.ReadAllText(Path.Combine(folder, "dmsettings.xml")))
    End Sub

    <Fact>
    Public Sub ClickOnTheMapSelectsAndShowsTheRoom()
        RunEditor(Sub(main)
                      OpenImage(main, image)
                      ' The pixel (51,43) falls in map cell (6,5), which is Level1BlockRoom.
                      Click(main.CompositeMap, MouseButtons.Left, 6 * 8 + 3, 5 * 8 + 3)
                      Assert.Equal(New Point(6, 5), main.CompositeMap.SelectedRoom)
                      Assert.Equal("Dungeon Master - Level 1", main.Text)
                      Assert.Equal(ScreenHex(0, TestImage.Level1BlockRoom), main.lblHex.Text)
                      Assert.True(main.MovableBlock.Visible)
                      ' Layout 1 puts combo 16 in column 5. Table 1's first pattern
                      ' {1,1,1,8,1,1,1} puts tile 8 on row 3. At 16 pixels a tile, this gives
                      ' (80,48), and the block shows 8 pixels up and left of that.
                      Assert.Equal(New Point(5 * 16 - 8, 3 * 16 - 8), main.MovableBlock.Location)
                      ' Plane 3 of this room is &H41: bit 6 is the block's move flag and the low
                      ' bits are layout 1. Plane 5 is 4, which the option toggler shows.
                      Assert.True(main.MovableBlock.Movable AndAlso main.chkBlock.BoolState)
                      Assert.Equal(4, main.OptionToggler.State)
                      Assert.Equal("Push block for shutter", main.OptionsLabel.Text)
                      ' The low two bits of plane 0, written as 2 by WriteLevel and kept by
                      ' SetDoors, give the border palette.
                      Assert.Equal(2, main.tglBorderPalette.State)

                      Click(main.CompositeMap, MouseButtons.Left, 5 * 8 + 3, 4 * 8 + 3)
                      ' Room (5,4) holds a key at item position 1, tile (1,1) of the room.
                      Assert.True(main.picItemSpot.Visible)
                      Assert.Equal(New Point(16, 16), main.picItemSpot.Location)
                      Assert.Equal(1, main.tglItemPos.State)
                      Assert.False(main.MovableBlock.Visible)

                      ' The boss room's plane 4 was ORed with &HC0. Bit 7 is read as dark and bit
                      ' 6 as sound 2, while plane 5's low three bits give options 1.
                      Click(main.CompositeMap, MouseButtons.Left, 7 * 8 + 3, 3 * 8 + 3)
                      Assert.True(main.chkDark.BoolState)
                      Assert.Equal(2, main.tglSound.State)
                      Assert.Equal(1, main.OptionToggler.State)
                      Assert.Equal(ScreenHex(0, TestImage.Level1Boss), main.lblHex.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub RoomTogglersChangeTheScreenBytes()
        ' Room (5,4) is Level1ItemRoomEntrance. It is the second room WriteLevel lists for level 1
        ' (k = 1), so its plane 4 holds 25 and its plane 5 holds 1 << 4.
        Dim room As Integer = 5 + 4 * 16
        RunEditor(Sub(main)
                      OpenImage(main, image)
                      Click(main.CompositeMap, MouseButtons.Left, 5 * 8 + 3, 4 * 8 + 3)
                      ' Each toggler takes the room chosen above. The assertions after saving show
                      ' which bytes each click changed.
                      Click(main.picDoorRight, MouseButtons.Right, 4, 4)
                      Click(main.picDoorTop, MouseButtons.Left, 4, 4)
                      Click(main.chkDark, MouseButtons.Left, 4, 4)
                      Click(main.chkBlock, MouseButtons.Left, 4, 4)
                      Click(main.tglSound, MouseButtons.Left, 4, 4)
                      Click(main.tglBorderPalette, MouseButtons.Left, 4, 4)
                      Click(main.OptionToggler, MouseButtons.Left, 4, 4)
                      Click(main.tglItemPos, MouseButtons.Left, 4, 4)
                      ' A left click on pnlCombos leaves the layout bits alone, as the plane 3
                      ' assertion below shows.
                      Click(main.pnlCombos, MouseButtons.Left, 4, 4)
                      Assert.Equal("Kill enemies for shutter", main.OptionsLabel.Text)

                      Click(main.CompositeMap, MouseButtons.Left, 6 * 8 + 3, 5 * 8 + 3)
                      ' Clicking the block in Level1BlockRoom clears plane 3 bit &H40 and keeps
                      ' layout 1.
                      Click(main.MovableBlock, MouseButtons.Left, 4, 4)
                      Assert.False(main.MovableBlock.Movable)

                      Click(main.CompositeMap, MouseButtons.Left, 7 * 8 + 3, 5 * 8 + 3)
                      ' The clear button works on Level1PassageB, whose screen bytes differ from
                      ' the defaults, so the test can see that they were reset.
                      main.btnClear.PerformClick()
                      main.btnSave.PerformClick()
                  End Sub)

        Dim saved() As Byte = File.ReadAllBytes(image)
        ' Top wall back to open, border palette 2 to 3; right door Locked1 on to Shutter, palette 1 to 2.
        Assert.Equal(original(TestImage.ScreenByte(0, room, 0)) And &H1C Or 0 << 5 Or 3, CInt(saved(TestImage.ScreenByte(0, room, 0))))
        ' Built, plane 1 is &H21, then SetDoors makes it &H35 with the right door at 5. &H35 And
        ' &HE0 = &H20 keeps the left door, and the expected value is &H20 Or &H1C Or 2 = &H3E.
        Assert.Equal(original(TestImage.ScreenByte(0, room, 1)) And &HE0 Or 7 << 2 Or 2, CInt(saved(TestImage.ScreenByte(0, room, 1))))
        Assert.Equal(original(TestImage.ScreenByte(0, room, 3)) Or &H40, CInt(saved(TestImage.ScreenByte(0, room, 3))))
        ' Dark, sound 1, the key kept; item position 2, options 1.
        Assert.Equal(&H80 Or 1 << 5 Or 25, CInt(saved(TestImage.ScreenByte(0, room, 4))))
        Assert.Equal(2 << 4 Or 1, CInt(saved(TestImage.ScreenByte(0, room, 5))))
        Assert.Equal(original(TestImage.ScreenByte(0, TestImage.Level1BlockRoom, 3)) And Not &H40, CInt(saved(TestImage.ScreenByte(0, TestImage.Level1BlockRoom, 3))))
        ' Clear screen: walls, palettes 2, no enemies, layout 0, the "no item" sword.
        Dim cleared As Integer = 7 + 5 * 16
        ' These six values are exactly the defaults that Build writes into every screen before the
        ' levels are laid over them.
        Assert.Equal(New Integer() {&H26, &H26, 0, 0, 3, 0}, Enumerable.Range(0, 6).Select(Function(plane) CInt(saved(TestImage.ScreenByte(0, cleared, plane)))).ToArray())
    End Sub

    <Fact>
    Public Sub EnemyWindowItemMenuAndLayoutMenuChangeTheScreenBytes()
        Dim room As Integer = 5 + 4 * 16
        RunEditor(Sub(main)
                      OpenImage(main, image)
                      Click(main.CompositeMap, MouseButtons.Left, 5 * 8 + 3, 4 * 8 + 3)

                      ' Enemy 10 of the simple sheet (column 2, row 1), eight of them.
                      Answer(main, Function(form) TypeOf form Is frmEnemy,
                             Sub(form)
                                 Dim enemies As frmEnemy = CType(form, frmEnemy)
                                 Click(enemies.picSimple, MouseButtons.Left, 40, 20)
                                 enemies.btn6.PerformClick()
                                 enemies.cmdDone.PerformClick()
                             End Sub)
                      Click(main.picEnemies, MouseButtons.Left, 4, 4)

                      ' The item sheet: the bow sits in the cell at (47, 30), item 10.
                      AnswerMenu(main, main.cmnItem, main.cmnItemList, main.picItem, New Point(47, 30))
                      Click(main.picItem, MouseButtons.Left, 4, 4)

                      ' The layout sheet: 25 by 15 cells after 3 pixels, (55, 23) is layout 10.
                      AnswerMenu(main, main.cmnItem, main.cmnItemMap, main.pnlCombos, New Point(55, 23))
                      Click(main.pnlCombos, MouseButtons.Right, 4, 4)
                      main.btnSave.PerformClick()
                  End Sub)

        Dim saved() As Byte = File.ReadAllBytes(image)
        ' Plane 2 holds the enemy in its low six bits (10), and the test expects 3 in its top two
        ' bits after btn6.
        Assert.Equal(3 << 6 Or 10, CInt(saved(TestImage.ScreenByte(0, room, 2))))
        ' Layout 10 goes into the low six bits of plane 3, and the other bits are not checked.
        Assert.Equal(10, saved(TestImage.ScreenByte(0, room, 3)) And &H3F)
        Assert.Equal(10, saved(TestImage.ScreenByte(0, room, 4)) And &H1F)
    End Sub

    <Fact>
    Public Sub LevelGroupTogglersAndItemPositionDraggerChangeTheLevelBytes()
        RunEditor(Sub(main)
                      OpenImage(main, image)
                      main.btnQ1L1.PerformClick()
                      ' Level 1 starts with enemy pair {&HBB, &H9D}. A left click must give {&H7B,
                      ' &H98}, the pair Build gives the next level, so the test expects the next
                      ' of the three pairs.
                      Click(main.EnemyGroupToggler, MouseButtons.Left, 4, 4)
                      ' The boss pair starts at {&HDB, &H9F}. A right click must give {&HDB,
                      ' &HA7}, the third pair, so the test expects it to step backward and wrap
                      ' past the first.
                      Click(main.BossGroupToggler, MouseButtons.Right, 4, 4)
                      ' Item position 1 starts on room tile (5,3) and is dragged two tiles right, one down.
                      main.btnShowItemPositions.PerformClick()
                      Assert.True(main.ItemPos1.Visible)
                      Assert.Equal(New Point(5 * 16, 3 * 16), main.ItemPos1.Location)
                      ' The drag grips the marker at (8,8) and moves it by 32 by 16 pixels, which
                      ' is two 16-pixel tiles right and one down.
                      Drag(main.ItemPos1, New Point(8, 8), 32, 16)
                      Assert.Equal(New Point(7 * 16, 4 * 16), main.ItemPos1.Location)
                      main.btnSave.PerformClick()
                      ' The saved image is the new baseline: closing asks nothing.
                      Assert.False(PrivateField(Of Rom)(main, "CurrentRom").CheckForChanges())
                  End Sub)

        Dim saved() As Byte = File.ReadAllBytes(image)
        Assert.Equal(TestImage.Size, saved.Length)
        Assert.Equal(New Byte() {&H7B, &H98}, saved.Skip(TestImage.EnemyGroupStart).Take(2).ToArray())
        Assert.Equal(New Byte() {&HDB, &HA7}, saved.Skip(TestImage.BossGroupStart).Take(2).ToArray())
        ' The first byte of quest 1's level 1 record (&H79 as built) must change with the drag.
        ' The other checks confirm that the file kept its size and that both group pairs were
        ' saved.
        Assert.Equal(&H9A, CInt(saved(TestImage.FirstQuestRecords(0))))
    End Sub

    <Fact>
    Public Sub SaveSaveAndPlayAndTheClosePrompt()
        Dim log As String = Path.Combine(folder, "opened.log")
        ' The stubs folder is found from the test binaries by climbing five folders and is put
        ' first on PATH. The variable below tells whatever runs there where to write its log.
        Dim stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/emulator"))
        Dim savedPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", stubs & Path.PathSeparator & savedPath)
        Environment.SetEnvironmentVariable("EMULATOR_STANDIN_LOG", log)
        Dim room As Integer = 0
        ' Screen 0 is a level 2 room with no room above it, so WriteLevel sets its top door field
        ' (bits 5-7) to 1. Each right click raises it by one: 2, then 3, then 4.
        Dim topDoor As Integer = TestImage.ScreenByte(0, room, 0)
        Try
            RunEditor(Sub(main)
                          OpenImage(main, image)
                          Click(main.picDoorTop, MouseButtons.Right, 4, 4)
                          main.btnSave.PerformClick()
                          Assert.Equal(2 << 5, File.ReadAllBytes(image)(topDoor) And &HE0)

                          Click(main.picDoorTop, MouseButtons.Right, 4, 4)
                          main.btnSaveAndPlay.PerformClick()
                          Assert.Equal(3 << 5, File.ReadAllBytes(image)(topDoor) And &HE0)
                          Dim waited As Stopwatch = Stopwatch.StartNew()
                          ' Save and Play does not wait for the started program, so the test polls
                          ' for the log file for up to 10 seconds.
                          While Not File.Exists(log) AndAlso waited.Elapsed.TotalSeconds < 10
                              Thread.Sleep(50)
                          End While
                          Assert.Equal(image, File.ReadAllText(log).Trim())

                          Click(main.picDoorTop, MouseButtons.Right, 4, 4)
                          ' Answering Cancel to the unsaved-changes box keeps the window open.
                          ' Answering No then closes it without saving, so the file stays at 3.
                          Answer(main, AddressOf IsMessageBox, Sub(box) PressButton(box, "Cancel"))
                          main.Close()
                          Assert.False(main.IsDisposed)
                          Answer(main, AddressOf IsMessageBox, Sub(box) PressButton(box, "No"))
                          main.Close()
                          Assert.True(main.IsDisposed)
                      End Sub)
            ' This read happens after the editor closed with No, so the third change (top door 4)
            ' must not be on disk.
            Assert.Equal(3 << 5, File.ReadAllBytes(image)(topDoor) And &HE0)

            RunEditor(Sub(main)
                          OpenImage(main, image)
                          Click(main.picDoorTop, MouseButtons.Right, 4, 4)
                          Answer(main, AddressOf IsMessageBox, Sub(box) PressButton(box, "Yes"))
                          main.Close()
                      End Sub)
            ' Reopening reads 3 from disk, the right click makes 4, and answering Yes saves it
            ' while closing.
            Assert.Equal(4 << 5, File.ReadAllBytes(image)(topDoor) And &HE0)
        Finally
            ' The test restores PATH and clears the log variable even when it fails, so other
            ' tests see the usual environment.
            Environment.SetEnvironmentVariable("PATH", savedPath)
            Environment.SetEnvironmentVariable("EMULATOR_STANDIN_LOG", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub CtrlSSavesAsTheSaveButtonDoesWithoutTheChangedOutsidePanel()
        Dim topDoor As Integer = TestImage.ScreenByte(0, 0, 0)
        RunEditor(Sub(main)
                      OpenImage(main, image)
                      Click(main.picDoorTop, MouseButtons.Right, 4, 4)
                      ' ProcessCmdKey is not public, so Ctrl+S is sent by reflection with an empty
                      ' Message.
                      main.GetType().GetMethod("ProcessCmdKey", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(main, New Object() {New Message(), Keys.Control Or Keys.S})
                      Assert.Equal(2 << 5, File.ReadAllBytes(image)(topDoor) And &HE0)
                      ' Pumping the queue for a second lets change events from the editor's own
                      ' write arrive. The panel must stay hidden and the tool strip enabled.
                      Pump(TimeSpan.FromMilliseconds(1000))
                      Assert.False(main.FileChangedPanel.Visible)
                      Assert.True(main.ToolStrip1.Enabled)
                  End Sub)
    End Sub

    <Fact>
    Public Sub FileChangedOutsideOffersIgnoreAndReload()
        RunEditor(Sub(main)
                      OpenImage(main, image)
                      Dim before As String = main.lblHex.Text
                      ' A file that does not match the watcher's "dungeon.nes" filter must not
                      ' raise the panel.
                      File.WriteAllText(Path.Combine(folder, "beside.txt"), "another file")
                      Pump(TimeSpan.FromMilliseconds(500))
                      Assert.False(main.FileChangedPanel.Visible)
                      ' Only screen 0's plane 0 is changed, to &H3, so lblHex's first two
                      ' characters show whether the outside bytes were loaded.
                      Dim changed() As Byte = CType(original.Clone(), Byte())
                      changed(TestImage.ScreenByte(0, 0, 0)) = &H3
                      File.WriteAllBytes(image, changed)
                      WaitFor(Function() main.FileChangedPanel.Visible)
                      ' One outside write may bring more than one change event.
                      Pump(TimeSpan.FromMilliseconds(500))
                      Assert.False(main.ToolStrip1.Enabled)
                      ' Ignore hides the panel and enables the tool strip again, but keeps the
                      ' bytes already loaded, so lblHex is unchanged.
                      main.IgnoreChangedFileButton.PerformClick()
                      Assert.False(main.FileChangedPanel.Visible)
                      Assert.True(main.ToolStrip1.Enabled)
                      Assert.Equal(before, main.lblHex.Text)

                      File.WriteAllBytes(image, changed)
                      WaitFor(Function() main.FileChangedPanel.Visible)
                      Pump(TimeSpan.FromMilliseconds(500))
                      main.ReloadChangedFileButton.PerformClick()
                      Assert.False(main.FileChangedPanel.Visible)
                      ' Reload reads the changed file, so lblHex now starts with "03" while the
                      ' other five bytes are the same.
                      Assert.Equal("03" & before.Substring(2), main.lblHex.Text)
                  End Sub)
    End Sub

    ''' <summary>
    ''' The six bytes of a screen of the built image as lblHex shows them.
    ''' </summary>
    Private Function ScreenHex(ByVal map As Integer, ByVal screen As Integer) As String
        ' The six planes of the screen are written as two-digit uppercase hex and joined with
        ' single spaces, the form lblHex uses.
        Return String.Join(" ", Enumerable.Range(0, 6).Select(Function(plane) original(TestImage.ScreenByte(map, screen, plane)).ToString("X2")))
    End Function
End Class
End Namespace
