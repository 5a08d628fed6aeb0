Imports System.IO

Namespace EditorTests
''' <summary>
''' Builds a made-up cartridge image byte by byte (16-byte header plus 128 KiB), laid out at the file
''' positions Rom, LevelInfo and LevelOffsets read: combo pointer table and combo data, room layouts,
''' the underworld map planes, level records and the enemy and boss group bytes. Quest 1 map 0 holds
''' level 2 (top left) and level 1 (shifted four columns right), map 1 holds level 7 and map 2 quest 2
''' level 1.
''' </summary>
Public Module TestImage
    Public Const Size As Integer = 16 + 128 * 1024
    Public Const ComboTableStart As Integer = &HC000
    Public Const ComboDataStart As Integer = &HC00A
    Public Const LayoutStart As Integer = &H45F0
    Public Const MapStart As Integer = &H1A880
    Public Const EnemyGroupStart As Integer = &HC012
    Public Const BossGroupStart As Integer = &HC026
    Public ReadOnly FirstQuestRecords() As Integer = {103477, 103729, 103981, 104233, 104485, 104737, 104989, 105241, 105493}
    Public ReadOnly SecondQuestRecords() As Integer = {98687, 98744, 98799, 98860, 98917, 98984, 99048, 99111, 99178}

    ''' <summary>
    ''' Level 1's entrance, boss room, a room with a lone block (layout 1, block may move, options
    ''' "push block for shutter") and the two ends of its passage; map 0 screen indexes.
    ''' </summary>
    Public Const Level1Entrance As Integer = 6 + 7 * 16
    Public Const Level1Boss As Integer = 7 + 3 * 16
    Public Const Level1BlockRoom As Integer = 6 + 5 * 16
    Public Const Level1PassageA As Integer = 5 + 5 * 16
    Public Const Level1PassageB As Integer = 7 + 5 * 16
    Public Const Level1ItemRoomEntrance As Integer = 5 + 4 * 16

    ''' <summary>
    ''' Byte plane (0 to 5) of one screen of an underworld map, as a file position.
    ''' </summary>
    Public Function ScreenByte(ByVal map As Integer, ByVal screen As Integer, ByVal plane As Integer) As Integer
        Return MapStart + map * 768 + plane * &H80 + screen
    End Function

    Public Function Build() As Byte()
        Dim data(Size - 1) As Byte
        ' Header: magic, eight 16 KiB program banks, no character banks, mapper 1 with battery.
        Array.Copy(New Byte() {&H4E, &H45, &H53, &H1A, 8, 0, &H12, 0}, data, 8)
        WriteCombos(data)
        WriteLayouts(data)
        For level As Integer = 0 To 8
            data(EnemyGroupStart + level * 2) = New Byte() {&HBB, &H7B, &H9B}(level Mod 3)
            data(EnemyGroupStart + level * 2 + 1) = New Byte() {&H9D, &H98, &H9A}(level Mod 3)
            data(BossGroupStart + level * 2) = &HDB
            data(BossGroupStart + level * 2 + 1) = New Byte() {&H9F, &HA3, &HA7}(level Mod 3)
        Next
        For map As Integer = 0 To 2
            For screen As Integer = 0 To 127
                ' Walls all round, palettes 2, layout 0, the "no item" sword.
                data(ScreenByte(map, screen, 0)) = &H26
                data(ScreenByte(map, screen, 1)) = &H26
                data(ScreenByte(map, screen, 4)) = 3
            Next
        Next
        For level As Integer = 0 To 8
            WriteLevel(data, FirstQuestRecords(level), level + 1, 0, Nothing, 0)
            WriteLevel(data, SecondQuestRecords(level), level + 1, 0, Nothing, 0)
        Next
        ' Level map bytes: &H67 room in the upper row, &HFB in the lower row, &HFF in both.
        Dim level1(7, 3) As Byte
        level1(1, 2) = &HFF : level1(2, 2) = &HFF : level1(3, 2) = &HFF
        level1(2, 3) = &HFF : level1(3, 1) = &HFB
        WriteLevel(data, FirstQuestRecords(0), 1, -4, level1, 0)
        Dim level2(7, 3) As Byte
        level2(0, 0) = &HFF : level2(1, 0) = &HFF : level2(2, 0) = &HFF : level2(1, 1) = &H67
        WriteLevel(data, FirstQuestRecords(1), 2, 0, level2, 0)
        Dim level7(7, 3) As Byte
        level7(0, 0) = &HFF : level7(1, 0) = &HFF
        WriteLevel(data, FirstQuestRecords(6), 7, 0, level7, 1)
        Dim secondQuest1(7, 3) As Byte
        secondQuest1(2, 1) = &HFF : secondQuest1(3, 1) = &HFF : secondQuest1(4, 1) = &HFF
        WriteLevel(data, SecondQuestRecords(0), 1, 0, secondQuest1, 2)

        Dim record As Integer = FirstQuestRecords(0)
        data(record + 6) = &H76 : data(record + 7) = &H37 : data(record + 21) = &H37
        ' Level 1 stairs: a passage between its rooms (5,5) and (7,5), kept in screen (12,7), and an
        ' item room (a bow) under room (5,4), kept in screen (13,7).
        data(record + 11) = &H7C : data(record + 12) = &H7D
        WriteStairRoom(data, 0, &H7C, Level1PassageA, Level1PassageB, False, 10)
        WriteStairRoom(data, 0, &H7D, Level1ItemRoomEntrance, &HFF, True, 10)
        data(record + 22 + 2) = &HF0 : data(record + 22 + 3) = &HFC
        ' The door pairs between (5,4) and (6,4) are locked, between (6,5) and (6,6) bombable.
        SetDoors(data, 0, 5 + 4 * 16, -1, -1, -1, 5) : SetDoors(data, 0, 6 + 4 * 16, -1, -1, 5, -1)
        SetDoors(data, 0, Level1BlockRoom, -1, 4, -1, -1) : SetDoors(data, 0, 6 + 6 * 16, 4, -1, -1, -1)
        ' Block room: layout 1, block may move, options 4; boss room: sound 2, dark, options 1.
        data(ScreenByte(0, Level1BlockRoom, 3)) = &H41
        data(ScreenByte(0, Level1BlockRoom, 5)) = 4
        data(ScreenByte(0, Level1Boss, 4)) = data(ScreenByte(0, Level1Boss, 4)) Or &HC0
        data(ScreenByte(0, Level1Boss, 5)) = data(ScreenByte(0, Level1Boss, 5)) And &HF8 Or 1
        Return data
    End Function

    Public Sub WriteTo(ByVal path As String)
        File.WriteAllBytes(path, Build())
    End Sub

    ''' <summary>
    ''' The pointer table holds five little-endian pointers, &amp;HC000-based; table 0 starts at the
    ''' first combo byte. A combo is runs of one tile: bits 4-6 the run length minus one, bits 0-3
    ''' the tile, bit 7 set on a combo's first byte. Table 0 opens with eight one-tile combos (floor,
    ''' block, water, sand, blank, stairs and two statues) before the group bytes that share its
    ''' bytes; tables 1 to 4 follow from &amp;HC03A, &amp;H80 bytes apart.
    ''' </summary>
    Private Sub WriteCombos(ByVal data() As Byte)
        For i As Integer = ComboDataStart To ComboDataStart + &H12EC - 1
            data(i) = &HE1
        Next
        Dim tiles() As Byte = {1, 0, 6, 5, 7, 4, 2, 3}
        For i As Integer = 0 To 7
            data(ComboDataStart + i) = &HE0 Or tiles(i)
        Next
        Dim patterns()() As Byte = { _
            New Byte() {1, 1, 1, 8, 1, 1, 1}, New Byte() {0, 1, 1, 1, 1, 1, 0}, New Byte() {1, 0, 1, 1, 1, 0, 1}, _
            New Byte() {1, 1, 6, 6, 6, 1, 1}, New Byte() {1, 2, 1, 1, 1, 3, 1}, New Byte() {1, 1, 1, 4, 1, 1, 1}, _
            New Byte() {5, 5, 1, 1, 1, 5, 5}, New Byte() {1, 0, 0, 1, 0, 0, 1}, New Byte() {0, 0, 1, 1, 1, 0, 0}, _
            New Byte() {1, 1, 0, 0, 0, 1, 1}, New Byte() {6, 6, 6, 1, 6, 6, 6}, New Byte() {1, 6, 1, 6, 1, 6, 1}, _
            New Byte() {1, 1, 1, 1, 1, 1, 0}, New Byte() {0, 1, 1, 1, 1, 1, 1}, New Byte() {1, 5, 5, 5, 5, 5, 1}, _
            New Byte() {1, 0, 1, 0, 1, 0, 1}}
        For table As Integer = 1 To 4
            Dim position As Integer = &H30 + (table - 1) * &H80
            data(ComboTableStart + table * 2) = CByte((position + 10) And &HFF)
            data(ComboTableStart + table * 2 + 1) = CByte((position + 10) >> 8)
            For index As Integer = 0 To 15
                ' Table 1 holds the patterns as listed, the others the same ones with tiles turned.
                Dim cells() As Byte = CType(patterns((index + table - 1) Mod 16).Clone(), Byte())
                If table > 1 Then Array.Reverse(cells)
                For Each b As Byte In EncodeCombo(cells)
                    data(ComboDataStart + position) = b
                    position += 1
                Next
            Next
        Next
        data(ComboTableStart) = 10
    End Sub

    Private Function EncodeCombo(ByVal cells() As Byte) As Byte()
        Dim result As New List(Of Byte)
        Dim start As Integer = 0
        While start < cells.Length
            Dim length As Integer = 1
            While start + length < cells.Length AndAlso cells(start + length) = cells(start)
                length += 1
            End While
            result.Add(CByte(((length - 1) << 4) Or cells(start) Or If(start = 0, &H80, 0)))
            start += length
        End While
        Return result.ToArray()
    End Function

    ''' <summary>
    ''' 64 layouts of 12 combo indexes: layout 0 is all floor, layout 1 floor with the pushable block
    ''' (tile 8) in the middle (combo 16 in column 5), the rest mix combos 16 to 79 of tables 1 to 4.
    ''' </summary>
    Private Sub WriteLayouts(ByVal data() As Byte)
        For layout As Integer = 0 To 63
            For column As Integer = 0 To 11
                Dim combo As Integer = 16 + (layout * 5 + column * 3) Mod 64
                If layout < 2 Then combo = If(layout = 1 AndAlso column = 5, 16, 0)
                data(LayoutStart + layout * 12 + column) = CByte(combo)
            Next
        Next
    End Sub

    ''' <summary>
    ''' One level record: item tiles, map offsets, level number, free stair slots, subscreen map,
    ''' then the level map as runs (&amp;H20, position, length, bytes) ended by &amp;HFF. The rooms the
    ''' map marks get screens in the given underworld map with open doors between them.
    ''' </summary>
    Private Sub WriteLevel(ByVal data() As Byte, ByVal record As Integer, ByVal number As Integer, ByVal mapOffset As Integer, ByVal rooms(,) As Byte, ByVal map As Integer)
        data(record) = &H79 : data(record + 1) = &H37 : data(record + 2) = &HC7 : data(record + 3) = &H7B
        data(record + 4) = 0
        data(record + 5) = CByte((mapOffset * 8) And &HFF)
        data(record + 6) = 0 : data(record + 7) = 0 : data(record + 21) = 0
        data(record + 10) = CByte(number)
        For stair As Integer = 0 To 9
            data(record + 11 + stair) = &HFF
        Next
        Dim pointer As Integer = record + &H26
        If rooms Is Nothing Then
            data(pointer) = &HFF
            Return
        End If
        Dim cells As New List(Of Integer)
        For y As Integer = 0 To 3
            Dim first As Integer = 8, last As Integer = -1
            For x As Integer = 0 To 7
                Dim value As Byte = rooms(x, y)
                If value <> 0 Then first = Math.Min(first, x) : last = x
                If value = &H67 OrElse value = &HFF Then cells.Add((x - mapOffset) + y * 2 * 16)
                If value = &HFB OrElse value = &HFF Then cells.Add((x - mapOffset) + (y * 2 + 1) * 16)
            Next
            If last < 0 Then Continue For
            ' One run a row from its first to its last room; a run of one repeated byte is stored
            ' compressed (&H40).
            Dim same As Boolean = True
            For x As Integer = first To last
                same = same AndAlso rooms(x, y) = rooms(first, y)
            Next
            data(pointer) = &H20 : data(pointer + 1) = CByte(98 + first + 32 * y)
            data(pointer + 2) = CByte(last - first + 1 Or If(same, &H40, 0))
            pointer += 3
            For x As Integer = first To If(same, first, last)
                data(pointer) = If(rooms(x, y) = 0, CByte(&H24), rooms(x, y))
                pointer += 1
            Next
        Next
        data(pointer) = &HFF
        For Each screen As Integer In cells
            Dim k As Integer = cells.IndexOf(screen)
            Dim neighbour As Func(Of Integer, Integer) = Function(other) If(cells.Contains(other), 0, 1)
            Dim x As Integer = screen Mod 16
            data(ScreenByte(map, screen, 0)) = CByte(neighbour(screen - 16) << 5 Or neighbour(screen + 16) << 2 Or 2)
            data(ScreenByte(map, screen, 1)) = CByte(If(x = 0, 1, neighbour(screen - 1)) << 5 Or If(x = 15, 1, neighbour(screen + 1)) << 2 Or k Mod 4)
            data(ScreenByte(map, screen, 2)) = CByte((k Mod 4) << 6 Or (k * 5) Mod 48)
            data(ScreenByte(map, screen, 3)) = CByte(If(k Mod 5 = 4, &H80, 0) Or (2 + k * 7) Mod 62)
            data(ScreenByte(map, screen, 4)) = CByte(If(k Mod 3 = 2, &H80, 0) Or If(k Mod 4 = 1, 25, 3))
            data(ScreenByte(map, screen, 5)) = CByte((k Mod 4) << 4)
        Next
    End Sub

    ''' <summary>
    ''' Sets the door fields of a screen that are not -1 (top, bottom, left, right).
    ''' </summary>
    Private Sub SetDoors(ByVal data() As Byte, ByVal map As Integer, ByVal screen As Integer, ByVal top As Integer, ByVal bottom As Integer, ByVal left As Integer, ByVal right As Integer)
        Dim first As Integer = ScreenByte(map, screen, 0)
        Dim second As Integer = ScreenByte(map, screen, 1)
        If top >= 0 Then data(first) = CByte(data(first) And &H1F Or top << 5)
        If bottom >= 0 Then data(first) = CByte(data(first) And &HE3 Or bottom << 2)
        If left >= 0 Then data(second) = CByte(data(second) And &H1F Or left << 5)
        If right >= 0 Then data(second) = CByte(data(second) And &HE3 Or right << 2)
    End Sub

    ''' <summary>
    ''' A stair room read through the same six planes: entrances in planes 0 and 1, exit (5,5) in
    ''' plane 2, 63 in plane 3 bits 0-5 for an item room (62 for a passage), the item in plane 4.
    ''' </summary>
    Private Sub WriteStairRoom(ByVal data() As Byte, ByVal map As Integer, ByVal screen As Integer, ByVal entrance1 As Integer, ByVal entrance2 As Integer, ByVal itemRoom As Boolean, ByVal item As Integer)
        data(ScreenByte(map, screen, 0)) = CByte(entrance1)
        data(ScreenByte(map, screen, 1)) = CByte(entrance2)
        data(ScreenByte(map, screen, 2)) = &H55
        data(ScreenByte(map, screen, 3)) = CByte(If(itemRoom, 63, 62))
        data(ScreenByte(map, screen, 4)) = CByte(item)
        data(ScreenByte(map, screen, 5)) = 0
    End Sub
End Module
End Namespace
