Public Class FrmMain
    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TreeView1.Nodes.Add("实时数据").Tag = frmWatch
        SysInit()
        ModAddrToolStripComboBox.SelectedIndex = ModAddr - 1
        OpenCom()
        Works()
        TreeView1.SelectedNode = TreeView1.Nodes(0)
    End Sub

    Private Sub FrmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveConfig()
    End Sub

    Private Sub ModAddrToolStripComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ModAddrToolStripComboBox.SelectedIndexChanged
        ModAddr = ModAddrToolStripComboBox.SelectedItem
    End Sub

    'ReadWriteData、MsgBox及密码窗口处理消息期间，状态机不能再次进入自身
    Private Sub TmrWork_Tick(sender As Object, e As EventArgs) Handles TmrWork.Tick
        TmrWork.Stop()
        HGM501_Main()
        TmrWork.Start()
    End Sub

    '在主窗口中显示所选页面
    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        fr.Hide()
        fr = e.Node.Tag
        fr.TopLevel = False
        fr.FormBorderStyle = FormBorderStyle.None
        fr.Dock = DockStyle.Fill
        PanelPage.Controls.Add(fr)
        fr.Show()
    End Sub
End Class
