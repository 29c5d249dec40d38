''' <summary>
''' Writes a Win32 .res file that holds one resource: type 0xEBB, name 101, the bytes of the text file
''' (arguments: text file, .res file). The page class reads its literal text from that resource.
''' </summary>
Module MakeStringResource

    Sub Main(args As String())
        Dim bytText As Byte() = IO.File.ReadAllBytes(args(0))
        Using w As New IO.BinaryWriter(IO.File.Create(args(1)))
            ' The empty entry that opens every .res file
            For Each intField As Integer In New Integer() {0, 32, &HFFFF, &HFFFF, 0, 0, 0, 0}
                w.Write(intField)
            Next
            ' Size, header size, type 0xEBB, name 101, data version, flags and language, version, characteristics
            For Each intField As Integer In New Integer() {bytText.Length, 32, &HEBBFFFF, &H65FFFF, 0, &H30, 0, 0}
                w.Write(intField)
            Next
            w.Write(bytText)
            w.Write(New Byte((4 - bytText.Length Mod 4) Mod 4 - 1) {})
        End Using
    End Sub

End Module
