Imports System.IO
Imports System.Linq
Imports DungeonMaster

Namespace EditorTests
''' <summary>
''' The rules the layout, stair, level data and map view jobs rest on: stair rooms read through a
''' screen's six bytes, the level map list and its free space, what the map maker draws, and the
''' draggers' limits and grid steps.
''' </summary>
Public Class EditorRuleTests

    <Fact>
    Public Sub StairDescriptorFieldsKeepToTheirBitsOfTheSixPlanes()
        Dim data() As Byte = Enumerable.Repeat(CByte(&HFF), 768).ToArray()
        Dim stairs As New Rom.StairDescriptor(data, 5)
        Dim planes As Func(Of Integer()) = Function() Enumerable.Range(0, 6).Select(Function(plane) CInt(data(5 + plane * &H80))).ToArray()
        Assert.True(stairs.IsItemRoom)

        stairs.ExitX = 12
        stairs.ExitY = 3
        stairs.Item = Rom.GameItem.Red_Ring
        stairs.ItemLocation = 2
        stairs.OptionsValue = 1
        stairs.IsItemRoom = False
        Dim entrance As PointB = stairs.Enterance2
        entrance.X = 4
        Assert.Equal(New Integer() {&HFF, &HF4, &HC3, &HFE, &HE0 Or 19, &HE9}, planes())
        Assert.Equal("FF F4 C3 FE F3 E9", stairs.GetBinaryData())
        Assert.Equal(New Integer() {12, 3, 2, 1}, {stairs.ExitX, stairs.ExitY, stairs.ItemLocation, stairs.OptionsValue})
        Assert.False(stairs.IsItemRoom)
        stairs.IsItemRoom = True
        Assert.Equal(&HFF, planes()(3))

        ' Cleared: entrances 0 and 1, exit (5,5), a passage holding the sword, no options.
        stairs.ClearData()
        Assert.Equal(New Integer() {0, 1, &H55, 62, 3, 0}, planes())
        Assert.Equal(&HFF, CInt(data(4)))
    End Sub

    <Fact>
    Public Sub LevelMapItemsAreReadAndWrittenWithTheirFreeSpace()
        Dim data() As Byte = TestImage.Build()
        Dim record As Integer = TestImage.FirstQuestRecords(0)
        Dim level As New LevelInfo(data, New LevelOffsets(0), 0, 1)
        Dim map As LevelInfo.LevelMap = level.GetLevelMap()
        ' Three compressed rows of one data byte each: 3 x 4 of the 44 bytes.
        Dim items() As LevelInfo.LevelMap.MapItem = map.GetItems
        Assert.Equal(New Point() {New Point(3, 1), New Point(1, 2), New Point(2, 3)}, items.Select(Function(item) New Point(item.X, item.Y)).ToArray())
        Assert.Equal(32, map.SizeLeft)
        Dim row As LevelInfo.LevelMap.MapItem = items(1)
        Assert.True(row.Compressed)
        Assert.Equal({3, 1, &HFF}, {row.Length, row.DataLength, CInt(row.GetByte(2))})
        row.AddByte()
        Assert.Equal(32, map.SizeLeft)
        map.RemoveItem(row)
        Assert.Equal(36, map.SizeLeft)
        Assert.Throws(Of ArgumentException)(Sub() map.RemoveItem(row))

        Dim added As LevelInfo.LevelMap.MapItem = map.AddItem()
        added.AddByte()
        added.SetByte(1, &H67)
        added.X = 6
        Assert.Equal(31, map.SizeLeft)
        map.WriteBackToROM()
        Assert.Equal(New Integer() {&H20, &H85, &H41, &HFB, &H20, &HC4, &H41, &HFF, &H20, &H68, 2, &H24, &H67, &HFF}, data.Skip(record + &H26).Take(14).Select(Function(b) CInt(b)).ToArray())
        Dim cells(,) As Byte = level.ExtractLevelMap()
        Assert.Equal({&H24, &HFB, &H24, &H24, &H67}, {cells(1, 2), cells(3, 1), cells(6, 0), cells(5, 0), cells(7, 0)}.Select(Function(b) CInt(b)).ToArray())
        Assert.Equal(31, level.GetLevelMap().SizeLeft)

        ' An emptied list is ended at its start, so no old entry is read back.
        For Each item As LevelInfo.LevelMap.MapItem In map.GetItems
            map.RemoveItem(item)
        Next
        Assert.Equal(44, map.SizeLeft)
        map.WriteBackToROM()
        Assert.Empty(level.GetLevelMap().GetItems)
        Assert.True(level.ExtractLevelMap().Cast(Of Byte)().All(Function(cell) cell = &H24))
        ' A run past the last column drops its last cell, and the run after it is still read.
        Dim runs() As Byte = {&H20, &H68, 3, &H67, &H67, &H67, &H20, &H82, &H41, &HFB, &HFF}
        runs.CopyTo(data, record + &H26)
        Assert.Equal({&H67, &HFB}, {level.ExtractLevelMap()(7, 0), level.ExtractLevelMap()(0, 1)}.Select(Function(b) CInt(b)).ToArray())

        ' Second-quest levels have their own room for the list; a position past the grid is refused.
        Assert.Equal(18 - 4, New LevelInfo(data, New LevelOffsets(0), 0, 2).GetLevelMap().SizeLeft)
        added.Y = 5
        Assert.Throws(Of OverflowException)(Sub() added.GetPositionDescriptor())
    End Sub

    <Fact>
    Public Sub MapMakerRenderDrawsEveryRoomOfItsWindow()
        Dim file As String = Path.GetTempFileName()
        Try
            TestImage.WriteTo(file)
            Dim image As New Rom(file)
            ' Three by two rooms of 256 by 176 from room (4,4).
            Dim maker As New MapMaker(New Rectangle(4, 4, 3, 2))
            maker.Images = LevelGraphics.GetGraphics(0)
            maker.Rom = image
            maker.MapIndex = 0
            Dim drawn As Func(Of Integer, Integer, Boolean) = Function(x, y) maker.MapImage.GetPixel(x * 256 + 8, y * 176 + 8).ToArgb() <> Color.Black.ToArgb()
            maker.Render()
            Assert.True(drawn(0, 0) AndAlso drawn(1, 0) AndAlso drawn(2, 0) AndAlso drawn(0, 1) AndAlso drawn(1, 1) AndAlso drawn(2, 1))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub DraggersKeepToTheirLimitsAndGridSteps()
        Using owner As New Panel()
            ' The map offset dragger as OpenRom sets it up: 8-pixel steps across, from -7 to 15.
            Dim picture As New PictureBox()
            owner.Controls.Add(picture)
            Dim offset As New Dragger(picture)
            offset.GridSize = New Size(8, 1)
            offset.ScrollY = False
            offset.MaxValues = New Point(15, 0)
            offset.MinValues = New Point(-7, 0)
            Dim values As New List(Of Point)
            AddHandler offset.ValueChanged, Sub(sender, value) values.Add(value)
            Drag(picture, New Point(10, 10), 15, 30)
            Drag(picture, New Point(10, 10), 400, 0)
            Assert.Equal(New Point(120, 0), picture.Location)
            Drag(picture, New Point(10, 10), -400, 0)
            Assert.Equal(New Point(-56, 0), picture.Location)
            Assert.Equal({New Point(1, 0), New Point(15, 0), New Point(-7, 0)}, values)

            ' An item position: 16-pixel cells within 12 by 7, one event a cell entered.
            Dim marker As New PictureBox()
            owner.Controls.Add(marker)
            Dim item As New BetterDragger()
            item.Control = marker
            item.GridSize = 16
            item.Range = New Size(12, 7)
            Dim moves As Integer = 0
            AddHandler item.ControlDragged, Sub(sender, e) moves += 1
            Drag(marker, New Point(8, 8), 40, 20)
            Assert.Equal(New Point(3, 1), item.DragPosition)
            Drag(marker, New Point(8, 8), 4, 4)
            Drag(marker, New Point(8, 8), -11, 0)
            Assert.Equal(New Point(2, 1), item.DragPosition)
            Drag(marker, New Point(8, 8), 500, 500)
            Assert.Equal(New Point(11 * 16, 6 * 16), marker.Location)
            Assert.Equal(3, moves)
        End Using
    End Sub
End Class
End Namespace
