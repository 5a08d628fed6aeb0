' Identifies and writes an enemy group stored as a two-byte signature at a caller-given position
' in a byte buffer. ReadGroup tests the two bytes against the six tables at the bottom in a fixed
' order and returns the first match, or UNKNOWN if none matches. WriteGroup copies the requested
' group's table over those same two bytes. Both require offset and offset + 1 to lie inside the
' buffer.
Namespace DungeonMaster
    Public Class EnemyGroupValues

        Public Shared Function ReadGroup(ByVal data() As Byte, ByVal offset As Integer) As EnemyGroup
            If CheckGroup(data, offset, EnemyGroupA) Then Return EnemyGroup.EnemiesA
            If CheckGroup(data, offset, EnemyGroupB) Then Return EnemyGroup.EnemiesB
            If CheckGroup(data, offset, EnemyGroupC) Then Return EnemyGroup.EnemiesC

            If CheckGroup(data, offset, BossGroupA) Then Return EnemyGroup.BossesA
            If CheckGroup(data, offset, BossGroupB) Then Return EnemyGroup.BossesB
            If CheckGroup(data, offset, BossGroupC) Then Return EnemyGroup.BossesC

            Return EnemyGroup.UNKNOWN
        End Function

        Public Shared Sub WriteGroup(ByVal data() As Byte, ByVal offset As Integer, ByVal value As EnemyGroup)
            ' UNKNOWN has no signature, so the buffer is left untouched rather than given
            ' arbitrary bytes.
            If value = EnemyGroup.UNKNOWN Then Exit Sub

            Dim bytes() As Byte = Nothing
            Select Case value
                Case EnemyGroup.BossesA
                    bytes = BossGroupA
                Case EnemyGroup.BossesB
                    bytes = BossGroupB
                Case EnemyGroup.BossesC
                    bytes = BossGroupC
                Case EnemyGroup.EnemiesA
                    bytes = EnemyGroupA
                Case EnemyGroup.EnemiesB
                    bytes = EnemyGroupB
                Case EnemyGroup.EnemiesC
                    bytes = EnemyGroupC
            End Select

            data(offset) = bytes(0)
            data(offset + 1) = bytes(1)
        End Sub

        Private Shared Function CheckGroup(ByVal data() As Byte, ByVal offset As Integer, ByVal groupValue() As Byte) As Boolean
            ' Only the first two bytes of each table are compared; bytes after offset + 1 play no
            ' part.
            If data(offset) <> groupValue(0) OrElse data(offset + 1) <> groupValue(1) Then Return False
            Return True
        End Function

        ' Third byte is "unknown", but not necessary.

        Private Sub New()
            'This class is maily used for the look ups
        End Sub

        Public Shared ReadOnly EnemyGroupA() As Byte = {&HBB, &H9D}
        Public Shared ReadOnly EnemyGroupB() As Byte = {&H7B, &H98}
        Public Shared ReadOnly EnemyGroupC() As Byte = {&H9B, &H9A}

        ''' <summary>
        ''' All three boss signatures share the first byte &amp;HDB, so only the second byte tells
        ''' them apart.
        ''' </summary>
        Public Shared ReadOnly BossGroupA() As Byte = {&HDB, &H9F}
        Public Shared ReadOnly BossGroupB() As Byte = {&HDB, &HA3}
        Public Shared ReadOnly BossGroupC() As Byte = {&HDB, &HA7}
    End Class
End Namespace
