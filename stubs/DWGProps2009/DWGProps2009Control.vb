' Stand-in for the outside DWGProps2009 control, which can't be had here: it reads a drawing's
' version, title, author, lock file and preview itself, with only the members MainForm calls.
Imports System.IO
Imports System.Text

Namespace DWGProps2009
    Public Class DWGProps2009Control
        Inherits UserControl

        Private ReadOnly picture As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom}
        Private title, author, openBy, version As String

        Public Sub New()
            Controls.Add(picture)
        End Sub

        ' The real control's licence registration: the stand-in has no licence and unlocks nothing.
        Public Sub DPROINIT(name As String, n As Integer)
        End Sub

        ' Reads fileName, so that the Get properties below refer to it.
        Public Sub DWGProps(fileName As String)
            Dim data = File.ReadAllBytes(fileName)
            version = Encoding.ASCII.GetString(data, 0, 6)
            title = ""
            author = ""
            ' From AC1018 on, the summary (title, subject, author …) stands at the address at 0x20,
            ' each text a 2-byte length counting its NUL, then the text: 8-bit in AC1018, UTF-16 later.
            If String.CompareOrdinal(version, "AC1018") >= 0 Then
                Dim enc = If(version = "AC1018", Encoding.Default, Encoding.Unicode)
                Dim width = If(version = "AC1018", 1, 2)
                Dim pos = BitConverter.ToInt32(data, &H20)
                Dim texts(2) As String
                For i = 0 To 2
                    Dim n = BitConverter.ToUInt16(data, pos)
                    texts(i) = enc.GetString(data, pos + 2, n * width)
                    pos += 2 + n * width
                Next
                title = texts(0)
                author = texts(2)
            End If
            ' An open drawing has a lock file beside it whose first line is who has it open.
            Dim lockFile = Path.ChangeExtension(fileName, ".dwl")
            openBy = If(File.Exists(lockFile), File.ReadAllLines(lockFile, Encoding.Default)(0) & vbNullChar, "")
        End Sub

        Public ReadOnly Property GetDWGTITLE As String
            Get
                Return title
            End Get
        End Property

        Public ReadOnly Property GetDWGAUTHOR As String
            Get
                Return author
            End Get
        End Property

        Public ReadOnly Property GetDWGOPEN As String
            Get
                Return openBy
            End Get
        End Property

        Public ReadOnly Property GetDWGVER As String
            Get
                Return version
            End Get
        End Property

        ' The preview block's address stands at 0x0D: a 16-byte sentinel, a 4-byte size, a count,
        ' then 9-byte entries of a code (2 BMP, 6 PNG), a start and a size.
        Public Sub DWGPreview(fileName As String)
            Dim data = File.ReadAllBytes(fileName)
            Dim pos = BitConverter.ToInt32(data, &HD) + 20
            For entry = pos + 1 To pos + data(pos) * 9 Step 9
                Dim start = BitConverter.ToInt32(data, entry + 1)
                Dim size = BitConverter.ToInt32(data, entry + 5)
                Dim image As New MemoryStream
                If data(entry) = 2 Then
                    ' A device-independent bitmap: put a BMP file header in front of it.
                    Dim colors = BitConverter.ToInt32(data, start + 32)
                    Dim bits = BitConverter.ToInt16(data, start + 14)
                    If colors = 0 AndAlso bits <= 8 Then colors = 1 << bits
                    Dim w As New BinaryWriter(image)
                    w.Write(Encoding.ASCII.GetBytes("BM"))
                    w.Write(14 + size)
                    w.Write(0)
                    w.Write(14 + BitConverter.ToInt32(data, start) + colors * 4)
                ElseIf data(entry) <> 6 Then
                    Continue For
                End If
                image.Write(data, start, size)
                image.Position = 0
                picture.Image = System.Drawing.Image.FromStream(image)
                Exit Sub
            Next
        End Sub

        Public Sub DWGPreviewClear()
            picture.Image = Nothing
        End Sub
    End Class
End Namespace
