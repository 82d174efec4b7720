Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text

' Writes a small drawing as the DWG reading expects it: the version, a preview block at the
' address at 0x0D and the summary texts at the address at 0x20 (8-bit in AC1018, UTF-16 later).
Friend Module TestDrawing
    Sub Write(fileName As String, version As String, title As String, author As String, format As ImageFormat)
        Dim image As New MemoryStream
        Using bitmap As New Bitmap(3, 2)
            bitmap.Save(image, format)
        End Using
        ' A BMP preview is stored without its 14-byte file header.
        Dim skip = If(format.Equals(ImageFormat.Bmp), 14, 0)
        Dim enc = If(version = "AC1018", Encoding.Default, Encoding.Unicode)
        Using w As New BinaryWriter(File.Create(fileName))
            w.Write(Encoding.ASCII.GetBytes(version))
            w.Seek(&HD, SeekOrigin.Begin)
            w.Write(&H40)
            w.Seek(&H20, SeekOrigin.Begin)
            w.Write(&H60)
            w.Seek(&H40 + 20, SeekOrigin.Begin)
            w.Write(CByte(1))
            w.Write(CByte(If(skip = 14, 2, 6)))
            w.Write(&H100)
            w.Write(CInt(image.Length) - skip)
            w.Seek(&H60, SeekOrigin.Begin)
            For Each s In {title, "", author}
                w.Write(CShort(s.Length + 1))
                w.Write(enc.GetBytes(s & vbNullChar))
            Next
            w.Seek(&H100, SeekOrigin.Begin)
            w.Write(image.ToArray(), skip, CInt(image.Length) - skip)
        End Using
    End Sub
End Module
