Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection
Imports DwgVProp
Imports Xunit

' The trial check in MainForm_Load ends the start: these tests create the real form and call
' its code past that check, as its events would.
Public Class MainFormTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own randomly named temp folder, and Dispose deletes it with everything in
    ''' it, so no test sees another's files.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly form As New MainForm
    ''' <summary>
    ''' Windows closed by Answer, in the order they appeared; tests read these to learn which modal
    ''' windows were shown.
    ''' </summary>
    Private ReadOnly answered As New List(Of Form)

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' b is written before a, so it is the list's own sort that puts a.dwg in the first row.
        TestDrawing.Write(Path.Combine(folder, "b.dwg"), "AC1018", "Plan", "Sato", ImageFormat.Bmp)
        TestDrawing.Write(Path.Combine(folder, "a.dwg"), "AC1032", "図面", "鈴木", ImageFormat.Png)
        ' Not a drawing: the row counts of 2 show such files are left out.
        File.WriteAllText(Path.Combine(folder, "notes.txt"), "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Directory.Delete(folder, True)
    End Sub

    Private Sub Run(name As String, ParamArray args() As Object)
        GetType(MainForm).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Sub

    ' The list as InitializeListView and RefreshListView make it for the test folder. Under Mono
    ' the list sorts and selects only once it has its handle, as it has on a shown form.
    Private Sub ListFolder()
        Dim handle = form.DWGLV.Handle
        Run("InitializeListView")
        form.CurFolder.Text = folder
        Run("RefreshListView")
    End Sub

    Private Function Row(i As Integer) As String()
        ' A row as all its subitem texts, file name first, so that a whole row compares as one
        ' array.
        Return form.DWGLV.Items(i).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray()
    End Function

    Private Function Dates(name As String) As String()
        Dim file = Path.Combine(folder, name)
        ' Expected date columns are CStr of the local last-write and creation times, so they
        ' follow the current culture's format.
        Return {CStr(IO.File.GetLastWriteTime(file)), CStr(IO.File.GetCreationTime(file))}
    End Function

    ' Answers the next modal window (a message box or the folder dialog) from a timer.
    Private Sub Answer(result As DialogResult)
        ' A Tick handler runs on the UI thread inside the modal window's own message loop, so it
        ' fires while ShowDialog keeps the test waiting.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot form)
                ' Until the window opens, only the form is listed, and the timer keeps polling
                ' every 100 ms.
                If dialog Is Nothing Then Exit Sub
                ' Disposing stops the timer, so each Answer closes exactly one window.
                timer.Dispose()
                answered.Add(dialog)
                ' Setting DialogResult on a modal form closes it, and ShowDialog returns this
                ' value.
                dialog.DialogResult = result
            End Sub
        timer.Start()
    End Sub

    <Fact>
    Public Sub StartShowsTheTrialEndAndDisablesTheButtons()
        ' The answer is armed first because Show runs Load, which blocks on the message box.
        Answer(DialogResult.OK)
        form.Show()
        Dim box = answered.Single()
        Assert.Equal("DWGVPROP.EXE", box.Text)
        Assert.Equal("試用期間は終了しました。", box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
        Assert.False(form.SelFolder.Enabled)
        Assert.False(form.ListCopy.Enabled)
        Assert.False(form.RegenFolder.Enabled)
        ' No columns means InitializeListView was never reached.
        Assert.Empty(form.DWGLV.Columns)
    End Sub

    <Fact>
    Public Sub ListHasARowPerDrawing()
        File.WriteAllText(Path.Combine(folder, "b.dwl"), "Tanaka" & vbCrLf & "PC01" & vbCrLf)
        ListFolder()
        Assert.Equal(2, form.DWGLV.Items.Count)
        ' A row holds the name, the title or whoever has the drawing open, the author, both dates
        ' and the version; b's lock file puts "Tanaka" where its title would be, and the texts
        ' keep their closing NUL.
        Assert.Equal({"a.dwg", "図面" & vbNullChar, "鈴木" & vbNullChar}.Concat(Dates("a.dwg")).Append("AC1032"), Row(0))
        Assert.Equal({"b.dwg", "Tanaka" & vbNullChar, "Sato" & vbNullChar}.Concat(Dates("b.dwg")).Append("AC1018"), Row(1))

        ' A drive root as chosen ends with its separator.
        form.CurFolder.Text = folder & Path.DirectorySeparatorChar
        Run("RefreshListView")
        Assert.Equal("a.dwg", Row(0)(0))
    End Sub

    <Fact>
    Public Sub ChoosingAFolderListsItAndKeepsIt()
        Run("InitializeListView")
        form.FolderDlg.SelectedPath = folder
        ' A cancelled choice must leave the saved folder as it was.
        Dim saved = DwgVProp.My.MySettings.Default.CurFolderName
        Answer(DialogResult.Cancel)
        Run("SelFolder_Click", form.SelFolder, EventArgs.Empty)
        Assert.Equal("-", form.CurFolder.Text)
        Assert.Equal(saved, DwgVProp.My.MySettings.Default.CurFolderName)
        Assert.Empty(form.DWGLV.Items)

        Answer(DialogResult.OK)
        Run("SelFolder_Click", form.SelFolder, EventArgs.Empty)
        Assert.Equal(folder, form.CurFolder.Text)
        Assert.Equal(folder, DwgVProp.My.MySettings.Default.CurFolderName)
        Assert.Equal(2, form.DWGLV.Items.Count)
    End Sub

    <Fact>
    Public Sub ReloadListsANewDrawing()
        Run("InitializeListView")
        ' No folder has been chosen yet, and no answer is armed: a message box here would hang the
        ' test.
        Run("RegenFolder_Click", form.RegenFolder, EventArgs.Empty)
        Assert.Empty(form.DWGLV.Items)

        ListFolder()
        ' A drawing added after listing shows up on reload as the third row.
        TestDrawing.Write(Path.Combine(folder, "c.dwg"), "AC1018", "", "", ImageFormat.Bmp)
        Run("RegenFolder_Click", form.RegenFolder, EventArgs.Empty)
        Assert.Equal("c.dwg", Row(2)(0))

        ' A folder that is gone is reported and lists nothing.
        Directory.Move(folder, folder & "~")
        Answer(DialogResult.OK)
        Run("RegenFolder_Click", form.RegenFolder, EventArgs.Empty)
        ' The folder is moved back before asserting, so Dispose can still delete it if an assert
        ' fails.
        Directory.Move(folder & "~", folder)
        Assert.Equal("DWGVPROP.EXE", answered.Single().Text)
        Assert.Empty(form.DWGLV.Items)
    End Sub

    <Fact>
    Public Sub SelectingARowShowsItsPreview()
        ListFolder()
        Dim picture = CType(form.DwgProps.Controls(0), PictureBox)
        ' b's preview is the BMP and a's the PNG, both made from the 3×2 bitmap TestDrawing saves.
        form.DWGLV.Items(1).Selected = True
        Assert.Equal(New Size(3, 2), picture.Image.Size)
        form.DWGLV.Items(0).Selected = True
        Assert.Equal(New Size(3, 2), picture.Image.Size)
    End Sub

    <Fact>
    Public Sub CopyPutsTheRowsOnTheClipboard()
        Run("InitializeListView")
        ' The preset text shows that copying an empty list overwrites the clipboard with "".
        Clipboard.SetText("x")
        Run("ListCopy_Click", form.ListCopy, EventArgs.Empty)
        Assert.Equal("", Clipboard.GetText())

        ListFolder()
        Run("ListCopy_Click", form.ListCopy, EventArgs.Empty)
        ' Rows are joined with tabs and CRLF, with nothing after the last row; title and author
        ' lose their NUL, and with no lock file b shows its title "Plan".
        Assert.Equal(String.Join(vbTab, {"a.dwg", "図面", "鈴木"}.Concat(Dates("a.dwg")).Append("AC1032")) & vbCrLf &
                     String.Join(vbTab, {"b.dwg", "Plan", "Sato"}.Concat(Dates("b.dwg")).Append("AC1018")), Clipboard.GetText())
    End Sub
End Class
