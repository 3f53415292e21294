<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.mnuPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSelNon = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAllNon = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSepa1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAllDtm = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAllSiz = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAllLin = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAllCod = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSepa2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCancel = New System.Windows.Forms.ToolStripMenuItem
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.mnuPopup.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuPopup
        '
        Me.mnuPopup.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mnuPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSelNon, Me.mnuAllNon, Me.mnuSepa1, Me.mnuAllDtm, Me.mnuAllSiz, Me.mnuAllCod, Me.mnuAllLin, Me.mnuSepa2, Me.mnuCancel})
        Me.mnuPopup.Name = "mnuPopup"
        Me.mnuPopup.ShowImageMargin = False
        Me.mnuPopup.ShowItemToolTips = False
        Me.mnuPopup.Size = New System.Drawing.Size(382, 192)
        '
        'mnuSelNon
        '
        Me.mnuSelNon.Name = "mnuSelNon"
        Me.mnuSelNon.Size = New System.Drawing.Size(381, 22)
        Me.mnuSelNon.Text = "パス(属性無し)をコピー(選択File/Folder)"
        '
        'mnuAllNon
        '
        Me.mnuAllNon.Name = "mnuAllNon"
        Me.mnuAllNon.Size = New System.Drawing.Size(381, 22)
        Me.mnuAllNon.Text = "パス(属性無し)をコピー(SubFolderを含む全File/Folder)"
        '
        'mnuSepa1
        '
        Me.mnuSepa1.Name = "mnuSepa1"
        Me.mnuSepa1.Size = New System.Drawing.Size(378, 6)
        '
        'mnuAllDtm
        '
        Me.mnuAllDtm.Name = "mnuAllDtm"
        Me.mnuAllDtm.Size = New System.Drawing.Size(381, 22)
        Me.mnuAllDtm.Text = "パス(ファイル日時)をコピー(SubFolderを含む全File/Folder)"
        '
        'mnuAllSiz
        '
        Me.mnuAllSiz.Name = "mnuAllSiz"
        Me.mnuAllSiz.Size = New System.Drawing.Size(381, 22)
        Me.mnuAllSiz.Text = "パス(ファイルSIZE)をコピー(SubFolderを含む全File/Folder)"
        '
        'mnuAllLin
        '
        Me.mnuAllLin.Name = "mnuAllLin"
        Me.mnuAllLin.Size = New System.Drawing.Size(381, 22)
        Me.mnuAllLin.Text = "パス(ファイル行数)をコピー(SubFolderを含む全File/Folder)"
        '
        'mnuAllCod
        '
        Me.mnuAllCod.Name = "mnuAllCod"
        Me.mnuAllCod.Size = New System.Drawing.Size(381, 22)
        Me.mnuAllCod.Text = "パス(文字コード名)をコピー(SubFolderを含む全File/Folder)"
        '
        'mnuSepa2
        '
        Me.mnuSepa2.Name = "mnuSepa2"
        Me.mnuSepa2.Size = New System.Drawing.Size(378, 6)
        '
        'mnuCancel
        '
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.Size = New System.Drawing.Size(381, 22)
        Me.mnuCancel.Text = "キャンセル"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(115, 100)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.mnuPopup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSelNon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAllNon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAllDtm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSepa1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSepa2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents mnuAllCod As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAllSiz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAllLin As System.Windows.Forms.ToolStripMenuItem

End Class
