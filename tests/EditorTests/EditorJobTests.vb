Imports System.IO
Imports System.Linq
Imports DungeonMaster

Namespace EditorTests
''' <summary>
''' The editor's layout, stair, level data, map view, help and window jobs on a made-up image, each
''' driven through frmMain's handlers and the dialogs they open, on a window Program.Main shows.
''' </summary>
Public Class EditorJobTests
    Inherits EditorFolder

    ''' <summary>
    ''' Offset of level 1's first-quest record in the made-up image. The tests check saved fields
    ''' relative to it: +4 to +7, +11 onward for stair slots, +21, +22 onward, and +&amp;H26 for the
    ''' level map list.
    ''' </summary>
    Private ReadOnly record As Integer = TestImage.FirstQuestRecords(0)

    Public Sub New()
        ' The image is written in the constructor, so every test opens, edits and saves its own
        ' fresh copy. The assertions read exact bytes, so leftovers from another test would break
        ' them.
        TestImage.WriteTo(image)
    End Sub

    <Fact>
    Public Sub EditLayoutSetsTheClickedColumnAndRedrawsTheRoomAndItsMipMap()
        ' Map cells are 8 pixels square. Adding 3 lands the click inside cell (column, row) rather
        ' than on its border.
        RunOnLevel1(Sub(main)
                        ' Room (1,2) has layout 44: Cancel in the warning leaves it unedited.
                        Click(main.CompositeMap, MouseButtons.Left, 1 * 8 + 3, 2 * 8 + 3)
                        Dim warned As Boolean = False
                        ' The handler is registered before the button that shows the box is
                        ' clicked, so it is in place when the box appears.
                        Answer(main, AddressOf IsMessageBox,
                               Sub(box)
                                   warned = True
                                   box.DialogResult = DialogResult.Cancel
                               End Sub)
                        ' Because the warning is cancelled, the layout editor must not open. The
                        ' later byte check on layout 1 also shows that layout 44 is not what gets
                        ' saved.
                        main.btnEditLayout.PerformClick()
                        Assert.True(warned)
                        ' Room (6,5) has layout 1; combo 2 is all water (tile 6), combo 0 all floor.
                        Click(main.CompositeMap, MouseButtons.Left, 6 * 8 + 3, 5 * 8 + 3)
                        Answer(main, Function(form) TypeOf form Is LayoutEditor,
                               Sub(form)
                                   Dim editor As LayoutEditor = CType(form, LayoutEditor)
                                   ' Palette and layout columns are 16 pixels wide. 2 * 16 + 4
                                   ' picks palette column 2 (combo 2), and y = 20 falls inside the
                                   ' strip.
                                   Click(editor.comboPalette, MouseButtons.Left, 2 * 16 + 4, 20)
                                   ' Puts the chosen combo into column 3 of layout 1.
                                   Click(editor.LayoutDisplay, MouseButtons.Left, 3 * 16 + 4, 20)
                                   editor.Close()
                               End Sub)
                        main.btnEditLayout.PerformClick()
                        ' Layout 1's mip map cell is at (26,1), two pixels a tile.
                        Dim mipMap As Bitmap = PrivateField(Of Bitmap)(main, "bMipMap")
                        ' Column 3 starts 3 * 2 pixels into the cell at (26,1), and the extra 1 is
                        ' its second pixel. Row 1 + 6 is inside the room, so any row of the edited
                        ' column shows water.
                        Assert.Equal(Rom.MMColors.Water.ToArgb(), mipMap.GetPixel(26 + 3 * 2 + 1, 1 + 6).ToArgb())
                        ' Column 4 was not clicked, so it keeps its floor colour. Only the clicked
                        ' column may change.
                        Assert.Equal(Rom.MMColors.Floor.ToArgb(), mipMap.GetPixel(26 + 4 * 2 + 1, 1 + 6).ToArgb())
                        main.btnSave.PerformClick()
                    End Sub)
        ' Layout 1 starts 12 bytes past LayoutStart, with one byte per column. Column 3's byte
        ' must now hold combo 2.
        Assert.Equal(2, CInt(Saved()(TestImage.LayoutStart + 12 + 3)))
    End Sub

    <Fact>
    Public Sub LayoutEditorPlusPagesToTheLastCombosAndNoFurther()
        RunOnLevel1(Sub(main)
                        Click(main.CompositeMap, MouseButtons.Left, 6 * 8 + 3, 5 * 8 + 3)
                        Answer(main, Function(form) TypeOf form Is LayoutEditor,
                               Sub(form)
                                   Dim editor As LayoutEditor = CType(form, LayoutEditor)
                                   ' The plus button is pressed three times. If it paged past the
                                   ' last combos, column 31 below would not hold combo 79.
                                   For page As Integer = 1 To 3
                                       editor.Button1.PerformClick()
                                   Next
                                   ' The last column of the last page is combo 79, the image's last.
                                   Click(editor.comboPalette, MouseButtons.Left, 31 * 16 + 4, 20)
                                   Click(editor.LayoutDisplay, MouseButtons.Left, 3 * 16 + 4, 20)
                                   editor.Close()
                               End Sub)
                        main.btnEditLayout.PerformClick()
                        main.btnSave.PerformClick()
                    End Sub)
        ' Same column byte as the first test, now holding the last combo, 79.
        Assert.Equal(79, CInt(Saved()(TestImage.LayoutStart + 12 + 3)))
    End Sub

    <Fact>
    Public Sub StairMenusAddEditAndRemoveAStairway()
        RunOnLevel1(Sub(main)
                        ' Add at (10,6): the first free slot (2) takes the room; its exit is dragged
                        ' two cells right and one down, its first entrance to (3,2).
                        Raise(main.CompositeMap, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 10 * 8 + 3, 6 * 8 + 3, 0))
                        ' Raising OnMouseDown only prepares the menu. It is then shown by hand at
                        ' the same point so its items can be clicked.
                        Dim menu As ContextMenuStrip = main.CompositeMap.ContextMenuStrip
                        Dim edited As New List(Of Integer)
                        ' Collects the slot index of each stair edit the map reports. Exactly one,
                        ' slot 2, is expected from the add.
                        AddHandler main.CompositeMap.EditStairData, Sub(sender, e) edited.Add(e.Index)
                        menu.Show(main.CompositeMap, New Point(10 * 8 + 3, 6 * 8 + 3))
                        AnswerStairForm(main, Sub(stairs)
                                                  ' A new slot shows the same six bytes
                                                  ' StairDescriptor.ClearData writes. Those are
                                                  ' entrances 0 and 1, exit (5,5), and a passage.
                                                  Assert.Equal("00 01 55 3E 03 00", stairs.Text)
                                                  ' The exit marker moves in 16-pixel cells: 32 across
                                                  ' is two cells and 16 down is one, so the exit goes
                                                  ' from (5,5) to (7,6).
                                                  Drag(stairs.ExitPosition, New Point(4, 4), 32, 16)
                                                  Drag(stairs.picStairs0, New Point(2, 2), 24, 16)
                                              End Sub)
                        menu.Items(0).PerformClick()
                        menu.Close()
                        ' Single fails if no icon, or more than one, claims slot 2.
                        Dim icon As Control = main.CompositeMap.Controls.OfType(Of CompositeMapStairIcon)().Single(Function(i) i.StairIndex = 2)
                        Assert.True(icon.Visible)
                        ' (80,48) is 10 * 8, 6 * 8, the top-left of room (10,6).
                        Assert.Equal(New Point(80, 48), icon.Location)
                        Assert.Equal({2}, edited)

                        ' Edit: an item room holding item 19 (column 3, row 2 of the item sheet).
                        Raise(icon, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0))
                        AnswerStairForm(main, Sub(stairs)
                                                  stairs.ItemButton.PerformClick()
                                                  Assert.False(stairs.picStairs1.Visible)
                                                  Click(stairs.Panel1, MouseButtons.Left, 3 * 20 + 5, 2 * 20 + 5)
                                              End Sub)
                        ' Item 0 of the icon's own menu opens the stair form for that slot.
                        icon.ContextMenuStrip.Items(0).PerformClick()
                        main.btnSave.PerformClick()
                        ' Screens are numbered row * 16 + column.
                        Dim room As Integer = 10 + 6 * 16
                        ' Plane 2 &H76 is exit (7,6), with X in the high nibble. Plane 3 goes from
                        ' &H3E to &H3F because the item-room flag is its bit 0. Plane 4 is item
                        ' 19.
                        Assert.Equal(New Integer() {&H23, &H1, &H76, &H3F, 19, 0}, Enumerable.Range(0, 6).Select(Function(plane) CInt(Saved()(TestImage.ScreenByte(0, room, plane)))).ToArray())
                        ' Stair slots are one byte each from record + 11. Slot 2's byte holds the
                        ' room the stairway occupies.
                        Assert.Equal(room, CInt(Saved()(record + 11 + 2)))

                        ' Dragged one cell right; a move after the button is up leaves it there.
                        Drag(icon, New Point(2, 2), 8, 0)
                        ' The button is already up, so this move must not shift the icon again.
                        Raise(icon, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 10, 2, 0))
                        Assert.Equal(New Point(88, 48), icon.Location)
                        main.btnSave.PerformClick()
                        ' One cell right is screen number + 1.
                        Assert.Equal(room + 1, CInt(Saved()(record + 11 + 2)))

                        ' Item 1 removes the stairway and hides its icon.
                        icon.ContextMenuStrip.Items(1).PerformClick()
                        Assert.False(icon.Visible)
                        main.btnSave.PerformClick()
                    End Sub)
        ' &HFF is what an emptied slot holds.
        Assert.Equal(&HFF, CInt(Saved()(record + 11 + 2)))
    End Sub

    <Fact>
    Public Sub ScreenStairLinkEditsThePassageAndGoesToItsOtherEnd()
        RunOnLevel1(Sub(main)
                        ' Selecting room (5,5), one end of a passage, shows both links.
                        Click(main.CompositeMap, MouseButtons.Left, 5 * 8 + 3, 5 * 8 + 3)
                        Assert.True(main.btnEditScreenStairs.Visible AndAlso main.btnGoToDest.Visible)
                        ' The passage kept in screen (12,7) joins (5,5) and (7,5); its second end is
                        ' dragged one cell right.
                        AnswerStairForm(main, Sub(stairs)
                                                  ' The form shows the six bytes of screen (12,7), the
                                                  ' screen that holds this passage.
                                                  Assert.Equal("55 57 55 3E 0A 00", stairs.Text)
                                                  Assert.Equal(New Point(92, 44), stairs.ExitPosition.Location)
                                                  Assert.Equal(New Point(56, 40), stairs.picStairs1.Location)
                                                  Drag(stairs.picStairs1, New Point(2, 2), 8, 0)
                                              End Sub)
                        ' The links are driven through OnLinkClicked with their first link, the
                        ' way a user click arrives.
                        Raise(main.btnEditScreenStairs, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(main.btnEditScreenStairs.Links(0)))
                        Raise(main.btnGoToDest, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(main.btnGoToDest.Links(0)))
                        ' Going to the destination selects the passage's other end. That end is
                        ' now (8,5) after the drag, which shows the edit was applied before the
                        ' jump.
                        Assert.Equal(New Point(8, 5), main.CompositeMap.SelectedRoom)
                        main.btnSave.PerformClick()
                    End Sub)
        ' Plane 1 of screen (12,7) goes from &H57 to &H58, the moved second end.
        Assert.Equal(&H58, CInt(Saved()(TestImage.ScreenByte(0, 12 + 7 * 16, 1))))
    End Sub

    <Fact>
    Public Sub LevelMarkersOffsetDraggersAndSubScreenMapWriteTheLevelRecord()
        RunOnLevel1(Sub(main)
                        ' The map offset dragger two 8-pixel steps left (offset -4 to -2), the
                        ' sub-screen offset one right of it (offset 1); the sub-screen map's cell (3,1)
                        ' flipped.
                        Drag(main.picLittleMap, New Point(10, 10), -16, 0)
                        Assert.Equal(16, main.picLittleMap.Left)
                        Drag(main.picSubmapOffset, New Point(4, 4), 8, 0)
                        ' Sub-screen map cells are 8 pixels. (3 * 8 + 2, 1 * 8 + 2) hits cell
                        ' (3,1).
                        Click(main.picSubMap, MouseButtons.Left, 3 * 8 + 2, 1 * 8 + 2)
                        ' Each marker is dragged to its own cell of picMap's 16 by 8 pixel grid, the
                        ' level's column plus two.
                        Dim targets As New Dictionary(Of Label, Point) From {{main.lblStart, New Point(5, 3)}, {main.lblBoss, New Point(6, 2)}, {main.lblCompass, New Point(7, 0)}}
                        For Each target As KeyValuePair(Of Label, Point) In targets
                            Dim label As Label = target.Key
                            ' Each drag distance is measured from the label's current spot inside
                            ' picMap. That way it ends 2 pixels into its target cell, wherever it
                            ' started.
                            Drag(label, New Point(2, 2), target.Value.X * 16 + 2 - (label.Left - main.picMap.Left), target.Value.Y * 8 + 2 - (label.Top - main.picMap.Top))
                            ' Labels snap to their cell's left edge plus 4.
                            Assert.Equal(main.picMap.Left + target.Value.X * 16 + 4, label.Left)
                        Next
                        main.btnSave.PerformClick()
                    End Sub)
        Dim data() As Byte = Saved()
        ' Bytes record + 4 to + 7 take the boss, start, compass and offset edits made above.
        Assert.Equal(New Integer() {1, &HF0, &H37, &H9}, {data(record + 4), data(record + 5), data(record + 6), data(record + 7)}.Select(Function(b) CInt(b)).ToArray())
        ' record + 21 holds the two offsets written by the draggers.
        Assert.Equal(&H28, CInt(data(record + 21)))
        ' The byte for column 3 of the sub-screen map list, which starts at record + 22, changes
        ' with the click on cell (3,1).
        Assert.Equal(&HBC, CInt(data(record + 22 + 3)))
    End Sub

    <Fact>
    Public Sub LevelMapWindowAddsAndRemovesEntriesAndTiles()
        RunOnLevel1(Sub(main)
                        Answer(main, Function(form) TypeOf form Is frmMap,
                               Sub(form)
                                   Dim map As frmMap = CType(form, frmMap)
                                   ' Three compressed entries of one data byte: 44 - 12 = 32 free.
                                   Assert.Equal("Free Space:  20", map.lblFreeSpace.Text)
                                   ' Entries are laid out on a 16 by 18 pixel grid with a 1-pixel
                                   ' inset.
                                   Assert.Equal(New Point(3 * 16 + 1, 1 * 18 + 1), EntryAt(map, 3, 1).Location)
                                   map.btnAddItem.PerformClick()
                                   map.btnAdd.PerformClick()
                                   map.btnSubtract.PerformClick()
                                   ' 1C is 28. The added entry with one data byte takes 4 bytes:
                                   ' add then subtract cancel each other out.
                                   Assert.Equal("Free Space:  1C", map.lblFreeSpace.Text)
                                   map.btnAdd.PerformClick()
                                   ' A further data byte costs one more, giving 1B.
                                   Assert.Equal("Free Space:  1B", map.lblFreeSpace.Text)
                                   ' The new entry's menu: vertical, then compressed (cut to one tile, 16 used).
                                   Dim added As Panel = EntryAt(map, 0, 0)
                                   For Each item As MenuItem In {map.mnuVertical, map.mnuCompressed}
                                       ' The menu answer is armed first, then the right click
                                       ' opens cmnItemProps on the new entry.
                                       AnswerMenu(map, map.cmnItemProps, item, added, New Point(2, 2))
                                       Raise(added, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0))
                                   Next
                                   ' Row 2's entry (three rooms from column 1) removed.
                                   Click(EntryAt(map, 1, 2), MouseButtons.Left, 2, 2)
                                   ' Removing the 4-byte row 2 entry brings the total back to 32
                                   ' free. That means the compressed new entry now uses 4 bytes as
                                   ' well.
                                   map.btnRemoveItem.PerformClick()
                                   Assert.Equal("Free Space:  20", map.lblFreeSpace.Text)
                                   map.Close()
                               End Sub)
                        ' Clicking picMap opens the level map window that the handler above
                        ' answers.
                        Click(main.picMap, MouseButtons.Left, 4, 4)
                        main.btnSave.PerformClick()
                    End Sub)
        Dim expected() As Integer = {&H20, &H85, &H41, &HFB, &H20, &HC4, &H41, &HFF, &H20, &H62, &HC1, &H24, &HFF}
        ' The list starts at record + &H26. Here each entry is 4 bytes, and the list ends with
        ' &HFF.
        Assert.Equal(expected, Saved().Skip(record + &H26).Take(expected.Length).Select(Function(b) CInt(b)).ToArray())
    End Sub

    <Fact>
    Public Sub ViewMapDrawsTheLevelsRoomsOnly()
        RunOnLevel1(Sub(main)
                        main.btnViewMap.PerformClick()
                        ' btnViewMap opens the viewer without blocking, so it is looked up among
                        ' the open forms.
                        Dim viewer As MapViewer = Application.OpenForms.OfType(Of MapViewer)().Single()
                        Dim map As Bitmap = CType(viewer.Controls.OfType(Of PictureBox)().Single().Image, Bitmap)
                        ' Eight by eight rooms of 256 by 176 from column 4 (the level's map offset).
                        Assert.Equal(New Size(8 * 256, 8 * 176), map.Size)
                        Dim level1 As Integer = 0, others As Integer = 0
                        For column As Integer = 0 To 7
                            For row As Integer = 0 To 7
                                ' Pixel (8,8) inside each room is sampled. Black means the room
                                ' was not drawn.
                                Dim drawn As Boolean = map.GetPixel(column * 256 + 8, row * 176 + 8).ToArgb() <> Color.Black.ToArgb()
                                ' Columns are shifted by 4 to match the map offset. Only rooms
                                ' whose map data is 11 may be drawn.
                                If main.CompositeMap.GetMapData(column + 4, row) = 11 Then
                                    Assert.True(drawn)
                                    level1 += 1
                                Else
                                    Assert.False(drawn)
                                    others += 1
                                End If
                            Next
                        Next
                        ' Nine rooms fall in this window. `others` is counted but not checked.
                        Assert.Equal(9, level1)
                        viewer.Close()
                    End Sub)
    End Sub

    <Fact>
    Public Sub HelpOpensOnAboutAndSwitchesBetweenItsTopics()
        RunOnLevel1(Sub(main)
                        main.btnHelp.PerformClick()
                        Dim help As HelpForm = Application.OpenForms.OfType(Of HelpForm)().Single()
                        Dim shown As New List(Of String)
                        For Each topic As ToolStripButton In {help.btnAbout, help.btnGettingStarted, help.btnEditingNotes, help.btnMapEditing}
                            ' About is already showing when help opens, so it is checked without a
                            ' click.
                            If topic IsNot help.btnAbout Then topic.PerformClick()
                            Assert.Equal(topic.Text, help.Text)
                            ' Exactly one toolbar button, the current topic, may be checked.
                            Assert.Equal(New ToolStripButton() {topic}, help.Toolbar.Items.OfType(Of ToolStripButton)().Where(Function(button) button.Checked).ToArray())
                            shown.Add(help.HelpText.Text)
                        Next
                        ' All four texts must be non-empty and different from one another.
                        Assert.Equal(4, shown.Where(Function(text) text.Length > 0).Distinct().Count())
                        help.Close()
                    End Sub)
    End Sub

    <Fact>
    Public Sub MoreLessPopupAndWarningButton()
        ' A settings file broken off mid-element is written before the editor starts. The warning
        ' button checked below is expected to be available.
        File.WriteAllText(Path.Combine(folder, "dmsettings.xml"), "<Settings><AutomaticLevelLoad>")
        RunOnLevel1(Sub(main)
                        ' Collapsed, the extras panel starts exactly at the client area's right
                        ' edge.
                        Assert.Equal(main.ExtrasPanel.Left, main.ClientSize.Width)
                        main.BtnToggleExpand.PerformClick()
                        Assert.Equal(main.ExtrasPanel.Right, main.ClientSize.Width)
                        Assert.Equal("Less", main.BtnToggleExpand.Text)
                        main.BtnToggleExpand.PerformClick()
                        Assert.Equal(main.ExtrasPanel.Left, main.ClientSize.Width)

                        Answer(main, Function(form) TypeOf form Is Popup,
                               Sub(form)
                                   Dim info As Popup = CType(form, Popup)
                                   Assert.Equal("Dungeon Master", info.TitleLabel.Text)
                                   Assert.Equal({"Yes/No", "Last", "Longest"}, {info.Button1.Text, info.Button2.Text, info.Button3.Text})
                                   info.Button3.PerformClick()
                               End Sub)
                        ' Clicking lblLevel opens the popup answered above. Button3 closes it.
                        Click(main.lblLevel, MouseButtons.Left, 4, 4)

                        Assert.True(main.WarningButton.Available)
                        Dim warned As String = Nothing
                        Answer(main, AddressOf IsMessageBox,
                               Sub(box)
                                   warned = box.Text
                                   box.DialogResult = DialogResult.OK
                               End Sub)
                        ' Confirming the warning clears Program.WarningText and hides the button.
                        main.WarningButton.PerformClick()
                        Assert.Equal("Dungeon Master - Warning", warned)
                        Assert.Null(Program.WarningText)
                        Assert.False(main.WarningButton.Available)
                    End Sub)
    End Sub

    Private Function Saved() As Byte()
        ' Reads the whole image as last saved, so each assertion needs a btnSave click before it.
        Return File.ReadAllBytes(image)
    End Function

    ''' <summary>
    ''' The frame of the level map window's entry that starts on grid cell (x, y).
    ''' </summary>
    Private Shared Function EntryAt(ByVal map As frmMap, ByVal x As Integer, ByVal y As Integer) As Panel
        ' Displays holds MapDisplay objects. Single throws unless exactly one entry starts at (x,
        ' y).
        Return PrivateField(Of ArrayList)(map, "Displays").Cast(Of MapDisplay)().Single(Function(entry) entry.MapItem.X = x AndAlso entry.MapItem.Y = y).Container
    End Function

    Private Sub AnswerStairForm(ByVal main As Form, ByVal edit As Action(Of StairForm))
        Answer(main, Function(form) TypeOf form Is StairForm,
               Sub(form)
                   edit(CType(form, StairForm))
                   ' Button1 is pressed after the edits so the form closes with them applied.
                   CType(form, StairForm).Button1.PerformClick()
               End Sub)
    End Sub

    ''' <summary>
    ''' Runs the editor with the image opened and quest 1 level 1 chosen, then job.
    ''' </summary>
    Private Sub RunOnLevel1(ByVal job As Action(Of frmMain))
        ' The image is opened and level 1 of quest 1 chosen before each job. All the offsets and
        ' rooms used by the tests assume that level.
        RunEditor(Sub(main)
                      OpenImage(main, image)
                      main.btnQ1L1.PerformClick()
                      job(main)
                  End Sub)
    End Sub
End Class
End Namespace
