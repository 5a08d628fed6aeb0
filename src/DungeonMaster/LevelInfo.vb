' Reads and edits one dungeon level's block inside a shared byte buffer. LevelInfo takes the block
' start and map capacity from LevelOffsets for quest 1 or 2. It then exposes fixed positions in
' the block as bytes, signed values or PointB nibble pairs, all of which write straight into the
' buffer. The map area at block start + &H26 is a list of run records (&H20, a position byte, a
' flags/length byte, then data), ended by the first other byte. ExtractLevelMap and
' RestoreLevelMap convert that list to and from an 8 by 4 grid. LevelMap instead parses it into
' editable MapItem objects, tracks bytes used against capacity, and WriteBackToROM serializes them
' again.
Namespace DungeonMaster
    Public Structure LevelInfo
        ''' <summary>
        ''' Held by reference: every PointB and LevelMap made from this value edits the same buffer,
        ''' and copies of the structure share it too.
        ''' </summary>
        Public _Data() As Byte

        Public Info As LevelOffsets

        Public _Offset, _MapDataLength As Integer

        Private Const LevelSize As Integer = &HFC

        ''' <summary>
        ''' Shared, so one subscription is told of RestoreLevelMap on any LevelInfo instance.
        ''' </summary>
        Public Shared Event MapDataChanged()

        Private ReadOnly _levelindex As Integer
        Private ReadOnly _secondquest As Boolean

        Public ReadOnly Property LevelIndex() As Integer
            Get
                Return _levelindex
            End Get
        End Property

        Public ReadOnly Property SecondQuest() As Boolean
            Get
                Return _secondquest
            End Get
        End Property

        ''' <summary>
        ''' index is stored as given and is not compared with the LevelOffsets index. Quest 1 uses
        ''' the fixed 44-byte map capacity. Quest 2 uses the per-level size; for example, level
        ''' index 4 gives 28.
        ''' </summary>
        Public Sub New(ByVal Data() As Byte, ByVal LevelInfo As LevelOffsets, ByVal index As Integer, ByVal Quest As Integer)
            If Quest < 1 OrElse Quest > 2 Then Throw New System.ArgumentException("An invalid quest was specified.", "Quest")
            _Data = Data
            Info = LevelInfo
            If Quest = 1 Then
                _Offset = Info.Offset : _MapDataLength = Info.MapDataLength
            Else : _Offset = Info.SecondQuestOffset
                _MapDataLength = Info.SecondQuestMapDataLength
            End If
            _levelindex = index
            _secondquest = Quest = 2
        End Sub

        Public ReadOnly Property StartPoint() As PointB
            Get
                Return New PointB(_Data, _Offset + 6)
            End Get
        End Property

        Public Property LevelNumber() As Byte
            Get
                Return _Data(_Offset + 10)
            End Get
            Set(ByVal value As Byte)
                _Data(_Offset + 10) = value
            End Set
        End Property

        ''' <summary>
        ''' Index is added to the block start without checks: StairCaseDataRoom(0) is byte +11, and
        ''' StairCaseDataRoom(10) is byte +21, the same byte as BossRoom.
        ''' </summary>
        Default Public ReadOnly Property StairCaseDataRoom(ByVal Index As Integer) As PointB
            Get
                Return New PointB(_Data, _Offset + 11 + Index)
            End Get
        End Property

        Public ReadOnly Property CompassPointer() As PointB
            Get
                Return New PointB(_Data, _Offset + 7)
            End Get
        End Property

        ''' <summary>
        ''' The offset is not range-checked, so ItemTile(6) addresses the same byte as StartPoint
        ''' and ItemTile(7) the same byte as CompassPointer.
        ''' </summary>
        Public ReadOnly Property ItemTile(ByVal Index As Integer) As PointB
            Get
                Return New PointB(_Data, _Offset + Index)
            End Get
        End Property

        Public ReadOnly Property BossRoom() As PointB
            Get
                Return New PointB(_Data, _Offset + 21)
            End Get
        End Property

        ''' <summary>
        ''' Stored as a 4-bit two's-complement value, where bit 3 set means negative. Example: byte
        ''' &amp;H0E reads as -2, and writing -2 stores 14. Values from -8 to 7 round-trip
        ''' unchanged; the setter's CByte throws OverflowException below -16.
        ''' </summary>
        Public Property SubscreenMapOffset() As Integer
            Get
                Dim Value As Integer
                Value = _Data(_Offset + 4)
                If (Value And &H8) <> 0 Then Value -= &H10
                Return Value
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value += &H10
                _Data(_Offset + 4) = CByte(value)
            End Set
        End Property

        ''' <summary>
        ''' The byte is a signed 8-bit value holding eight times the offset. Example: byte &amp;HF0
        ''' is -16 and reads as -2, and writing -2 stores -16 + 256 = 240. The reader's \ truncates
        ''' toward zero, so a stored -3 reads as 0. Writes from -16 to 15 round-trip.
        ''' </summary>
        Public Property MapOffset() As Integer
            Get
                Dim Value As Integer
                Value = _Data(_Offset + 5)
                If (Value And &H80) <> 0 Then Value -= &H100
                Return Value \ 8
            End Get
            Set(ByVal value As Integer)
                value *= 8
                If value < 0 Then value += &H100
                _Data(_Offset + 5) = CByte(value)
            End Set
        End Property

        Public Function ExtractLevelMap() As Byte(,)
            Dim Pointer As Integer
            ' 8 columns by 4 rows, indexed (X, Y). Every cell starts as &H24, the same filler a
            ' new MapItem holds, so any cell no record covers keeps it.
            Dim Result(7, 3) As Byte
            Result(0, 0) = &H24
            Result(0, 1) = &H24
            Result(0, 2) = &H24
            Result(0, 3) = &H24
            Result(1, 0) = &H24
            Result(1, 1) = &H24
            Result(1, 2) = &H24
            Result(1, 3) = &H24
            Result(2, 0) = &H24
            Result(2, 1) = &H24
            Result(2, 2) = &H24
            Result(2, 3) = &H24
            Result(3, 0) = &H24
            Result(3, 1) = &H24
            Result(3, 2) = &H24
            Result(3, 3) = &H24
            Result(4, 0) = &H24
            Result(4, 1) = &H24
            Result(4, 2) = &H24
            Result(4, 3) = &H24
            Result(5, 0) = &H24
            Result(5, 1) = &H24
            Result(5, 2) = &H24
            Result(5, 3) = &H24
            Result(6, 0) = &H24
            Result(6, 1) = &H24
            Result(6, 2) = &H24
            Result(6, 3) = &H24
            Result(7, 0) = &H24
            Result(7, 1) = &H24
            Result(7, 2) = &H24
            Result(7, 3) = &H24
            Pointer = &H26 + _Offset
            ' Each record starts with &H20; the first other byte ends the list, as
            ' RestoreLevelMap's trailing &HFF does.
            While (_Data(Pointer) = &H20)
                Dim XPos, YPos As Integer
                Dim RunLength As Integer
                Dim Vertical, Compressed As Boolean
                Dim XTileMod, YTileMod As Integer
                ' The position byte minus 98 is a linear cell number with 32 cells per row.
                ' Example: 98 + 32 + 5 = 135 gives XPos 5 and YPos 1.
                XPos = _Data(Pointer + 1) - 98
                YPos = XPos \ 32
                XPos = XPos Mod 32
                RunLength = _Data(Pointer + 2) And LevelMap.MapItem.LengthFilter
                Compressed = (_Data(Pointer + 2) And LevelMap.MapItem.CompressedFlag) = LevelMap.MapItem.CompressedFlag
                Vertical = (_Data(Pointer + 2) And LevelMap.MapItem.VerticalFlag) = LevelMap.MapItem.VerticalFlag
                ' Horizontal runs step X and vertical runs step Y.
                XTileMod = 1
                YTileMod = 0
                If Vertical Then
                    XTileMod = 0
                    YTileMod = 1
                End If
                Pointer += 3
                ' A compressed run stores one byte and repeats it RunLength times, so it consumes
                ' a single data byte. An uncompressed run consumes one byte per cell.
                If Compressed Then
                    'Expand run
                    For i As Integer = 0 To RunLength - 1
                        Result(XPos, YPos) = _Data(Pointer)
                        XPos += XTileMod
                        YPos += YTileMod
                    Next
                    Pointer += 1
                Else
                    For i As Integer = 0 To RunLength - 1
                        ' A cell off the 8 by 4 grid is dropped, its byte passed over, and the loop
                        ' continues. Any other error is wrapped as "Error in map data."
                        Try
                            Result(XPos, YPos) = _Data(Pointer)
                            Pointer += 1
                            XPos += XTileMod
                            YPos += YTileMod
                        Catch e As System.IndexOutOfRangeException
                            ' XPos and YPos are not advanced here, so once a run leaves the grid,
                            ' each remaining byte of that run comes through this path.
                            Pointer += 1
                        Catch E As Exception
                            Throw New Exception("Error in map data.", E)
                        End Try
                    Next
                End If
            End While
            Return Result
        End Function

        ''' <summary>
        ''' Map must be at least 8 by 4. Writes one horizontal, uncompressed record per row:
        ''' &amp;H20, then position 98 + 32 * row (column 0), then length byte 8, then that row's 8
        ''' cells. That is 44 bytes plus an &amp;HFF terminator.
        ''' </summary>
        Public Sub RestoreLevelMap(ByVal Map(,) As Byte)
            Dim Pointer As Integer
            Pointer = &H26 + _Offset
            For i As Integer = 0 To 3
                _Data(Pointer) = &H20
                _Data(Pointer + 1) = 98 + &H20 * i
                _Data(Pointer + 2) = &H8
                Pointer += 3
                For j As Integer = 0 To 7
                    _Data(Pointer + j) = Map(j, i)
                Next
                Pointer += &H8
            Next
            _Data(Pointer) = &HFF
            ' Raised only after the bytes are in place, so listeners that re-read the buffer see
            ' the new map.
            RaiseEvent MapDataChanged()
        End Sub

        ''' <summary>
        ''' Index counts from byte +22 of the block and is not checked.
        ''' </summary>
        Public Property SubScreenMapByte(ByVal Index As Integer) As Byte
            Get
                Return _Data(_Offset + 22 + Index)
            End Get
            Set(ByVal value As Byte)
                _Data(_Offset + 22 + Index) = value
            End Set
        End Property

        Public Function GetLevelMap() As LevelMap
            ' Capacity is the quest-specific map length chosen in the constructor; LevelMap
            ' measures its used size against it.
            Return New LevelMap(_Data, &H26 + _Offset, _MapDataLength)
        End Function

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1034:NestedTypesShouldNotBeVisible")> _
        Public Class LevelMap
            ''' <summary>
            ''' Size is the byte total of all records, counting 3 header bytes plus DataLength for
            ''' each.
            ''' </summary>
            Private Capacity, Size As Integer
            Private Items() As MapItem
            Private Data() As Byte
            Private DataOffset As Integer

            ''' <summary>
            ''' Adds a default one-byte item at (0, 0), which counts 3 + 1 = 4 bytes.
            ''' </summary>
            Public Function AddItem() As MapItem
                Dim NewDataSet(Items.Length) As MapItem, NewItem As New MapItem
                Items.CopyTo(NewDataSet, 0)
                NewDataSet(Items.Length) = NewItem
                Items = NewDataSet
                ' The subscription lets AddByte and RemoveByte on the item keep Size current.
                AddHandler NewItem.SizeChanged, AddressOf Me.SizeChanged
                Size += 3 + NewItem.Length
                Return NewItem

            End Function

            Public Sub AddItem(ByVal Item As MapItem)
                Dim NewDataSet(Items.Length) As MapItem
                Items.CopyTo(NewDataSet, 0)
                NewDataSet(Items.Length) = Item
                AddHandler Item.SizeChanged, AddressOf Me.SizeChanged
                Size += 3 + Item.DataLength
                Items = NewDataSet
            End Sub

            Public Sub RemoveItem(ByVal Item As MapItem)
                ' Searches by reference; if the same object occurs more than once, the last
                ' occurrence is removed. Size is reduced and the handler detached before the array
                ' is rebuilt one entry shorter.
                Dim RemoveIndex As Integer, NewDataSet(Items.Length - 2) As MapItem
                RemoveIndex = -1
                For i As Integer = 0 To Items.Length - 1
                    If Item Is Items(i) Then RemoveIndex = i
                Next
                If RemoveIndex = -1 Then Throw New ArgumentException("MapItem is not contained in the LevelMap", "Item")
                Size -= 3 + Items(RemoveIndex).DataLength
                RemoveHandler Item.SizeChanged, AddressOf Me.SizeChanged
                Array.Copy(Items, 0, NewDataSet, 0, RemoveIndex)
                Array.Copy(Items, RemoveIndex + 1, NewDataSet, RemoveIndex, Items.Length - RemoveIndex - 1)
                Items = NewDataSet
            End Sub

            Public Sub RemoveItem(ByVal Index As Integer)
                Dim NewDataSet(Items.Length - 2) As MapItem
                If (Index < 0) Or (Index > Items.Length - 1) Then Throw New ArgumentException("Index out of bounds", "Index")
                Size -= 3 + Items(Index).DataLength
                RemoveHandler Items(Index).SizeChanged, AddressOf Me.SizeChanged
                Array.Copy(Items, 0, NewDataSet, 0, Index)
                Array.Copy(Items, Index + 1, NewDataSet, Index, Items.Length - Index - 1)
                Items = NewDataSet
            End Sub

            ''' <summary>
            ''' Returns the internal array itself. Edits to items through it affect this map, but
            ''' AddItem and RemoveItem replace the array, so an array fetched earlier no longer
            ''' reflects membership.
            ''' </summary>
            Public ReadOnly Property GetItems() As MapItem()
                Get
                    Return Items
                End Get
            End Property

            ''' <summary>
            ''' Offset is a local copy passed ByRef to MapItem's constructor, which moves it past
            ''' each record, so the loop walks the list while DataOffset keeps the start for
            ''' WriteBackToROM. Parsing stops at the first byte that is not &amp;H20, the same rule
            ''' ExtractLevelMap uses.
            ''' </summary>
            Public Sub New(ByVal Data() As Byte, ByVal Offset As Integer, ByVal Capacity As Integer)
                Dim MapList As New ArrayList
                Me.Capacity = Capacity
                Me.Data = Data
                DataOffset = Offset
                While Data(Offset) = &H20 'Some items in this list are stuff like weapons and "search heaps", I assume.
                    Dim MapEntry As New MapItem(Data, Offset)
                    MapList.Add(MapEntry)
                    Size += MapEntry.DataLength + 3
                    AddHandler MapEntry.SizeChanged, AddressOf Me.SizeChanged
                End While
                ReDim Items(MapList.Count - 1)
                MapList.CopyTo(Items)
            End Sub

            Private Sub SizeChanged(ByVal Difference As Integer)
                Size += Difference
            End Sub

            ''' <summary>
            ''' Becomes negative once the items need more bytes than Capacity.
            ''' </summary>
            Public ReadOnly Property SizeLeft() As Integer
                Get
                    Return Capacity - Size
                End Get
            End Property

            ''' <summary>
            ''' Writes each record as &amp;H20, position, length byte and DataLength bytes, then
            ''' &amp;HFF. Each &amp;HFF is overwritten by the next record's &amp;H20, so only the
            ''' last one remains as the terminator. The first &amp;HFF covers an empty item list.
            ''' The write is not bounded by Capacity, so SizeLeft should be zero or more before
            ''' calling.
            ''' </summary>
            Public Sub WriteBackToROM()
                Dim Offset As Integer = DataOffset
                Data(Offset) = &HFF
                For i As Integer = 0 To Items.Length - 1
                    Data(Offset) = &H20 : Offset += 1
                    Data(Offset) = Items(i).GetPositionDescriptor() : Offset += 1
                    Data(Offset) = Items(i).GetLengthDescriptor() : Offset += 1
                    For j As Integer = 0 To Items(i).DataLength - 1
                        Data(Offset) = Items(i).GetByte(j) : Offset += 1
                    Next
                    Data(Offset) = &HFF
                Next
            End Sub

            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1815:OverrideEqualsAndOperatorEqualsOnValueTypes")> _
            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1062:ValidateArgumentsOfPublicMethods")> _
            Public Class MapItem
                ''' <summary>
                ''' Flag bits of the length byte; the low nibble (LengthFilter) is the run length,
                ''' up to 15.
                ''' </summary>
                Public Const VerticalFlag As Byte = &H80
                Public Const CompressedFlag As Byte = &H40
                Public Const LengthFilter As Byte = &HF
                Public Event SizeChanged(ByVal Difference As Integer)
                ''' <summary>
                ''' Cell coordinates on the 32-wide grid encoded by the position byte.
                ''' </summary>
                Public X, Y As Integer
                Private _Length As Integer
                Private _Data() As Byte
                Private _Vertical, _Compressed As Boolean

                Public ReadOnly Property Vertical() As Boolean
                    Get
                        Return _Vertical
                    End Get
                End Property

                Public ReadOnly Property Compressed() As Boolean
                    Get
                        Return _Compressed
                    End Get
                End Property

                ''' <summary>
                ''' A compressed item stores one byte repeated Length times, so its stored data is
                ''' one byte long; otherwise it stores one byte per cell.
                ''' </summary>
                Public ReadOnly Property DataLength() As Integer
                    Get
                        If _Compressed Then
                            Return 1
                        Else
                            Return _Length
                        End If
                    End Get

                End Property

                ''' <summary>
                ''' Example: length 8, vertical and compressed gives 8 Or &amp;H80 Or &amp;H40 =
                ''' &amp;HC8.
                ''' </summary>
                Public Function GetLengthDescriptor() As Byte
                    Dim Res As Integer
                    Res = _Length
                    If _Vertical Then Res = Res Or VerticalFlag
                    If _Compressed Then Res = Res Or CompressedFlag
                    Return CByte(Res)
                End Function

                Public Function GetPositionDescriptor() As Byte
                    ' Reverses the constructor's split. Example: X 3, Y 2 gives 98 + 3 + 64 = 165.
                    ' CByte throws OverflowException past 255, as with any Y of 5 (98 + 160 =
                    ' 258).
                    Return CByte(&H62 + X + Y * 32)
                End Function

                ''' <summary>
                ''' Offset must point at the record's &amp;H20 marker. On return it points just past
                ''' the record's data, which is how LevelMap's constructor steps through the list.
                ''' The flags are read before the length is masked to 4 bits.
                ''' </summary>
                Public Sub New(ByVal RomData() As Byte, ByRef Offset As Integer)
                    Offset += 1
                    X = (RomData(Offset) - &H62) Mod 32
                    Y = (RomData(Offset) - &H62) \ 32
                    Offset += 1
                    _Length = RomData(Offset)
                    _Vertical = (_Length And VerticalFlag) <> 0
                    _Compressed = (_Length And CompressedFlag) <> 0
                    _Length = Length And LengthFilter
                    Offset += 1
                    ReDim _Data(DataLength - 1)
                    For i As Integer = 0 To DataLength - 1
                        _Data(i) = RomData(Offset)
                        Offset += 1
                    Next
                End Sub

                Public Sub ToggleVertical()
                    _Vertical = Not _Vertical
                End Sub

                Public Sub ToggleCompressed()
                    _Compressed = Not _Compressed
                End Sub

                Public Function GetByte(ByVal index As Integer) As Byte
                    ' In compressed mode every index maps to the single stored byte.
                    If _Compressed Then Return _Data(0) Else Return _Data(index)
                End Function

                Public Sub SetByte(ByVal index As Integer, ByVal value As Byte)
                    If _Compressed Then _Data(0) = value Else _Data(index) = value
                End Sub

                ''' <summary>
                ''' A one-byte, horizontal, uncompressed item at (0, 0) holding the filler &amp;H24.
                ''' </summary>
                Public Sub New()
                    X = 0 : Y = 0 : _Length = 1
                    _Data = New Byte() {&H24}
                End Sub

                Public ReadOnly Property Length() As Integer
                    Get
                        Return _Length
                    End Get
                End Property

                ''' <summary>
                ''' A compressed run only grows longer; its single stored byte stays, so no
                ''' SizeChanged is raised. Otherwise the data grows by one &amp;H24 byte and the
                ''' owner's Size rises by 1.
                ''' </summary>
                Public Sub AddByte()
                    If _Compressed Then
                        _Length += 1
                    Else
                        Dim NewData(_Length) As Byte
                        _Data.CopyTo(NewData, 0)
                        NewData(_Length) = &H24
                        _Length += 1
                        _Data = NewData
                        RaiseEvent SizeChanged(1)
                    End If
                End Sub

                ''' <summary>
                ''' Mirrors AddByte: a compressed run only shortens, while an uncompressed one drops
                ''' its last byte and reports -1.
                ''' </summary>
                Public Sub RemoveByte()
                    If _Compressed Then
                        _Length -= 1
                    Else
                        Dim NewData(_Length - 2) As Byte
                        Array.Copy(_Data, 0, NewData, 0, _Length - 1)
                        _Length -= 1
                        _Data = NewData
                        RaiseEvent SizeChanged(-1)
                    End If
                End Sub
            End Class
        End Class
    End Structure
End Namespace
