<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SetMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.PayMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.KaisaiMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.PadDockMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeiMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.PatMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.DenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdzMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.PayGetMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.IpatMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripComboBox6 = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripComboBox7 = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripComboBox8 = New System.Windows.Forms.ToolStripComboBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CheckedListBox2 = New System.Windows.Forms.CheckedListBox()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetMenu, Me.PayMenu, Me.PatMenu, Me.DenMenu, Me.KaisaiMenu, Me.PadDockMenu, Me.SeiMenu, Me.OdzMenu, Me.PayGetMenu, Me.StopMenu, Me.IpatMenu})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.SetMenu.Text = "設定"
        Me.PayMenu.Text = "払戻表示"
        Me.PatMenu.Text = "PATファイル"
        Me.DenMenu.Text = "オッズビュア"
        Me.KaisaiMenu.Text = "開催情報"
        Me.PadDockMenu.Text = "パドック"
        Me.SeiMenu.Text = "成績取得"
        Me.OdzMenu.Text = "オッズ一覧"
        Me.PayGetMenu.Text = "払戻取得"
        Me.StopMenu.Text = "停止"
        Me.IpatMenu.Text = "IPATログイン"
        Me.PatMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {
            New System.Windows.Forms.ToolStripMenuItem("PAT95"), New System.Windows.Forms.ToolStripMenuItem("PAT98"),
            New System.Windows.Forms.ToolStripMenuItem("PAT50"), New System.Windows.Forms.ToolStripMenuItem("PAT60")})
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox6, Me.ToolStripComboBox7, Me.ToolStripComboBox8})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStripComboBox6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox6.Items.AddRange(New Object() {"パドック", "－", "成績", "－", "全て", "全オッズ", "複勝", "オッズのみ", "－", "発走前"})
        Me.ToolStripComboBox7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox7.Size = New System.Drawing.Size(50, 23)
        Me.ToolStripComboBox8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel4, Me.ToolStripStatusLabel5})
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'CheckedListBox2
        '
        Me.CheckedListBox2.CheckOnClick = True
        Me.CheckedListBox2.Dock = System.Windows.Forms.DockStyle.Left
        Me.CheckedListBox2.Name = "CheckedListBox2"
        Me.CheckedListBox2.Size = New System.Drawing.Size(170, 250)
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.Dock = System.Windows.Forms.DockStyle.Left
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(80, 250)
        Me.CheckedListBox1.Items.AddRange(New Object() {"全レース", "1R", "2R", "3R", "4R", "5R", "6R", "7R", "8R", "9R", "10R", "11R", "12R"})
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersWidth = 80
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(820, 330)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.CheckedListBox1)
        Me.Controls.Add(Me.CheckedListBox2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SetMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PayMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KaisaiMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PadDockMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeiMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PatMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DenMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OdzMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PayGetMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IpatMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripComboBox6 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripComboBox7 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripComboBox8 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CheckedListBox2 As System.Windows.Forms.CheckedListBox
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

End Class
