''' <summary>
''' Main window that hosts the pages and drives communication. On load it puts the three pages into
''' TreeView1, with each page form held in its node's Tag, then runs SysInit, selects the saved
''' module address, opens the port and starts the work. Toolbar buttons only raise ComCmd flags,
''' which HGM501_Main acts on during TmrWork ticks. Selecting a node hides the current page form fr
''' and embeds the chosen form into PanelPage, and closing the window saves the configuration.
''' </summary>
Public Class FrmMain
    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TreeView1.Nodes.Add("实时数据").Tag = frmWatch
        TreeView1.Nodes.Add("参数配置").Tag = frmConfig
        TreeView1.Nodes.Add("校准").Tag = frmJZ
        SysInit()
        ' The combo items are addresses counted from 1, so address 5 becomes index 4; setting the
        ' index fires SelectedIndexChanged, which writes the same value back into ModAddr.
        ModAddrToolStripComboBox.SelectedIndex = ModAddr - 1
        OpenCom()
        Works()
        ' Selecting the node fires AfterSelect, which embeds the 实时数据 page as the first page
        ' shown.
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
        ' Restarting only after HGM501_Main returns means the next interval is counted from the
        ' end of each cycle, not from its start.
        TmrWork.Start()
    End Sub

    '在主窗口中显示所选页面
    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Hiding the previous page first matters for frmConfig, because its VisibleChanged handler
        ' copies the box values back into IndataConfig.
        fr.Hide()
        fr = e.Node.Tag
        ' A Form must stop being top-level before it can be added as a child control of PanelPage.
        fr.TopLevel = False
        fr.FormBorderStyle = FormBorderStyle.None
        fr.Dock = DockStyle.Fill
        PanelPage.Controls.Add(fr)
        fr.Show()
    End Sub

    Private Sub RConfigToolStripButton_Click(sender As Object, e As EventArgs) Handles RConfigToolStripButton.Click
        ComCmd.RConfig = True
    End Sub

    Private Sub WConfigToolStripButton_Click(sender As Object, e As EventArgs) Handles WConfigToolStripButton.Click
        ComCmd.WConfig = True
    End Sub

    Private Sub SaveToolStripButton_Click(sender As Object, e As EventArgs) Handles SaveToolStripButton.Click
        Using Dialog As New SaveFileDialog With {.Filter = "*.hgm|*.hgm"}
            If Dialog.ShowDialog() = DialogResult.OK Then
                ' SaveFile's Boolean result chooses between the success text and the failure text.
                MsgBox(Info(If(SaveFile(Dialog.FileName), info_Text.文件保存成功, info_Text.文件保存失败)), vbInformation, Info(info_Text.提示))
            End If
        End Using
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        ' Clearing CancelFlag is what the running write checks;
        ' CancelStopsTheWriteAfterTheFirstRegister shows the write stopping after the register in
        ' progress.
        CancelFlag = 0
    End Sub
End Class
