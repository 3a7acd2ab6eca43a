' Writes a page's literal markup (argument 1) as the Win32 .res file (argument 2) whose resource 101,
' of type 0xEBB, ASP.NET reads as the page's string resource.
Module StringResource

    Sub Main(args As String())
        Dim data As Byte() = IO.File.ReadAllBytes(args(0))
        Using writer As New IO.BinaryWriter(IO.File.Create(args(1)))
            writer.Write(New Byte(31) {})
            writer.BaseStream.Position = 4 : writer.Write(32) : writer.Write(&HFFFFUS) : writer.Write(0US) : writer.Write(&HFFFFUS)
            writer.BaseStream.Position = 32
            writer.Write(data.Length) : writer.Write(32)
            writer.Write(&HFFFFUS) : writer.Write(&HEBBUS) : writer.Write(&HFFFFUS) : writer.Write(101US)
            writer.Write(0) : writer.Write(&H30US) : writer.Write(0US) : writer.Write(0) : writer.Write(0)
            writer.Write(data)
            writer.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
        End Using
    End Sub

End Module
