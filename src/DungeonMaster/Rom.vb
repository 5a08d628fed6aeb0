' Loads a whole ROM file into memory and exposes its dungeon data for editing: combo tiles, room
' layouts, per-screen settings, stair rooms and enemy groups. The constructor reads the file into
' RawData, records an MD5 hash, and copies four fixed regions into RomBlock buffers. RoomLayout,
' Scrn and StairDescriptor are lightweight views that read and write bit fields directly in those
' buffers, while combos are decoded on demand and cached. Save raises BeforeSave, writes the four
' blocks back over RawData in a fixed order, writes the file and rehashes. CheckForChanges builds
' the same image in memory and compares hashes, and Dispose frees the cached layout thumbnails.
Imports System.IO
Imports System.Security.Cryptography
Imports DungeonMaster.Rom.Scrn

Namespace DungeonMaster

Public Class Rom
    Implements IDisposable

    ''' <summary>
    ''' Raised first in Save, before any block is copied back, so handlers can push pending edits
    ''' into the block buffers and have them included in the written file.
    ''' </summary>
    Public Event BeforeSave(ByVal sender As Rom, ByVal e As EventArgs)

    ''' <summary>
    ''' Each block holds its own copy of one fixed file region, filled in New. Edits through the
    ''' views land in these copies and reach RawData only when Save or SaveTo writes them back.
    ''' </summary>
    Private ComboTableIndex As RomBlock
    Private ComboData As RomBlock
    Private Layouts As RomBlock
    ''' <summary>
    ''' Screen data as six planes of &amp;H80 bytes per map, so each map spans 768 bytes. A screen's
    ''' six bytes sit &amp;H80 apart.
    ''' </summary>
    Private Map As RomBlock
    ''' <summary>
    ''' Lazily decoded combos, room for 10 tables of 16. Each entry holds 7 tile values.
    ''' </summary>
    Private Combos(159)() As Byte
    Private _FileName As String
    ''' <summary>
    ''' One cached thumbnail per layout index 0-63, the same range Layout accepts. The bitmaps are
    ''' owned here and released by DiscardMipmap and Dispose.
    ''' </summary>
    Private _MipMaps(63) As System.Drawing.Bitmap
    ''' <summary>
    ''' Builds a 12x7 bitmap with one pixel per tile: column i is the layout's combo i and row j is
    ''' that combo's tile j, coloured by MMColors from the tile's low three bits. For example, tile
    ''' 8 And 7 gives 0, the Block colour. A cached bitmap is not rebuilt after a layout edit until
    ''' DiscardMipmap clears its slot.
    ''' </summary>
    Public Function MipMap(ByVal index As Integer) As System.Drawing.Bitmap
        'MipMap is cheap to instantiate, but once created, they shouldn't change much.
        If _MipMaps(index) Is Nothing Then
            Dim bReturn As New Bitmap(12, 7, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            Dim oLayout As RoomLayout = Me(index)
            Dim Combo As Byte()
            For i As Integer = 0 To 11
                Combo = oLayout.Combo(i)
                For j As Integer = 0 To 6
                    bReturn.SetPixel(i, j, MMColors.ByIndex(Combo(j) And 7))
                Next
            Next
            _MipMaps(index) = bReturn
        End If
        Return _MipMaps(index)
    End Function
    ''' <summary>
    ''' Clears the slot before disposing, so the next MipMap call rebuilds from current layout data.
    ''' A caller still holding the old bitmap is left with a disposed object.
    ''' </summary>
    Public Sub DiscardMipmap(ByVal index As Integer)
        Dim b As System.Drawing.Bitmap
        b = _MipMaps(index)
        _MipMaps(index) = Nothing
        If Not b Is Nothing Then
            b.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The complete file image. Regions covered by the four blocks stay as loaded until Save
    ''' overwrites them, while other regions, such as those passed to LevelInfo, are edited here
    ''' directly.
    ''' </summary>
    Private RawData() As Byte

    ''' <summary>
    ''' The MD5 digest serves only as a change detector, compared against originalHash.
    ''' </summary>
    Public Function CalculateHash(ByVal data() As Byte) As Byte()
        Dim MyMD5 As MD5 = MD5.Create()
        Return MyMD5.ComputeHash(data)
    End Function
    ''' <summary>
    ''' Hash of the image as last loaded or saved. It is the baseline for CheckForChanges.
    ''' </summary>
    Private originalHash() As Byte
    ''' <summary>
    ''' The order matters: the event runs first, then the blocks are written over RawData, then the
    ''' whole array goes to disk, and finally the rehash makes CheckForChanges return False until
    ''' the next edit.
    ''' </summary>
    Public Sub Save()
        RaiseEvent BeforeSave(Me, New EventArgs)
        ' A MemoryStream built over an existing array writes into RawData itself and cannot grow,
        ' so every block must lie within the file's length.
        Dim stream As Stream = New MemoryStream(RawData)
        ComboTableIndex.SaveTo(stream)
        ComboData.SaveTo(stream)
        Layouts.SaveTo(stream)
        Map.SaveTo(stream)
        stream.Close()
        ' FileMode.Open requires the file to exist. Writing starts at offset 0 and replaces the
        ' file's first RawData.Length bytes.
        stream = New FileStream(_FileName, FileMode.Open, FileAccess.Write, FileShare.Read)
        stream.Write(RawData, 0, RawData.Length)
        stream.Close()
        originalHash = CalculateHash(RawData)
    End Sub
    ''' <summary>
    ''' Does the same block write-back as Save, but on a clone, so RawData and the hash are
    ''' untouched. It does not raise BeforeSave, then copies RawData.Length bytes of the result to
    ''' the given stream.
    ''' </summary>
    Private Sub SaveTo(ByVal stream As Stream)
        Dim data As Byte() = RawData.Clone()
        Dim mstream As Stream = New MemoryStream(data)
        ComboTableIndex.SaveTo(mstream)
        ComboData.SaveTo(mstream)
        Layouts.SaveTo(mstream)
        Map.SaveTo(mstream)
        mstream.Close()
        stream.Write(data, 0, RawData.Length)
    End Sub
    ''' <summary>
    ''' Builds the would-be saved image in memory and hashes the stream's buffer. It returns True at
    ''' the first digest byte that differs from originalHash. Because BeforeSave is not raised,
    ''' edits that handlers only apply on save are not counted.
    ''' </summary>
    Public Function CheckForChanges() As Boolean
        Dim m As New MemoryStream
        SaveTo(m)
        Dim newHash() As Byte = CalculateHash(m.GetBuffer)
        Dim i As Integer
        For i = 0 To newHash.Length - 1
            If newHash(i) <> originalHash(i) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Reads the whole file, hashes it, then defines each block by a fixed file offset and length
    ''' before loading it. The blocks must be constructed before LoadFrom, which allocates Data from
    ''' Length.
    ''' </summary>
    Public Sub New(ByVal FileName As String)
        Dim stream As New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        stream.Seek(0, SeekOrigin.Begin)
        _FileName = FileName
        ReDim RawData(stream.Length - 1)
        stream.Read(RawData, 0, RawData.Length)
        originalHash = CalculateHash(RawData)
        ' Ten bytes hold five two-byte entries, which ComboTableOffset reads.
        ComboTableIndex = New RomBlock(&HC000, 10) '49152 
        ' Starts right after the table index at &HC000 + 10, so the two blocks together cover
        ' &H12F6 bytes from &HC000.
        ComboData = New RomBlock(&HC00A, &H12F6 - 10) '49162
        Layouts = New RomBlock(&H45F0, &H1D91 - &H1500)
        ' &H1B280 - &H1A880 is &HA00, or 2560 bytes of screen planes.
        Map = New RomBlock(&H1A880, &H1B280 - &H1A880)
        ComboTableIndex.LoadFrom(stream)
        ComboData.LoadFrom(stream)
        Layouts.LoadFrom(stream)
        Map.LoadFrom(stream)
        stream.Close()
    End Sub

    ''' <summary>
    ''' A view over 12 consecutive bytes of Layouts.Data, one combo index per column. It shares the
    ''' block's array, so setting an index changes the ROM data and any copy of this structure sees
    ''' it.
    ''' </summary>
    Public Structure RoomLayout
        Private Array As Byte()
        Private Offset As Integer
        Private _Rom As Rom
        ''' <summary>
        ''' Only the getter checks that X is in 0-11. The setter writes Array(Offset + X) for any X.
        ''' </summary>
        Default Public Property ComboIndex(ByVal X As Integer) As Byte
            Get
                If (X < 0 Or X > 11) Then Throw New ArgumentException("Index out of bounds", "Index")
                Return Array(Offset + X)
            End Get
            Set(ByVal value As Byte)
                Array(Offset + X) = value
            End Set
        End Property
        ''' <summary>
        ''' Resolves the column's combo index through the Rom cache. The result is seven tile
        ''' values, top row first.
        ''' </summary>
        Public ReadOnly Property Combo(ByVal X As Integer) As Byte()
            Get
                If (X < 0 Or X > 11) Then Throw New ArgumentException("Index out of bounds", "Index")
                Return _Rom.Combo(ComboIndex(X))
            End Get
        End Property
        Public Sub New(ByVal Array As Byte(), ByVal Offset As Integer, ByVal ROM As Rom)
            Me.Array = Array
            Me.Offset = Offset
            _Rom = ROM
        End Sub
        ''' <summary>
        ''' Looks column by column for the pushable block, tile 8 (a block, as MMColors shows it),
        ''' and gives its column (0-11) and row (0-6). Without one, location is left as it is.
        ''' </summary>
        Public Function TryGetPushableBlockLocation(ByRef location As System.Drawing.Point) As Boolean
            For i As Integer = 0 To 11
                Dim bCombo As Byte() = Combo(i)
                For j As Integer = 0 To 6
                    If bCombo(j) = 8 Then
                        location = New System.Drawing.Point(i, j)
                        Return True
                    End If
                Next
            Next
            Return False
        End Function
        ''' <summary>
        ''' Copies 16x16 tiles from a sheet where tile t sits at x = t*16 and palette p at y = p*16,
        ''' filling a 192x112 area from output. For example, palette 2 and tile 5 in column 3, row 1
        ''' take source (80,32) and draw at (output.X+48, output.Y+16).
        ''' </summary>
        Public Sub DrawLayout(ByVal gCombos As System.Drawing.Graphics, ByVal palette As Integer, ByVal bSrcTiles As System.Drawing.Bitmap, ByVal output As System.Drawing.Point)
            Dim bCombo As Byte()
            Dim dSrc As Drawing.Rectangle
            Dim dest As Drawing.Rectangle
            dSrc.Width = 16
            dSrc.Height = 16
            dSrc.Y = palette * 16
            ' Only the width and height are reused from dSrc. X and Y are overwritten in the
            ' loops.
            dest = dSrc
            For i As Integer = 0 To 11
                bCombo = _Rom.Combo(ComboIndex(i))
                dest.X = i * 16 + output.X
                For j As Integer = 0 To 6
                    dest.Y = j * 16 + output.Y
                    dSrc.X = bCombo(j) * 16
                    gCombos.DrawImage(bSrcTiles, dest, dSrc, Drawing.GraphicsUnit.Pixel)
                Next
            Next
        End Sub
    End Structure
    ''' <summary>
    ''' A view of one screen's six bytes in Map.Data, found at _Index and at +&amp;H80, +&amp;H100,
    ''' +&amp;H180, +&amp;H200 and +&amp;H280. Each property is a bit field in one of those bytes,
    ''' written in place.
    ''' </summary>
    Public Structure Scrn
        Private _Data As Byte()
        Private _Index As Integer
        Private _Rom As Rom
        Public Sub New(ByVal Data() As Byte, ByVal Index As Integer, ByVal ROM As Rom)
            _Data = Data
            _Index = Index
            _Rom = ROM
        End Sub
        ''' <summary>
        ''' Resets the fields through their setters, so only the mapped bits change. The Unknown1-3
        ''' bits at +&amp;H280 keep their values.
        ''' </summary>
        Public Sub ClearData()
            AltEnemyFlag = False
            BlockCanMove = False
            RoomIsDark = False
            BorderPalette = 2
            Palette = 2
            BottomDoor = DoorType.Wall
            RightDoor = DoorType.Wall
            LeftDoor = DoorType.Wall
            TopDoor = DoorType.Wall
            EnemyCount = 0
            EnemyType = 0
            ItemLocation = 0
            LayoutIndex = 0
            OptionsValue = 0
            Item = GameItem.Magic_Sword
            Sound = Rom.SoundEffect.None
        End Sub
        ''' <summary>
        ''' Maps the two-bit EnemyCount field to a count: 0→3, 1→5, 2→6, 3→8. The getter can only
        ''' yield 0-3.
        ''' </summary>
        Public Function GetActualEnemyCount() As Integer
            Select Case EnemyCount
                Case 0 : Return 3
                Case 1 : Return 5
                Case 2 : Return 6
                Case 3 : Return 8
            End Select
        End Function
        ''' <summary>
        ''' Uses the same mapping for a raw value. Values outside 0-3 match no case, so Integer's
        ''' default of 0 is returned.
        ''' </summary>
        Public Shared Function ActualEnemyCountFromValue(ByVal EnemyCountValue As Integer) As Integer
            Select Case EnemyCountValue
                Case 0 : Return 3
                Case 1 : Return 5
                Case 2 : Return 6
                Case 3 : Return 8
            End Select
        End Function
        ''' <summary>
        ''' The eight values fit three bits. Top and left doors use bits 7-5 of their byte, bottom
        ''' and right use bits 4-2.
        ''' </summary>
        Public Enum DoorType
            Open = 0
            Wall = 1
            WalkThru = 2
            WalkThruSilent = 3
            Bombable = 4
            Locked1 = 5
            Locked2 = 6
            Shutter = 7
        End Enum
        ''' <summary>
        ''' Bits 7-6 of byte +&amp;H100. For example, a byte of &amp;H85 gives &amp;H80 \ &amp;H40 =
        ''' 2. In the setter, And binds tighter than Or, so the other six bits are kept and only
        ''' value's low two bits are stored.
        ''' </summary>
        Public Property EnemyCount() As Integer
            Get
                Return (_Data(_Index + &H100) And &HC0) \ &H40
            End Get
            Set(ByVal value As Integer)
                _Data(_Index + &H100) = _Data(_Index + &H100) And Not &HC0 Or (value * &H40) And &HC0
            End Set
        End Property
        ''' <summary>
        ''' The low six bits of the same byte as EnemyCount, so the two setters never disturb each
        ''' other.
        ''' </summary>
        Public Property EnemyType() As Integer
            Get
                Return _Data(_Index + &H100) And Not &HC0
            End Get
            Set(ByVal value As Integer)

                _Data(_Index + &H100) = (_Data(_Index + &H100) And &HC0) Or (value And &H3F)
            End Set
        End Property
        ''' <summary>
        ''' Bit 7 of byte +&amp;H180. Any nonzero masked result converts to True.
        ''' </summary>
        Public Property AltEnemyFlag() As Boolean
            Get
                Return _Data(_Index + &H180) And &H80
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _Data(_Index + &H180) = _Data(_Index + &H180) Or &H80
                Else
                    _Data(_Index + &H180) = _Data(_Index + &H180) And Not &H80
                End If
            End Set
        End Property
        ''' <summary>
        ''' Bits 1-0 of byte +0, which shares that byte with TopDoor and BottomDoor.
        ''' </summary>
        Public Property BorderPalette() As Integer
            Get
                Return _Data(_Index) And &H3
            End Get
            Set(ByVal value As Integer)
                _Data(_Index) = (_Data(_Index) And &HFC) Or (value And &H3)
            End Set
        End Property
        ''' <summary>
        ''' Bits 1-0 of byte +&amp;H80, which shares that byte with LeftDoor and RightDoor.
        ''' </summary>
        Public Property Palette() As Integer
            Get
                Return _Data(_Index + &H80) And &H3
            End Get
            Set(ByVal value As Integer)
                _Data(_Index + &H80) = (_Data(_Index + &H80) And Not &H3) Or (value And &H3)
            End Set
        End Property
        ''' <summary>
        ''' Bits 7-5 of byte +&amp;H80. For example, &amp;HA0 \ &amp;H20 = 5, which is Locked1.
        ''' </summary>
        Public Property LeftDoor() As DoorType
            Get
                Dim i As Integer = _Data(&H80 + _Index) And &HE0
                Return i \ &H20
            End Get
            Set(ByVal value As DoorType)
                ' For door values 0-7 the product is at most 224, so CByte does not overflow.
                Dim i As Byte = CByte(value * &H20) And &HE0
                _Data(&H80 + _Index) = _Data(&H80 + _Index) And Not &HE0 Or i
            End Set
        End Property
        Public Property RightDoor() As DoorType
            Get
                Dim i As Integer = _Data(&H80 + _Index) And &H1C
                Return i \ 4
            End Get
            Set(ByVal value As DoorType)
                Dim i As Byte = CByte(value * 4) And &H1C
                _Data(&H80 + _Index) = _Data(&H80 + _Index) And Not &H1C Or i
            End Set
        End Property
        Public Property TopDoor() As DoorType
            Get
                Dim i As Integer = _Data(_Index) And &HE0
                Return i \ &H20
            End Get
            Set(ByVal value As DoorType)
                Dim i As Byte = CByte(value * &H20) And &HE0
                _Data(_Index) = _Data(_Index) And Not &HE0 Or i
            End Set
        End Property
        Public Property BottomDoor() As DoorType
            Get
                Dim i As Integer = _Data(_Index) And &H1C
                Return i \ 4
            End Get
            Set(ByVal value As DoorType)
                Dim i As Byte = CByte(value * 4) And &H1C
                _Data(_Index) = _Data(_Index) And Not &H1C Or i
            End Set
        End Property
        ''' <summary>
        ''' Bit 6 of byte +&amp;H180, alongside AltEnemyFlag in bit 7 and LayoutIndex in bits 5-0.
        ''' </summary>
        Public Property BlockCanMove() As Boolean
            Get
                Return (_Data(&H180 + _Index) And &H40)
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _Data(&H180 + _Index) = _Data(&H180 + _Index) Or &H40
                Else
                    _Data(&H180 + _Index) = _Data(&H180 + _Index) And Not &H40
                End If
            End Set
        End Property
        ''' <summary>
        ''' Bits 6-5 of byte +&amp;H200. These are the same bits SoundEffect reads and writes as a
        ''' plain integer.
        ''' </summary>
        Public Property Sound() As Rom.SoundEffect
            Get
                Return (_Data(&H200 + _Index) And &H60) \ &H20
            End Get
            Set(ByVal value As Rom.SoundEffect)
                _Data(&H200 + _Index) = (_Data(&H200 + _Index) And Not &H60) Or ((CType(value, Integer) And &H3) * &H20)
            End Set
        End Property
        ''' <summary>
        ''' The low five bits of byte +&amp;H200, matching GameItem's 0-31 exactly. Bit 7 is
        ''' RoomIsDark.
        ''' </summary>
        Public Property Item() As GameItem
            Get
                Return _Data(&H200 + _Index) And Not &HE0
            End Get
            Set(ByVal value As GameItem)
                _Data(&H200 + _Index) = (_Data(&H200 + _Index) And &HE0) Or (value And &H1F)
            End Set
        End Property
        Public Property SoundEffect() As Integer
            Get
                Return (_Data(_Index + &H200) And &H60) \ &H20
            End Get
            Set(ByVal value As Integer)
                _Data(_Index + &H200) = (_Data(_Index + &H200) And &H9F) Or ((value * &H20) And &H60)
            End Set
        End Property
        Public Property RoomIsDark() As Boolean
            Get
                Return _Data(_Index + &H200) And &H80
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _Data(_Index + &H200) = _Data(_Index + &H200) Or &H80
                Else
                    _Data(_Index + &H200) = _Data(_Index + &H200) And Not &H80
                End If
            End Set
        End Property
        ''' <summary>
        ''' Wraps the low three bits of byte +&amp;H280 in a ScreenOptions copy. Changing that copy
        ''' does not write back to the map.
        ''' </summary>
        Public ReadOnly Property Options() As ScreenOptions
            Get
                Return New ScreenOptions(_Data(_Index + &H280) And &H7)
            End Get
        End Property
        ''' <summary>
        ''' Interprets a 3-bit options value as the conditions under which the item appears and the
        ''' shutters open.
        ''' </summary>
        Public Structure ScreenOptions
            Public Enum Condition
                Always
                Never
                KillEnemies
                KillRingLeader
                MoveBlock
            End Enum
            Private _Value As Byte
            Public Sub New(ByVal Val As Integer)
                Value = Val
            End Sub
            ''' <summary>
            ''' Value 7 gives KillEnemies and value 3 gives Never. All other values in 0-7 give
            ''' Always.
            ''' </summary>
            Public Function HasItem() As Condition
                Select Case _Value
                    Case 0, 1, 2, 4, 5, 6
                        Return Condition.Always
                    Case 7
                        Return Condition.KillEnemies
                End Select
                Return Condition.Never
            End Function
            ''' <summary>
            ''' For example, 6 gives KillRingLeader, 4 gives MoveBlock, and 0, 2, 3 and 5 give
            ''' Never.
            ''' </summary>
            Public Function OpenShutters() As Condition
                Select Case _Value
                    Case 1, 7
                        Return Condition.KillEnemies
                    Case 6
                        Return Condition.KillRingLeader
                    Case 4
                        Return Condition.MoveBlock
                End Select
                Return Condition.Never
            End Function
            Public Function HasRingLeader() As Boolean
                Return _Value = 2
            End Function
            Public Function HasHiddenStairs() As Boolean
                Return _Value = 5
            End Function
            ''' <summary>
            ''' The setter rejects values outside 0-7 with a plain Exception, so the And &amp;H7
            ''' never changes an accepted value.
            ''' </summary>
            Public Property Value() As Integer
                Get
                    Return _Value
                End Get
                Set(ByVal value As Integer)
                    If value < 0 Or value > 7 Then Throw New Exception("Value out of range")
                    _Value = CByte(value And &H7)
                End Set
            End Property
        End Structure
        ''' <summary>
        ''' Bits 2-0 of byte +&amp;H280. ItemLocation holds bits 5-4, and Unknown1, 2 and 3 hold
        ''' bits 3, 6 and 7.
        ''' </summary>
        Public Property OptionsValue() As Integer
            Get
                Return _Data(_Index + &H280) And &H7
            End Get
            Set(ByVal value As Integer)
                _Data(_Index + &H280) = (_Data(_Index + &H280) And Not &H7) Or (value And &H7)
            End Set
        End Property
        Public Property ItemLocation() As Integer
            Get
                Return (_Data(_Index + &H280) And &H30) \ &H10
            End Get
            Set(ByVal value As Integer)
                _Data(_Index + &H280) = (_Data(_Index + &H280) And Not &H30) Or ((value * &H10) And &H30)
            End Set
        End Property
        Public Property Unknown1() As Boolean
            Get
                Return _Data(_Index + &H280) And &H8
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _Data(_Index + &H280) = _Data(_Index + &H280) Or &H8
                Else
                    _Data(_Index + &H280) = _Data(_Index + &H280) And Not &H8
                End If
            End Set
        End Property
        Public Property Unknown2() As Boolean
            Get
                Return _Data(_Index + &H280) And &H40
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _Data(_Index + &H280) = _Data(_Index + &H280) Or &H40
                Else
                    _Data(_Index + &H280) = _Data(_Index + &H280) And Not &H40
                End If
            End Set
        End Property
        Public Property Unknown3() As Boolean
            Get
                Return _Data(_Index + &H280) And &H80
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _Data(_Index + &H280) = _Data(_Index + &H280) Or &H80
                Else
                    _Data(_Index + &H280) = _Data(_Index + &H280) And Not &H80
                End If
            End Set
        End Property
        ''' <summary>
        ''' Six bits give 0-63, the same range Layout and MipMap accept, so any stored value is a
        ''' valid layout.
        ''' </summary>
        Public Property LayoutIndex() As Integer
            Get
                Return _Data(_Index + &H180) And &H3F
            End Get
            Set(ByVal value As Integer)
                _Data(_Index + &H180) = (_Data(_Index + &H180) And &HC0) Or (value And &H3F)
            End Set
        End Property
        Public ReadOnly Property Layout() As RoomLayout
            Get
                Return _Rom.Layout(LayoutIndex)
            End Get
        End Property
        Public ReadOnly Property MipMap() As System.Drawing.Bitmap
            Get
                Return _Rom.MipMap(LayoutIndex)
            End Get
        End Property
        ''' <summary>
        ''' Returns a copy of the six bytes in plane order. Editing the returned array does not
        ''' change the map.
        ''' </summary>
        Public ReadOnly Property ScreenData() As Byte()
            Get
                Dim b(5) As Byte
                b(0) = _Data(_Index)
                b(1) = _Data(_Index + &H80)
                b(2) = _Data(_Index + &H100)
                b(3) = _Data(_Index + &H180)
                b(4) = _Data(_Index + &H200)
                b(5) = _Data(_Index + &H280)
                Return b
            End Get
        End Property
        Public ReadOnly Property ScreenDataString() As String
            Get
                Return Rom.ToHex(_Data(_Index)) & " " & Rom.ToHex(_Data(_Index + &H80)) & " " & Rom.ToHex(_Data(_Index + &H100)) & " " & Rom.ToHex(_Data(_Index + &H180)) & " " & Rom.ToHex(_Data(_Index + &H200)) & " " & Rom.ToHex(_Data(_Index + &H280))
            End Get
        End Property
        ''' <summary>
        ''' Reinterprets the same array and index with the stair-room bit layout. Both views
        ''' therefore read and write the same six bytes.
        ''' </summary>
        Public Function ToStairDescriptor() As Rom.StairDescriptor
            Return New Rom.StairDescriptor(_Data, _Index)
        End Function
        ''' <summary>
        ''' Skips Locked2 when stepping: Locked1 goes to Shutter, and Shutter (7) wraps to (7+1) Mod
        ''' 8 = Open. Decrement mirrors this, so Open goes to Shutter and Shutter goes to Locked1.
        ''' </summary>
        Public Shared Function IncrementDoorType(ByVal Door As DoorType) As DoorType
            If Door = DoorType.Locked1 Then Return DoorType.Shutter
            Return (Door + 1) Mod 8
        End Function
        Public Shared Function DecrementDoorType(ByVal Door As DoorType) As DoorType
            If Door = DoorType.Shutter Then Return DoorType.Locked1
            Return (Door + 7) Mod 8
        End Function
    End Structure
    ''' <summary>
    ''' A second view over a screen's six bytes. Bytes +0 and +&amp;H80 are entrance points,
    ''' +&amp;H100 packs the exit X and Y, +&amp;H180 marks item rooms, and +&amp;H200 and
    ''' +&amp;H280 hold the item, options and item location.
    ''' </summary>
    Public Structure StairDescriptor
        Public _Data As Byte()
        Public _Index As Integer
        Public Sub New(ByVal Array As Byte(), ByVal Index As Integer)
            _Data = Array
            _Index = Index
        End Sub
        ''' <summary>
        ''' Zeroes all six bytes first, then sets the exit to (5,5), the entrance values to 0 and 1,
        ''' the item to Magic_Sword and the low six bits of +&amp;H180 to 62 through IsItemRoom.
        ''' </summary>
        Public Sub ClearData()
            _Data(_Index) = 0
            _Data(_Index + &H80) = 0
            _Data(_Index + &H100) = 0
            _Data(_Index + &H180) = 0
            _Data(_Index + &H200) = 0
            _Data(_Index + &H280) = 0
            Me.ExitX = 5
            Me.ExitY = 5
            Dim p As PointB = Me.Enterance1
            p.Value = 0
            p = Me.Enterance2
            p.Value = 1
            Me.Item = GameItem.Magic_Sword
            Me.IsItemRoom = False
            OptionsValue = 0
            ItemLocation = 0
        End Sub
        ''' <summary>
        ''' Gives the six bytes as space-separated two-digit hex, in the same order as
        ''' Scrn.ScreenDataString.
        ''' </summary>
        Public Function GetBinaryData() As String
            Return _Data(_Index).ToString("X").PadLeft(2, "0") & " " & _Data(_Index + &H80).ToString("X").PadLeft(2, "0") & " " & _Data(_Index + &H100).ToString("X").PadLeft(2, "0") & " " & _Data(_Index + &H180).ToString("X").PadLeft(2, "0") & " " & _Data(_Index + &H200).ToString("X").PadLeft(2, "0") & " " & _Data(_Index + &H280).ToString("X").PadLeft(2, "0")
        End Function
        Public ReadOnly Property Enterance1() As PointB
            Get
                Return New PointB(_Data, _Index)
            End Get
        End Property
        Public ReadOnly Property Enterance2() As PointB
            Get
                Return New PointB(_Data, _Index + &H80)
            End Get
        End Property
        ''' <summary>
        ''' The exit shares byte +&amp;H100 with ExitY, using the Bits ranges 4-7 for X and 0-3 for
        ''' Y.
        ''' </summary>
        Public Property ExitX() As Integer
            Get
                Return Bits.GetBits(4, 7, _Data(_Index + &H100))
            End Get
            Set(ByVal value As Integer)
                _Data(_Index + &H100) = Bits.SetBits(4, 7, _Data(_Index + &H100), value)
            End Set
        End Property
        Public Property ExitY() As Integer
            Get
                Return Bits.GetBits(0, 3, _Data(_Index + &H100))
            End Get
            Set(ByVal value As Integer)
                _Data(_Index + &H100) = Bits.SetBits(0, 3, _Data(_Index + &H100), value)
            End Set
        End Property
        Public Property Item() As GameItem
            Get
                Return Bits.GetBits(0, 4, _Data(_Index + &H200))
            End Get
            Set(ByVal value As GameItem)
                _Data(_Index + &H200) = Bits.SetBits(0, 4, _Data(_Index + &H200), value)
            End Set
        End Property
        Public Property ItemLocation() As Integer
            Get
                Return Bits.GetBits(4, 5, _Data(_Index + &H280))
            End Get
            Set(ByVal value As Integer)
                _Data(_Index + &H280) = Bits.SetBits(4, 5, _Data(_Index + &H280), value)
            End Set
        End Property
        Public ReadOnly Property Options() As ScreenOptions
            Get
                Return New ScreenOptions(_Data(_Index + &H280) And &H7)
            End Get
        End Property
        Public Property OptionsValue() As Integer
            Get
                Return _Data(_Index + &H280) And &H7
            End Get
            Set(ByVal value As Integer)
                _Data(_Index + &H280) = (_Data(_Index + &H280) And Not &H7) Or (value And &H7)
            End Set
        End Property
        ''' <summary>
        ''' True only when the six low bits of byte +&amp;H180 equal &amp;H3F. Clearing the flag
        ''' writes 62, not the bits' earlier value.
        ''' </summary>
        Public Property IsItemRoom() As Boolean
            Get
                Return (Bits.GetBits(0, 5, _Data(_Index + &H180))) = &H3F
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _Data(_Index + &H180) = Bits.SetBits(0, 5, _Data(_Index + &H180), 63)
                Else
                    _Data(_Index + &H180) = Bits.SetBits(0, 5, _Data(_Index + &H180), 62)
                End If
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' A fixed file region. Data stays Nothing until LoadFrom allocates Length bytes and reads from
    ''' Offset. SaveTo writes the same span back at the same offset.
    ''' </summary>
    Private Structure RomBlock
        Public Offset As Integer
        Public Length As Integer
        Public Data() As Byte
        Public Sub New(ByVal Offset As Integer, ByVal Length As Integer)
            Me.Offset = Offset
            Me.Length = Length
        End Sub
        Public Sub LoadFrom(ByVal Stream As System.IO.Stream)
            ReDim Me.Data(Length - 1)
            Stream.Seek(Me.Offset, SeekOrigin.Begin)
            Stream.Read(Me.Data, 0, Me.Length)
        End Sub
        Public Sub SaveTo(ByVal Stream As System.IO.Stream)
            Stream.Seek(Me.Offset, SeekOrigin.Begin)
            Stream.Write(Me.Data, 0, Me.Length)
        End Sub
    End Structure
    ''' <summary>
    ''' Values 0-31 fill the five-bit item fields used by Scrn and StairDescriptor.
    ''' </summary>
    Public Enum GameItem
        Bombs = 0
        Sword = 1
        White_Sword = 2
        Magic_Sword = 3
        Bait = 4
        Recorder = 5
        Blue_Candle = 6
        Red_Candle = 7
        Arrow = 8
        Silver_Arrow = 9
        Bow = 10
        Magic_Key = 11
        Raft = 12
        Ladder = 13
        TRI_POW = 14
        Rupies_5 = 15
        Magic_Wand = 16
        Magic_Book = 17
        Blue_Ring = 18
        Red_Ring = 19
        Bracelet = 20
        Letter = 21
        Compass = 22
        Map = 23
        Rupie = 24
        Key = 25
        Container_Heart = 26
        Triforce = 27
        Magic_Shield = 28
        Boomrang = 29
        Magic_Boomrang = 30
        Blue_Potion = 31
    End Enum
    ''' <summary>
    ''' Values 0-3 fit the two-bit sound field at bits 6-5.
    ''' </summary>
    Public Enum SoundEffect
        None = 0
        Aquamentis_Gleeock = 1
        Ghoma_Dodongo = 2
        Digdogger_Manhandella = 3
    End Enum
    ''' <summary>
    ''' Eight thumbnail colours, one per low three bits of a tile, with StatueR sharing StatueL's
    ''' colour. MipMap masks tiles with 7, so ByIndex always gets 0-7 from it.
    ''' </summary>
    Public Class MMColors
        Public Shared ReadOnly Block As Color = Color.FromArgb(24, 60, 92)
        Public Shared ReadOnly Floor As Color = Color.FromArgb(0, 128, 136)
        Public Shared ReadOnly StatueL As Color = Color.Purple
        Public Shared ReadOnly StatueR As Color = StatueL
        Public Shared ReadOnly Stairs As Color = Color.Red
        Public Shared ReadOnly Sand As Color = Color.Orange
        Public Shared ReadOnly Water As Color = Color.Blue
        Public Shared ReadOnly Blank As Color = Color.Black
        Public Shared Function ByIndex(ByVal Index As Integer) As Color
            Select Case Index
                Case 0 : Return Block
                Case 1 : Return Floor
                Case 2 : Return StatueL
                Case 3 : Return StatueR
                Case 4 : Return Stairs
                Case 5 : Return Sand
                Case 6 : Return Water
                Case 7 : Return Blank
            End Select
        End Function
    End Class
    ''' <summary>
    ''' Each layout takes 12 bytes, so layout 5 occupies bytes 60-71 of Layouts.Data. The view
    ''' returned is fresh each time but writes into the shared block.
    ''' </summary>
    Default Public ReadOnly Property Layout(ByVal Index As Integer) As RoomLayout
        Get
            If Index < 0 Or Index > 63 Then Throw New ArgumentException("Index out of bounds", "Index")
            Return New RoomLayout(Layouts.Data, Index * 12, Me)
        End Get
    End Property
    'Index is absolute screen index, i.e. Y * 16 + X
    Public ReadOnly Property Screen(ByVal UnderworldMap As Integer, ByVal Index As Integer) As Scrn
        Get
            ' Each map takes 768 bytes, which is six planes of &H80. For example, map 1 with index
            ' 35 starts at 803, and its second byte sits at 803 + &H80 = 931.
            Return New Scrn(Map.Data, Index + UnderworldMap * 768, Me)
        End Get
    End Property
    Public ReadOnly Property Screen(ByVal UnderworldMap As Integer, ByVal X As Integer, ByVal Y As Integer) As Scrn
        Get
            Return New Scrn(Map.Data, X + Y * 16 + UnderworldMap * 768, Me)
        End Get
    End Property
    ''' <summary>
    ''' LevelInfo receives RawData itself rather than a block copy. Any bytes of RawData inside the
    ''' four block regions are replaced from the blocks on Save.
    ''' </summary>
    Public ReadOnly Property Level(ByVal Index As Integer, ByVal Quest As Integer) As LevelInfo
        Get
            Return New LevelInfo(RawData, New LevelOffsets(Index), Index, Quest)
        End Get
    End Property

    'The Levels parameter currently ranges from 1(Level_1) to 9(Level_9Q2).
    'These values will be moved to an enumeration.
    Public Function GetEnemyGroup(ByVal level As Integer) As EnemyGroup
        If (level < 1 OrElse level > 9) Then Throw New ArgumentException("An invalid level index was specified for ROM.GetEnemyGroup().", "level")
        ' Two bytes per level, so level 1 reads at &HC012 and level 9 at &HC022. These file offsets
        ' lie inside the combo data block, which Save writes over RawData, so they are kept there.
        Return EnemyGroupValues.ReadGroup(ComboData.Data, &HC010 + (level * 2) - ComboData.Offset)
    End Function
    ''' <summary>
    ''' Writes into the ComboData buffer, so the value reaches the file only through Save.
    ''' </summary>
    Public Sub SetEnemyGroup(ByVal level As Integer, ByVal value As EnemyGroup)
        If (level < 1 OrElse level > 9) Then Throw New ArgumentException("An invalid level index was specified for ROM.SetEnemyGroup().", "level")
        EnemyGroupValues.WriteGroup(ComboData.Data, &HC010 + (level * 2) - ComboData.Offset, value)
    End Sub
    ''' <summary>
    ''' Boss groups follow the enemy groups: level 1 reads at &amp;HC026 and level 9 at &amp;HC036.
    ''' </summary>
    Public Function GetBossGroup(ByVal level As Integer) As EnemyGroup
        If (level < 1 OrElse level > 9) Then Throw New ArgumentException("An invalid level index was specified for ROM.GetEnemyGroup().", "level")
        Return EnemyGroupValues.ReadGroup(ComboData.Data, &HC024 + (level * 2) - ComboData.Offset)
    End Function
    Public Sub SetBossGroup(ByVal level As Integer, ByVal value As EnemyGroup)
        If (level < 1 OrElse level > 9) Then Throw New ArgumentException("An invalid level index was specified for ROM.SetEnemyGroup().", "level")
        EnemyGroupValues.WriteGroup(ComboData.Data, &HC024 + (level * 2) - ComboData.Offset, value)
    End Sub

    Public ReadOnly Property Combo(ByVal Index As Integer) As Byte()
        Get
            ' Indices past the five tables (above 79) fall back to combo 0. A decoded combo is
            ' cached and not rebuilt from ComboData afterwards.
            If Index > 5 * 16 - 1 Then Return Combo(0)
            ' Splits the flat index into a table and an entry. For example, 37 becomes table 2,
            ' entry 5.
            If Combos(Index) Is Nothing Then Combos(Index) = GetCombo(Index \ 16, Index Mod 16)
            Return Combos(Index)
        End Get
    End Property
    ''' <summary>
    ''' Has no fallback above 79, and shares the cache slots with the flat-index form, so both
    ''' return the same array. A Table*16+Index above 159 throws.
    ''' </summary>
    Public ReadOnly Property Combo(ByVal Table As Integer, ByVal Index As Integer) As Byte()
        Get
            Dim i As Integer = Table * 16 + Index
            If Combos(i) Is Nothing Then Combos(i) = GetCombo(Table, Index)
            Return Combos(i)
        End Get
    End Property
    ''' <summary>
    ''' Decodes a run-length stream. It first scans from the table's start to the (Index+1)-th byte
    ''' flagged NewCombo, then reads runs until seven tiles are filled. Each run byte gives a tile
    ''' (Tile mask) repeated 1 + its count field times.
    ''' </summary>
    Private Function GetCombo(ByVal Table As Integer, ByVal Index As Integer) As Byte()
        Dim Offset As Integer = RelativeComboOffset(Table)
        Dim Result(6) As Byte
        ' Starting one byte early lets the first loop pass test the table's first byte, so Index 0
        ' stops at the first NewCombo byte.
        Offset -= 1
        While (Not Index = -1)
            Offset += 1
            If (ComboData.Data(Offset) And ComboDataFilter.NewCombo) Then
                Index -= 1
            End If
        End While
        Dim build As Integer = 0
        Do
            Dim raw As Byte = ComboData.Data(Offset)
            Dim size As Integer = 1 + (raw And ComboDataFilter.Count) \ ComboDataFilter.Count_Mult
            ' Clips the final run to the remaining slots. For example, with build at 3 and a run
            ' of size 5, only i = 0 to 3 are written, build becomes 8 and the loop ends.
            For i As Integer = 0 To System.Math.Min(size - 1, 6 - build)
                Result(build + i) = raw And ComboDataFilter.Tile
            Next
            Offset += 1
            build += size
            If (build >= 7) Then Exit Do
        Loop
        Return Result
    End Function
    ''' <summary>
    ''' Reads a two-byte little-endian entry and adds &amp;HC000. For example, bytes 0A 00 give
    ''' &amp;HC00A. Only indices 0-4 fall within the ten-byte block.
    ''' </summary>
    Public Property ComboTableOffset(ByVal Index As Integer) As Integer
        Get
            Return &HC000 + ComboTableIndex.Data(Index * 2) + ComboTableIndex.Data(Index * 2 + 1) * 256
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    ''' <summary>
    ''' Gives a table's distance from table 0, which GetCombo uses directly as a position in
    ''' ComboData.Data.
    ''' </summary>
    Public Property RelativeComboOffset(ByVal Index As Integer) As Integer
        Get
            Return ComboTableOffset(Index) - ComboTableOffset(0)
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    ''' <summary>
    ''' Set after the first Dispose so later calls return early. Dispose frees all 64 cached
    ''' thumbnails.
    ''' </summary>
    Private disposed As Boolean
    Public Sub Dispose() Implements IDisposable.Dispose
        If disposed Then
            Exit Sub
        End If
        For i As Integer = 0 To 63
            DiscardMipmap(i)
        Next
        GC.SuppressFinalize(Me)
        disposed = True
    End Sub
    ''' <summary>
    ''' ToHex looks up the high and low nibble, so it always returns two characters. For example,
    ''' 171 gives 171 \ 16 = 10 for "A" and 171 Mod 16 = 11 for "B", producing "AB".
    ''' </summary>
    Public Shared HexChars As Char() = {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "A", "B", "C", "D", "E", "F"}
    Public Shared Function ToHex(ByVal Val As Byte) As String
        Return HexChars(Val \ 16) & HexChars(Val Mod 16)
    End Function
End Class
End Namespace
