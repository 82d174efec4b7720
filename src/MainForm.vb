' Lists the .dwg files of one folder in a details list view, one row per file with its name,
' title, author, write and creation times and a version string read through DwgProps. The folder
' comes from a dialog or from the saved setting CurFolderName. The CurFolder text box is the state
' every handler builds paths from, and the value "-" stands for no folder yet. Selecting a row
' shows a preview, pressing the mouse starts a file drag of the selected row, and ListCopy puts
' every row on the clipboard as tab-separated text.
Imports System.IO

Public Class MainForm
    Private Sub SelFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelFolder.Click
        If (FolderDlg.ShowDialog() = DialogResult.OK) Then
            ' The path is stored in My.Settings so that MainForm_Load can put it back in CurFolder
            ' and list it again.
            CurFolder.Text = FolderDlg.SelectedPath
            ' フォルダ・デフォルト登録
            My.Settings.CurFolderName = CurFolder.Text
            ' リストビュー更新
            RefreshListView()
        End If
    End Sub
    '=====================================================================
    '   リストビュー・パス覚え
    '=====================================================================
    Private Sub RefreshListView()
        Dim sfname As String
        Dim sftitle As String
        Dim sauthor As String
        Dim sdver As String
        Dim i, nc As Integer
        Dim sname As String
        Dim wdt As String
        Dim cdt As String

        Dim strArray(5) As String
        Dim sopn As String

        DWGLV.Items.Clear()
        ' A folder that was removed or can't be reached is reported and lists nothing.
        If Not Directory.Exists(CurFolder.Text) Then
            DwgProps.DWGPreviewClear()
            MessageBox.Show("フォルダが見つかりません。" & vbCrLf & CurFolder.Text, "DWGVPROP.EXE")
            Exit Sub
        End If
        ' GetFiles returns full paths of this folder only, not subfolders. With a three-letter
        ' extension pattern it also matches longer extensions that start with dwg.
        DWGLB.DataSource = Directory.GetFiles(CurFolder.Text, "*.dwg")

        nc = DWGLB.Items.Count
        For i = 0 To nc - 1
            sfname = DWGLB.Items(i)
            ' The file name alone, also where the folder (a drive root) ends with its separator.
            sname = Path.GetFileName(sfname)

            ' Each file is loaded here first, and the Get properties read after it fill that
            ' file's row.
            DwgProps.DWGProps(sfname)

            ' The dates become strings in the current culture's format, so the columns hold text
            ' rather than dates.
            wdt = File.GetLastWriteTime(sfname)
            cdt = File.GetCreationTime(sfname)
            sftitle = DwgProps.GetDWGTITLE
            sauthor = DwgProps.GetDWGAUTHOR
            sopn = DwgProps.GetDWGOPEN
            sdver = DwgProps.GetDWGVER

            ' A non-empty GetDWGOPEN value replaces the title shown in the second column.
            If sopn <> "" Then
                sftitle = sopn
            End If

            strArray(0) = sname
            strArray(1) = sftitle
            strArray(2) = sauthor
            strArray(3) = wdt
            strArray(4) = cdt
            strArray(5) = sdver
            ' The six strings go into the columns in the order set up by InitializeListView.
            ' Ascending sorting orders the rows by the first string, the file name.
            DWGLV.Items.Add(New System.Windows.Forms.ListViewItem(strArray))
        Next i

        ' The list now has no selection, so any preview left from a file read earlier is cleared.
        DwgProps.DWGPreviewClear()
    End Sub
    '=====================================================================
    '   リストビュー初期化
    '=====================================================================
    Private Sub InitializeListView()
        DWGLV.FullRowSelect = True
        DWGLV.GridLines = True
        DWGLV.Sorting = SortOrder.Ascending
        DWGLV.View = View.Details
        ' The column order must match strArray in RefreshListView and the SubItems indexes used by
        ' ListCopy_Click.
        Dim ch1 As New ColumnHeader, ch2 As New ColumnHeader, ch3 As New ColumnHeader, ch4 As New ColumnHeader, ch5 As New ColumnHeader, ch6 As New ColumnHeader
        ch1.Text = "ファイル名"
        ch1.Width = 100
        ch2.Text = "タイトル"
        ch2.Width = 100
        ch3.Text = "作成者"
        ch3.Width = 100
        ch4.Text = "更新日"
        ch4.Width = 120
        ch5.Text = "作成日"
        ch5.Width = 120
        ch6.Text = "DWGVER"
        ch6.Width = 60
        Dim aryColumn() As ColumnHeader = {ch1, ch2, ch3, ch4, ch5, ch6}

        DWGLV.Columns.AddRange(aryColumn)
        DWGLV.Items.Clear()
    End Sub
    '=====================================================================
    '   初期化
    '=====================================================================
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 現在日付の年取得
        Dim cys As Integer
        ' Once the year reaches this value, the folder, copy and reload buttons are disabled.
        ' Loading stops before the columns are built or a folder is read.
        cys = Date.Today.Year
        If (cys >= 2011) Then
            MessageBox.Show("試用期間は終了しました。", "DWGVPROP.EXE")
            SelFolder.Enabled = False
            ListCopy.Enabled = False
            RegenFolder.Enabled = False
            Exit Sub
        End If

        ' プロパティの初期化
        DwgProps.DPROINIT("LICENSE_NAME_1", 0)
        DwgProps.DPROINIT("LICENSE_NAME_2", 0)
        DwgProps.DPROINIT("LICENSE_NAME_3", 0)

        ' リストビュー表示
        InitializeListView()

        ' フォルダ・デフォルト
        CurFolder.Text = My.Settings.CurFolderName
        ' The setting holds "-" until a folder has been chosen, so there is nothing to list.
        If CurFolder.Text = "-" Then Exit Sub
        ' ファイル一覧取得
        RefreshListView()
    End Sub
    '=====================================================================
    '   ファイル操作
    '=====================================================================
    ' マウス押下
    Private Sub DWGLV_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DWGLV.MouseDown
        Dim fn As String
        Dim drdplist() As String
        Dim dataObj As DataObject

        If DWGLV.SelectedItems.Count = 0 Then Exit Sub
        Dim lvi As ListViewItem = DWGLV.SelectedItems(0)

        ' The row's Text is its file-name column, so joining it to the current folder gives the
        ' file's path.
        fn = CurFolder.Text + "\" + lvi.Text
        drdplist = New String() {fn}
        dataObj = New DataObject(DataFormats.FileDrop, drdplist)
        ' DoDragDrop does not return until the drop ends or is cancelled. A FileDrop target
        ' receives the path as if the file were dragged from a folder window.
        DWGLV.DoDragDrop(dataObj, DragDropEffects.All)

    End Sub
    '=====================================================================
    '   リストビュー　矢印　操作
    '=====================================================================
    Private Sub DWGLV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DWGLV.SelectedIndexChanged
        If DWGLV.SelectedItems.Count = 0 Then Exit Sub
        Dim lvi As ListViewItem = DWGLV.SelectedItems(0)

        DwgProps.DWGPreviewClear()
        ' The preview is cleared first so the previous drawing does not stay when the new one
        ' shows.
        DwgProps.DWGPreview(CurFolder.Text + "\" + lvi.Text)

    End Sub
    '=====================================================================
    '   再読込
    '=====================================================================
    Private Sub RegenFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegenFolder.Click
        If CurFolder.Text = "-" Then Exit Sub
        RefreshListView()
    End Sub
    '=====================================================================
    '   リストコピー
    '=====================================================================
    Private Sub ListCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListCopy.Click
        ' nc is the last index. With an empty list it is -1, so dres has no elements, the loop
        ' does not run, and an empty string is copied.
        Dim nc As Integer = DWGLV.Items.Count - 1
        Dim dres(nc) As String
        Dim res As String = ""

        Dim sftitle, sauthor As String
        Dim i, ilen As Integer
        Dim strArray(5) As String
        Dim lvi As ListViewItem

        For i = 0 To nc
            lvi = DWGLV.Items(i)
            sftitle = lvi.SubItems(1).Text
            sauthor = lvi.SubItems(2).Text

            strArray(0) = lvi.SubItems(0).Text

            ' The last character of the title is dropped, so "ABC" of length 3 becomes
            ' Substring(0, 2) = "AB". An empty title stays empty.
            ilen = sftitle.Length
            If ilen > 0 Then
                strArray(1) = sftitle.Substring(0, ilen - 1)
            Else
                strArray(1) = ""
            End If

            ilen = sauthor.Length
            If ilen > 0 Then
                strArray(2) = sauthor.Substring(0, ilen - 1)
            Else
                strArray(2) = ""
            End If

            strArray(3) = lvi.SubItems(3).Text
            strArray(4) = lvi.SubItems(4).Text
            strArray(5) = lvi.SubItems(5).Text

            dres(i) = String.Join(vbTab, strArray)
        Next
        res = String.Join(vbCrLf, dres)

        Dim dat As New System.Windows.Forms.DataObject
        dat.SetData(res)
        ' Passing True keeps the text on the clipboard after the program exits.
        Clipboard.SetDataObject(dat, True)

    End Sub
End Class
