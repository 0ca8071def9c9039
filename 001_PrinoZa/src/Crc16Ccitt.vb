#Region "Using Statements"


#End Region

Public Class Crc16Ccitt

#Region "CRC Tables"

    ''' <summary>
    ''' 4129 is &amp;H1021, applied most significant bit first.
    ''' </summary>
    Private Const poly As UShort = 4129

        Private table(255) As UShort

    Private initialValue As UShort = CType(0, UShort)

#End Region

#Region "Public Functions"

        ''' <summary>
        ''' Calculates a two byte checksum (crc16)
        ''' </summary>
        ''' <param name="bytes">The bytes you want to get a CRC16 checksum from</param>
        ''' <returns>UShort as the CRC16 checksum</returns>
        Public Function ComputeChecksum(ByVal bytes() As Byte) As UShort
            ' Nothing returns 0 whatever the initial value. An empty array returns the initial
            ' value unchanged.
            If IsNothing(bytes) Then
                Return 0
            End If

            Dim crc As UShort = Me.initialValue

            For i As Integer = 0 To bytes.Length - 1
                ' The table index is the high byte of the running CRC XORed with the input byte.
                ' The low byte moves up and the high byte is shifted out.
                crc = CType(((CType(crc << 8, UShort)) Xor table(((CType(crc >> 8, UShort)) Xor (&HFF And bytes(i))))), UShort)
            Next

            Return crc

        End Function

        ''' <summary>
        ''' Calculates a byte array containing a two byte checksum (crc16) 
        ''' The first byte is the upper CRC and the second byte is the lower CRC.
        ''' </summary>
        ''' <param name="bytes">The bytes you want to get a CRC16 checksum from</param>
        ''' <returns>byte() as the CRC16 checksum</returns>
        Public Function ComputeChecksumBytes(ByVal bytes() As Byte) As Byte()
            Dim crc As UShort = ComputeChecksum(bytes)
            ' The high byte comes first, so &H1234 becomes {&H12, &H34}.
            Return New Byte() {CType((crc >> 8), Byte), CType(crc And (255), Byte)}
        End Function

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Constructor for the CRC 16 - CCITT checksum.  
        ''' </summary>
        ''' <param name="initialValue">The initial value to be used in the checksum.</param>
        Public Sub New(ByVal initialValue As InitialCrcValue)
            Me.initialValue = CType(initialValue, UShort)

            Dim temp, a As UShort

            ' Each entry is the CRC of byte i alone, starting from zero. ComputeChecksum depends
            ' on this table being filled here.
            For i As Integer = 0 To table.Length - 1
                temp = 0
                a = CType(i << 8, UShort)

                For j As Integer = 0 To 7
                    If ((temp Xor a) And &H8000) <> 0 Then
                        temp = CType(((temp << 1) Xor poly), UShort)
                    Else
                        temp = CType(temp << 1, UShort)
                    End If
                    a = CType(a << 1, UShort)
                Next

                table(i) = temp

            Next
        End Sub

#End Region

End Class

Public Enum InitialCrcValue
    Zeros = 0
End Enum
