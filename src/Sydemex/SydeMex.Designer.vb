Namespace SydeMex
Partial Class SydeMex
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドして、コンポーネント一覧をクリーンアップします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lsvKey As System.Windows.Forms.ListView
    Friend WithEvents lbaProcess As System.Windows.Forms.Label
    Friend WithEvents nmuGenCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbaGenNo As System.Windows.Forms.Label
    Friend WithEvents btnExcute As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents rbtFigure18 As System.Windows.Forms.RadioButton
    Friend WithEvents grbTool As System.Windows.Forms.GroupBox
    Friend WithEvents rbtTool3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtTool2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtTool1 As System.Windows.Forms.RadioButton
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents pgb1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pib1 As System.Windows.Forms.PictureBox
    Friend WithEvents labID As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents labComment As System.Windows.Forms.Label

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないで下さい。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {""}, -1, System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte)))
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SydeMex))
        Me.btnExcute = New System.Windows.Forms.Button
        Me.lbaGenNo = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.rbtFigure18 = New System.Windows.Forms.RadioButton
        Me.grbTool = New System.Windows.Forms.GroupBox
        Me.rbtTool1 = New System.Windows.Forms.RadioButton
        Me.rbtTool2 = New System.Windows.Forms.RadioButton
        Me.rbtTool3 = New System.Windows.Forms.RadioButton
        Me.pgb1 = New System.Windows.Forms.ProgressBar
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pib1 = New System.Windows.Forms.PictureBox
        Me.labID = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.labComment = New System.Windows.Forms.Label
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.lsvKey = New System.Windows.Forms.ListView
        Me.lbaProcess = New System.Windows.Forms.Label
        Me.nmuGenCount = New System.Windows.Forms.NumericUpDown
        Me.grbTool.SuspendLayout()
        CType(Me.pib1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmuGenCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnExcute
        '
        Me.btnExcute.Location = New System.Drawing.Point(384, 13)
        Me.btnExcute.Name = "btnExcute"
        Me.btnExcute.Size = New System.Drawing.Size(120, 20)
        Me.btnExcute.TabIndex = 3
        Me.btnExcute.Text = "実行"
        '
        'lbaGenNo
        '
        Me.lbaGenNo.Location = New System.Drawing.Point(233, 40)
        Me.lbaGenNo.Name = "lbaGenNo"
        Me.lbaGenNo.Size = New System.Drawing.Size(50, 14)
        Me.lbaGenNo.TabIndex = 5
        Me.lbaGenNo.Text = "発生数："
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem3})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2})
        Me.MenuItem1.Text = "ファイル（&F) "
        '
        'MenuItem2
        '
        Me.MenuItem2.Enabled = False
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "名前を付けて保存(&A)"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem4})
        Me.MenuItem3.Text = "ヘルプ（&H)"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 0
        Me.MenuItem4.Text = "バージョン(&A)"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.FileName = "doc1"
        '
        'rbtFigure18
        '
        Me.rbtFigure18.Location = New System.Drawing.Point(233, 16)
        Me.rbtFigure18.Name = "rbtFigure18"
        Me.rbtFigure18.Size = New System.Drawing.Size(48, 16)
        Me.rbtFigure18.TabIndex = 3
        Me.rbtFigure18.Text = "18桁"
        '
        'grbTool
        '
        Me.grbTool.Controls.Add(Me.rbtTool1)
        Me.grbTool.Controls.Add(Me.rbtTool2)
        Me.grbTool.Controls.Add(Me.rbtTool3)
        Me.grbTool.Location = New System.Drawing.Point(8, 8)
        Me.grbTool.Name = "grbTool"
        Me.grbTool.Size = New System.Drawing.Size(212, 48)
        Me.grbTool.TabIndex = 1
        Me.grbTool.TabStop = False
        Me.grbTool.Text = "TOOL"
        '
        'rbtTool1
        '
        Me.rbtTool1.Checked = True
        Me.rbtTool1.Location = New System.Drawing.Point(20, 20)
        Me.rbtTool1.Name = "rbtTool1"
        Me.rbtTool1.Size = New System.Drawing.Size(56, 16)
        Me.rbtTool1.TabIndex = 2
        Me.rbtTool1.TabStop = True
        Me.rbtTool1.Text = "VC++"
        '
        'rbtTool2
        '
        Me.rbtTool2.Location = New System.Drawing.Point(78, 20)
        Me.rbtTool2.Name = "rbtTool2"
        Me.rbtTool2.Size = New System.Drawing.Size(64, 16)
        Me.rbtTool2.TabIndex = 3
        Me.rbtTool2.Text = "VB.NET"
        '
        'rbtTool3
        '
        Me.rbtTool3.Location = New System.Drawing.Point(152, 20)
        Me.rbtTool3.Name = "rbtTool3"
        Me.rbtTool3.Size = New System.Drawing.Size(48, 16)
        Me.rbtTool3.TabIndex = 4
        Me.rbtTool3.Text = "VB6"
        '
        'pgb1
        '
        Me.pgb1.Location = New System.Drawing.Point(8, 440)
        Me.pgb1.Name = "pgb1"
        Me.pgb1.Size = New System.Drawing.Size(484, 9)
        Me.pgb1.TabIndex = 10
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(384, 36)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(120, 20)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "キャンセル"
        '
        'pib1
        '
        Me.pib1.BackColor = System.Drawing.SystemColors.Control
        Me.pib1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pib1.Location = New System.Drawing.Point(494, 441)
        Me.pib1.Name = "pib1"
        Me.pib1.Size = New System.Drawing.Size(10, 8)
        Me.pib1.TabIndex = 12
        Me.pib1.TabStop = False
        '
        'labID
        '
        Me.labID.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labID.Location = New System.Drawing.Point(8, 88)
        Me.labID.Name = "labID"
        Me.labID.Size = New System.Drawing.Size(152, 346)
        Me.labID.TabIndex = 17
        Me.labID.Text = "ID:"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(80, 64)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(424, 19)
        Me.TextBox1.TabIndex = 9
        '
        'labComment
        '
        Me.labComment.Location = New System.Drawing.Point(8, 64)
        Me.labComment.Name = "labComment"
        Me.labComment.Size = New System.Drawing.Size(72, 19)
        Me.labComment.TabIndex = 19
        Me.labComment.Tag = ""
        Me.labComment.Text = "COMMENT:"
        Me.labComment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "No."
        '
        'lsvKey
        '
        Me.lsvKey.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lsvKey.FullRowSelect = True
        Me.lsvKey.GridLines = True
        Me.lsvKey.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.lsvKey.Location = New System.Drawing.Point(160, 88)
        Me.lsvKey.Name = "lsvKey"
        Me.lsvKey.Size = New System.Drawing.Size(344, 346)
        Me.lsvKey.TabIndex = 10
        Me.lsvKey.TabStop = False
        Me.lsvKey.UseCompatibleStateImageBehavior = False
        Me.lsvKey.View = System.Windows.Forms.View.List
        '
        'lbaProcess
        '
        Me.lbaProcess.Location = New System.Drawing.Point(361, 456)
        Me.lbaProcess.Name = "lbaProcess"
        Me.lbaProcess.Size = New System.Drawing.Size(143, 12)
        Me.lbaProcess.TabIndex = 21
        Me.lbaProcess.Text = "Processed time : 00:00:000"
        Me.lbaProcess.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'nmuGenCount
        '
        Me.nmuGenCount.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.nmuGenCount.Location = New System.Drawing.Point(283, 37)
        Me.nmuGenCount.Name = "nmuGenCount"
        Me.nmuGenCount.ReadOnly = True
        Me.nmuGenCount.Size = New System.Drawing.Size(83, 19)
        Me.nmuGenCount.TabIndex = 2
        '
        'SydeMex
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(514, 471)
        Me.Controls.Add(Me.nmuGenCount)
        Me.Controls.Add(Me.lbaProcess)
        Me.Controls.Add(Me.labComment)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.labID)
        Me.Controls.Add(Me.pib1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pgb1)
        Me.Controls.Add(Me.grbTool)
        Me.Controls.Add(Me.rbtFigure18)
        Me.Controls.Add(Me.lbaGenNo)
        Me.Controls.Add(Me.btnExcute)
        Me.Controls.Add(Me.lsvKey)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "SydeMex"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SydeMex"
        Me.grbTool.ResumeLayout(False)
        CType(Me.pib1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmuGenCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
