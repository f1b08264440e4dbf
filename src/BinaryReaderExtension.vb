Option Compare Text

Public Module BinaryReaderExtension

    ''' <summary>
    ''' Reads the bytes up to a 0x00 byte, which is consumed but not returned. A stream that ends
    ''' before it throws EndOfStreamException.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ReadNullTerminatedString(reader As IO.BinaryReader) As String
        Dim bytes As New List(Of Byte)
        Dim value As Byte = reader.ReadByte()
        While value <> 0
            bytes.Add(value)
            value = reader.ReadByte()
        End While
        Return System.Text.Encoding.Default.GetString(bytes.ToArray())
    End Function

End Module
