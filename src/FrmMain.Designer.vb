<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ModAddrToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.ModAddrToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.RConfigToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.WConfigToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StateToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.PanelPage = New System.Windows.Forms.Panel()
        Me.TmrWork = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ModAddrToolStripLabel, Me.ModAddrToolStripComboBox, Me.RConfigToolStripButton, Me.WConfigToolStripButton, Me.SaveToolStripButton})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ModAddrToolStripLabel.Text = "通讯地址"
        Me.ModAddrToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ModAddrToolStripComboBox.Name = "ModAddrToolStripComboBox"
        Me.ModAddrToolStripComboBox.Size = New System.Drawing.Size(60, 25)
        Me.RConfigToolStripButton.Text = "读取配置"
        Me.WConfigToolStripButton.Text = "写入配置"
        Me.SaveToolStripButton.Text = "保存配置"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StateToolStripProgressBar})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StateToolStripProgressBar.Name = "StateToolStripProgressBar"
        Me.StateToolStripProgressBar.Size = New System.Drawing.Size(200, 16)
        Me.StateToolStripProgressBar.Visible = False
        '
        'BtnCancel
        '
        Me.BtnCancel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Text = "取消"
        Me.BtnCancel.Visible = False
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(140, 400)
        '
        'PanelPage
        '
        Me.PanelPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPage.Name = "PanelPage"
        '
        'FrmMain
        '
        Me.ClientSize = New System.Drawing.Size(760, 520)
        Me.Controls.Add(Me.PanelPage)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "FrmMain"
        Me.Text = "HGM501"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ModAddrToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ModAddrToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents RConfigToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents WConfigToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StateToolStripProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents PanelPage As System.Windows.Forms.Panel
    Friend WithEvents TmrWork As System.Windows.Forms.Timer
End Class
