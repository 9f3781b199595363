''' <summary>
''' The standard CRC-32 (reflected polynomial EDB88320, start value and final XOR FFFFFFFF).
''' </summary>
Public Class CRC32
    ''' <summary>
    ''' Covers data(0) to data(lastIndex) inclusive and returns the Integer with the same 32 bits.
    ''' </summary>
    Public Shared Function GetCRC32(ByVal data() As Byte, ByVal lastIndex As UInt64) As Integer
        Dim crc As UInteger = &HFFFFFFFFUI
        Dim i As UInt64
        Dim k As Integer
        For i = 0 To lastIndex
            crc = crc Xor data(i)
            For k = 0 To 7
                If (crc And 1UI) <> 0 Then
                    crc = (crc >> 1) Xor &HEDB88320UI
                Else
                    crc = crc >> 1
                End If
            Next
        Next
        Return BitConverter.ToInt32(BitConverter.GetBytes(crc Xor &HFFFFFFFFUI), 0)
    End Function
End Class
