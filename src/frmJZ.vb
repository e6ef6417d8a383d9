''' <summary>
''' Calibration page with 11 boxes. JZDataBuf holds the user's pending edits, where &amp;HFFFF means
''' no edit. Showing the page turns on ComCmd.ReadJZData and Timer1. Each tick, once JZCSFlag is
''' set, refreshes the unedited boxes from JZCSData. Clicking BtnWrite sets ComCmd.WriteJZData for
''' the state machine.
''' </summary>
Public Class frmJZ
    Friend ReadOnly Boxes() As NumericUpDown    '校准参数0～10
    Private Showing As Boolean                  '正在显示读取到的校准参数

    Public Sub New()
        InitializeComponent()
        Boxes = frmConfig.AddBoxes(TableLayoutPanel1, "校准参数", 11, AddressOf Box_ValueChanged)
        ' Starting every slot at &HFFFF lets the first read fill all 11 boxes.
        ReDim JZDataBuf(10)
        For i = 0 To 10
            JZDataBuf(i) = &HFFFF
        Next
    End Sub

    '显示本页时读取校准参数
    Private Sub frmJZ_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ComCmd.ReadJZData = Visible
        Timer1.Enabled = Visible
    End Sub

    '显示读取到的校准参数；用户未修改的数值（JZDataBuf为&HFFFF）随读取刷新，读回的数值与修改相同时修改完成
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If Not JZCSFlag Then Exit Sub
        ' While Showing is True, Box_ValueChanged does not record the refreshed values as user
        ' edits.
        Showing = True
        For i = 0 To 10
            ' For example, if box 0 is set to 999, JZDataBuf(0) holds 999 until a read returns
            ' 999; then it is cleared and the box follows reads again. A user value of 65535
            ' cannot be told apart from no edit.
            If JZDataBuf(i) = JZCSData(i) Then JZDataBuf(i) = &HFFFF
            ' Skipping the focused box keeps a value that is being typed from being overwritten.
            If JZDataBuf(i) = &HFFFF And Not Boxes(i).ContainsFocus Then Boxes(i).Value = JZCSData(i)
        Next
        Showing = False
        TableLayoutPanel1.Enabled = True
        BtnWrite.Enabled = True
    End Sub

    Private Sub Box_ValueChanged(sender As Object, e As EventArgs)
        If Not Showing Then JZDataBuf(Array.IndexOf(Boxes, sender)) = sender.Value
    End Sub

    '写入校准数据：高16位为通讯地址，低16位为起始地址
    Private Sub BtnWrite_Click(sender As Object, e As EventArgs) Handles BtnWrite.Click
        ' ModAddr 5 gives &H50000 Or &H1009, which is &H51009.
        ComCmd.WriteJZData = (CUInt(ModAddr) << 16) Or 4105
    End Sub
End Class
