' Reads and writes a bit field from startBit to endBit inside a byte, with 0 as the lowest bit.
' Masks(i) is 2^i.
Namespace DungeonMaster

Public Class Bits

    Public Shared Masks() As Byte = {1, 2, 4, 8, 16, 32, 64, 128}
    Public Shared Function GetBits(ByVal startBit As Integer, ByVal endBit As Integer, ByVal value As Byte) As Byte
        Dim returnValue As Integer
        Dim divider As Integer = Masks(startBit)
        returnValue = 0
        For i As Integer = startBit To endBit
            returnValue = returnValue Or (value And Masks(i))
        Next
        ' Dividing by 2^startBit shifts the field down: GetBits(2, 4, 180) keeps 4 + 16 = 20 and
        ' returns 5.
        Return returnValue \ divider
    End Function
    Public Shared Function SetBits(ByVal startBit As Integer, ByVal endBit As Integer, ByVal oldValue As Byte, ByVal newBits As Integer) As Byte
        ' Shifts the new value into place; bits outside the range keep their old value.
        newBits = newBits * Masks(startBit)
        Dim returnValue As Integer
        returnValue = oldValue
        For i As Integer = startBit To endBit
            If newBits And Masks(i) Then returnValue = returnValue Or Masks(i) Else returnValue = returnValue And Not Masks(i)
        Next
        Return returnValue
    End Function

End Class

End Namespace
