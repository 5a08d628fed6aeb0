' Maps a level index to fixed positions inside a byte buffer, and wraps one byte of that buffer as
' two 4-bit coordinates. LevelOffsets is checked once when it is built. After that it only indexes
' its parallel nine-entry tables: the first-quest block start with a fixed map length, or the
' second-quest start with a per-level map length. PointB keeps a reference to the buffer and a
' position, so every property read or write goes straight to the shared bytes.
Namespace DungeonMaster
    Public Structure LevelOffsets
        Private Index As Integer
        ''' <summary>
        ''' Consecutive first-quest offsets, and likewise the candle palette offsets, are 252
        ''' (&amp;HFC) bytes apart. The second-quest entries are spaced unevenly, so each table is
        ''' read by index rather than computed.
        ''' </summary>
        Public Shared FirstQuestLevelOffsets() As Integer = {103477, 103729, 103981, 104233, 104485, 104737, 104989, 105241, 105493}
        Public Shared SecondQuestLevelOffsets() As Integer = {98687, 98744, 98799, 98860, 98917, 98984, 99048, 99111, 99178}
        Public Shared CandlePaletteOffsets() As Integer = {103560, 103812, 104064, 104316, 104568, 104820, 105072, 105324, 105576}
        Public ReadOnly Property Offset() As Integer
            Get
                Return FirstQuestLevelOffsets(Index)
            End Get
        End Property
        Public ReadOnly Property LevelIndex() As Integer
            Get
                Return Index
            End Get
        End Property

        Public Const FirstQuestMapDataSize As Integer = 44
        ''' <summary>
        ''' One map capacity per second-quest level, read at the same index as
        ''' SecondQuestLevelOffsets.
        ''' </summary>
        Public Shared SecondQuestMapDataSizes() As Integer = {18, 16, 22, 18, 28, 25, 24, 28, 35}
        Public ReadOnly Property MapDataLength() As Integer
            Get
                Return FirstQuestMapDataSize
            End Get
        End Property

        Public ReadOnly Property SecondQuestOffset() As Integer
            Get
                Return SecondQuestLevelOffsets(Index)
            End Get
        End Property

        Public ReadOnly Property SecondQuestMapDataLength() As Integer
            Get
                Return SecondQuestMapDataSizes(Index)
            End Get
        End Property

        Public Sub New(ByVal index As Integer)
            ' Indexes 0 to 8 are accepted, matching the nine entries of each table above, so the
            ' getters stay in range on a constructed value. A default, unconstructed value has
            ' Index 0.
            If index < 0 OrElse index > 8 Then Throw New ArgumentException("An invalid level index (< 0 or > 9) was specified.", "index")
            Me.Index = index
        End Sub

    End Structure

    Public Structure PointB
        Private _Array() As Byte
        Private _Offset As Integer

        Public Sub New(ByVal Array() As Byte, ByVal Offset As Integer)
            Me._Array = Array : Me._Offset = Offset
        End Sub

        Public Property Value() As Integer
            Get
                Return _Array(_Offset)
            End Get
            Set(ByVal value As Integer)
                _Array(_Offset) = CByte(value)
            End Set
        End Property

        ''' <summary>
        ''' Low nibble of the byte. Example: byte &amp;H5A gives X = 10 and Y = 5. Setting X to 3
        ''' keeps the high nibble and yields &amp;H53.
        ''' </summary>
        Public Property X() As Integer
            Get
                Return _Array(_Offset) And &HF
            End Get
            Set(ByVal value As Integer)
                _Array(_Offset) = CByte((_Array(_Offset) And &HF0) Or (value And &HF))
            End Set
        End Property

        Public Property Y() As Integer
            Get
                Return (_Array(_Offset) And &HF0) \ &H10
            End Get
            Set(ByVal value As Integer)
                _Array(_Offset) = CByte((_Array(_Offset) And &HFF0F) Or ((value And &HF) * &H10))
            End Set
        End Property

        ''' <summary>
        ''' The screen axes are swapped relative to the nibbles: ScreenTileX is the high nibble (Y)
        ''' minus 2, and ScreenTileY is the low nibble (X) minus 6. For &amp;H5A that gives
        ''' ScreenTileX 3 and ScreenTileY 4. The setters add the bias back and keep only 4 bits, so
        ''' values outside the biased nibble range wrap.
        ''' </summary>
        Public Property ScreenTileX() As Integer
            Get
                Return Y - 2
            End Get
            Set(ByVal value As Integer)
                Y = value + 2
            End Set
        End Property

        Public Property ScreenTileY() As Integer
            Get
                Return X - 6
            End Get
            Set(ByVal value As Integer)
                X = value + 6
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return X.ToString & ", " & Y.ToString
        End Function
    End Structure

End Namespace
