Imports System.IO

' Writes a text file as the Win32 resource file (.res) that the build embeds in App.dll: one resource of
' type 101 and name 101, the ids under which Mono's ReadStringResource looks it up. Arguments: the text
' file, the .res file.
Module Program
    Sub Main(ByVal args As String())
        Dim data As Byte() = File.ReadAllBytes(args(0))
        Using w As New BinaryWriter(File.Create(args(1)))
            ' Each entry: data size, header size, type and name as 0xFFFF + ordinal, then 16 bytes of
            ' version, flags and language. A .res file opens with an empty entry.
            w.Write(0) : w.Write(32) : w.Write(&HFFFF) : w.Write(&HFFFF) : w.Write(New Byte(15) {})
            w.Write(data.Length) : w.Write(32) : w.Write(&H65FFFF) : w.Write(&H65FFFF) : w.Write(New Byte(15) {})
            w.Write(data) : w.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
        End Using
    End Sub
End Module
