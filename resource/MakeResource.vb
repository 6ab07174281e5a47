' Writes the Win32 resource file (.res) that holds the site's string resource: RCDATA (type 10),
' name 101, language 0. This page's text (args(0)) stands at offset 24362; the bytes before it
' belong to other pages of the larger site and are blank filler here.
Module MakeResource
    Const PageTextOffset As Integer = 24362

    Sub Main(args As String())
        Dim text As Byte() = File.ReadAllBytes(args(0))
        Dim data(PageTextOffset + text.Length - 1) As Byte
        For i As Integer = 0 To PageTextOffset - 1
            data(i) = 32 ' space
        Next
        text.CopyTo(data, PageTextOffset)
        Using w As New BinaryWriter(File.Create(args(1)))
            WriteEntry(w, 0, 0, New Byte() {}) ' a .res file starts with an empty entry
            WriteEntry(w, 10, 101, data)
        End Using
    End Sub

    ' One resource: its header (sizes, ordinal type and name, flags, language 0), then the data padded to 4 bytes.
    Sub WriteEntry(w As BinaryWriter, type As Short, name As Short, data As Byte())
        w.Write(data.Length)
        w.Write(32)
        w.Write(&HFFFFS) : w.Write(type)
        w.Write(&HFFFFS) : w.Write(name)
        w.Write(0) ' data version
        w.Write(0S) ' memory flags
        w.Write(0S) ' language
        w.Write(0) ' version
        w.Write(0) ' characteristics
        w.Write(data)
        w.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
    End Sub
End Module
