' Writes a page's literal markup (argument 1) as the Win32 .res file (argument 2) whose resource 101,
' of type 0xEBB, ASP.NET reads as the page's string resource.
Module StringResource

    Sub Main(args As String())
        Dim data As Byte() = IO.File.ReadAllBytes(args(0))
        Using writer As New IO.BinaryWriter(IO.File.Create(args(1)))
            WriteHeader(writer, 0, 0US, 0US, 0US)
            WriteHeader(writer, data.Length, &HEBBUS, 101US, &H30US)
            writer.Write(data)
            writer.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
        End Using
    End Sub

    ' DataSize, HeaderSize, type and name as ids, DataVersion, MemoryFlags, LanguageId, Version, Characteristics.
    Private Sub WriteHeader(writer As IO.BinaryWriter, dataSize As Integer, type As UShort, name As UShort, memoryFlags As UShort)
        writer.Write(dataSize) : writer.Write(32)
        writer.Write(&HFFFFUS) : writer.Write(type) : writer.Write(&HFFFFUS) : writer.Write(name)
        writer.Write(0) : writer.Write(memoryFlags) : writer.Write(0US) : writer.Write(0) : writer.Write(0)
    End Sub

End Module
