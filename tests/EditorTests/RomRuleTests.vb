Imports System.IO
Imports System.Linq
Imports DungeonMaster

Namespace EditorTests
''' <summary>
''' The rules the room jobs rest on, on a Rom over a made-up image: the bit fields of a screen's six
''' planes, the level record fields and nibbles, and the index checks.
''' </summary>
Public Class RomRuleTests
    Implements IDisposable

    Private ReadOnly image As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly rom As Rom

    Public Sub New()
        TestImage.WriteTo(image)
        rom = New Rom(image)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(image)
    End Sub

    Private Function Planes(ByVal screen As Integer) As Integer()
        rom.Save()
        Dim saved() As Byte = File.ReadAllBytes(image)
        Return Enumerable.Range(0, 6).Select(Function(plane) CInt(saved(TestImage.ScreenByte(1, screen, plane)))).ToArray()
    End Function

    <Fact>
    Public Sub EachScreenSetterKeepsTheOtherBitsOfItsByte()
        ' Every field is set first, so each byte has other bits to keep.
        Dim screen As Rom.Scrn = rom.Screen(1, 5, 3)
        screen.TopDoor = Rom.Scrn.DoorType.Shutter
        screen.BottomDoor = Rom.Scrn.DoorType.Bombable
        screen.BorderPalette = 1
        screen.LeftDoor = Rom.Scrn.DoorType.Locked1
        screen.RightDoor = Rom.Scrn.DoorType.Open
        screen.Palette = 3
        screen.EnemyCount = 2
        screen.EnemyType = 45
        screen.AltEnemyFlag = True
        screen.BlockCanMove = True
        screen.LayoutIndex = 33
        screen.RoomIsDark = True
        screen.Sound = Rom.SoundEffect.Digdogger_Manhandella
        screen.Item = Rom.GameItem.Triforce
        screen.ItemLocation = 2
        screen.OptionsValue = 6

        screen.EnemyType = 1
        screen.SoundEffect = 1
        screen.LeftDoor = Rom.Scrn.DoorType.Wall
        screen.BorderPalette = 2
        Assert.Equal(New Integer() {7 << 5 Or 4 << 2 Or 2, 1 << 5 Or 3, 2 << 6 Or 1, &HE1, &H80 Or 1 << 5 Or 27, &H26}, Planes(5 + 3 * 16))
        ' Neighbouring screens' bytes are untouched.
        Assert.Equal(New Integer() {&H26, &H26, 0, 0, 3, 0}, Planes(4 + 3 * 16))
    End Sub

    <Fact>
    Public Sub EnemyCountCodesAndDoorCyclesFollowTheirTables()
        Assert.Equal(New Integer() {3, 5, 6, 8, 0}, Enumerable.Range(0, 5).Select(Function(code) Rom.Scrn.ActualEnemyCountFromValue(code)).ToArray())
        ' Cycling up skips Locked2 and wraps from Shutter to Open; cycling down mirrors it.
        Dim up As New List(Of Rom.Scrn.DoorType)
        Dim door As Rom.Scrn.DoorType = Rom.Scrn.DoorType.Open
        For i As Integer = 1 To 7
            door = Rom.Scrn.IncrementDoorType(door)
            up.Add(door)
        Next
        Assert.Equal({Rom.Scrn.DoorType.Wall, Rom.Scrn.DoorType.WalkThru, Rom.Scrn.DoorType.WalkThruSilent, Rom.Scrn.DoorType.Bombable, Rom.Scrn.DoorType.Locked1, Rom.Scrn.DoorType.Shutter, Rom.Scrn.DoorType.Open}, up.ToArray())
        Assert.Equal(Rom.Scrn.DoorType.Locked1, Rom.Scrn.DecrementDoorType(Rom.Scrn.DoorType.Shutter))
        Assert.Equal(Rom.Scrn.DoorType.Shutter, Rom.Scrn.DecrementDoorType(Rom.Scrn.DoorType.Open))
        ' Options: code 3 never gives the item, 7 after the enemies, 5 hides stairs, 2 a ring leader.
        Assert.Equal(Rom.Scrn.ScreenOptions.Condition.Never, New Rom.Scrn.ScreenOptions(3).HasItem())
        Assert.Equal(Rom.Scrn.ScreenOptions.Condition.KillEnemies, New Rom.Scrn.ScreenOptions(7).HasItem())
        Assert.Equal(Rom.Scrn.ScreenOptions.Condition.MoveBlock, New Rom.Scrn.ScreenOptions(4).OpenShutters())
        Assert.True(New Rom.Scrn.ScreenOptions(5).HasHiddenStairs() AndAlso New Rom.Scrn.ScreenOptions(2).HasRingLeader())
        Assert.Throws(Of Exception)(Function() New Rom.Scrn.ScreenOptions(8))
    End Sub

    <Fact>
    Public Sub LevelRecordFieldsAndPointNibbles()
        Dim level As LevelInfo = rom.Level(0, 1)
        Dim record As Integer = TestImage.FirstQuestRecords(0)
        Assert.Equal(1, CInt(level.LevelNumber))
        Assert.Equal(-4, level.MapOffset)
        ' Start (6,7): X the low nibble, Y the high one; item tile &H79 is room tile (5,3).
        Assert.Equal(New Point(6, 7), New Point(level.StartPoint.X, level.StartPoint.Y))
        Assert.Equal(New Point(5, 3), New Point(level.ItemTile(0).ScreenTileX, level.ItemTile(0).ScreenTileY))
        Assert.Equal(&H7C, level(0).Value)
        Assert.Equal(&HFF, level(2).Value)

        level.MapOffset = -2
        level.SubscreenMapOffset = -4
        Dim boss As PointB = level.BossRoom
        boss.X = 12
        Dim compass As PointB = level.CompassPointer
        compass.Y = 5
        Dim tile As PointB = level.ItemTile(1)
        tile.ScreenTileX = 9
        tile.ScreenTileY = 6
        Assert.Equal(-2, level.MapOffset)
        Assert.Equal(-4, level.SubscreenMapOffset)
        rom.Save()
        Dim saved() As Byte = File.ReadAllBytes(image)
        Assert.Equal(New Byte() {&HBC, 12, &HF0, &H76, &H57}, {saved(record + 1), saved(record + 4), saved(record + 5), saved(record + 6), saved(record + 7)})
        Assert.Equal(CByte(&H3C), saved(record + 21))

        ' Quest 2 reads the second-quest record of the same level.
        Assert.True(rom.Level(0, 2).SecondQuest)
        Assert.Equal(&HFF, rom.Level(0, 2).ExtractLevelMap()(3, 1))
        Assert.Equal(&H24, rom.Level(0, 2).ExtractLevelMap()(5, 1))
    End Sub

    <Fact>
    Public Sub InvalidQuestOrLevelIndexesAreRefused()
        Assert.Equal("Quest", Assert.Throws(Of ArgumentException)(Function() rom.Level(0, 3)).ParamName)
        Assert.Equal("index", Assert.Throws(Of ArgumentException)(Function() rom.Level(9, 1)).ParamName)
        Assert.Equal("level", Assert.Throws(Of ArgumentException)(Function() rom.GetEnemyGroup(0)).ParamName)
        Assert.Equal("level", Assert.Throws(Of ArgumentException)(Function() rom.GetBossGroup(10)).ParamName)
        Assert.Equal("level", Assert.Throws(Of ArgumentException)(Sub() rom.SetEnemyGroup(10, EnemyGroup.EnemiesB)).ParamName)
        Assert.Equal("level", Assert.Throws(Of ArgumentException)(Sub() rom.SetBossGroup(0, EnemyGroup.BossesB)).ParamName)
        ' A layout column past the five combo tables draws combo 0.
        Assert.Equal(rom.Combo(0), rom.Combo(80))
        ' Unknown group bytes read as UNKNOWN and survive writing UNKNOWN back.
        Dim data() As Byte = {1, 2}
        Assert.Equal(EnemyGroup.UNKNOWN, EnemyGroupValues.ReadGroup(data, 0))
        EnemyGroupValues.WriteGroup(data, 0, EnemyGroup.UNKNOWN)
        Assert.Equal(New Byte() {1, 2}, data)
    End Sub
End Class
End Namespace
