<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.FolderDlg = New System.Windows.Forms.FolderBrowserDialog
        Me.SelFolder = New System.Windows.Forms.Button
        Me.CurFolder = New System.Windows.Forms.Label
        Me.RegenFolder = New System.Windows.Forms.Button
        Me.DWGLB = New System.Windows.Forms.ListBox
        Me.DWGLV = New System.Windows.Forms.ListView
        Me.DwgProps = New DWGProps2009.DWGProps2009Control
        Me.ListCopy = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'SelFolder
        '
        Me.SelFolder.Location = New System.Drawing.Point(12, 12)
        Me.SelFolder.Name = "SelFolder"
        Me.SelFolder.Size = New System.Drawing.Size(30, 30)
        Me.SelFolder.TabIndex = 0
        Me.SelFolder.Text = "F"
        Me.SelFolder.UseVisualStyleBackColor = True
        '
        'CurFolder
        '
        Me.CurFolder.AutoSize = True
        Me.CurFolder.Location = New System.Drawing.Point(48, 21)
        Me.CurFolder.Name = "CurFolder"
        Me.CurFolder.Size = New System.Drawing.Size(11, 12)
        Me.CurFolder.TabIndex = 1
        Me.CurFolder.Text = "-"
        '
        'RegenFolder
        '
        Me.RegenFolder.Location = New System.Drawing.Point(402, 12)
        Me.RegenFolder.Name = "RegenFolder"
        Me.RegenFolder.Size = New System.Drawing.Size(30, 30)
        Me.RegenFolder.TabIndex = 2
        Me.RegenFolder.Text = "R"
        Me.RegenFolder.UseVisualStyleBackColor = True
        '
        'DWGLB
        '
        Me.DWGLB.FormattingEnabled = True
        Me.DWGLB.ItemHeight = 12
        Me.DWGLB.Location = New System.Drawing.Point(347, 222)
        Me.DWGLB.Name = "DWGLB"
        Me.DWGLB.Size = New System.Drawing.Size(49, 28)
        Me.DWGLB.TabIndex = 3
        Me.DWGLB.Visible = False
        '
        'DWGLV
        '
        Me.DWGLV.Location = New System.Drawing.Point(12, 46)
        Me.DWGLV.MultiSelect = False
        Me.DWGLV.Name = "DWGLV"
        Me.DWGLV.Size = New System.Drawing.Size(420, 170)
        Me.DWGLV.TabIndex = 4
        Me.DWGLV.UseCompatibleStateImageBehavior = False
        '
        'DwgProps
        '
        Me.DwgProps.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DwgProps.Location = New System.Drawing.Point(12, 222)
        Me.DwgProps.Name = "DwgProps"
        Me.DwgProps.Size = New System.Drawing.Size(420, 301)
        Me.DwgProps.TabIndex = 5
        '
        'ListCopy
        '
        Me.ListCopy.Location = New System.Drawing.Point(366, 12)
        Me.ListCopy.Name = "ListCopy"
        Me.ListCopy.Size = New System.Drawing.Size(30, 30)
        Me.ListCopy.TabIndex = 6
        Me.ListCopy.Text = "C"
        Me.ListCopy.UseVisualStyleBackColor = True
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 535)
        Me.Controls.Add(Me.ListCopy)
        Me.Controls.Add(Me.DwgProps)
        Me.Controls.Add(Me.DWGLV)
        Me.Controls.Add(Me.DWGLB)
        Me.Controls.Add(Me.RegenFolder)
        Me.Controls.Add(Me.CurFolder)
        Me.Controls.Add(Me.SelFolder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "図面一覧"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderDlg As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents SelFolder As System.Windows.Forms.Button
    Friend WithEvents CurFolder As System.Windows.Forms.Label
    Friend WithEvents RegenFolder As System.Windows.Forms.Button
    Friend WithEvents DWGLB As System.Windows.Forms.ListBox
    Friend WithEvents DWGLV As System.Windows.Forms.ListView
    Friend WithEvents DwgProps As DWGProps2009.DWGProps2009Control
    Friend WithEvents ListCopy As System.Windows.Forms.Button

End Class
