''' <summary>
''' Configuration page whose 23 boxes mirror IndataConfig. An edit in a box writes straight into
''' IndataConfig. Becoming visible, or becoming enabled while ReadWriteFlag is True, loads
''' IndataConfig into the boxes. Becoming hidden or disabled copies the boxes back into
''' IndataConfig. AddBoxes is shared and also builds the calibration page.
''' </summary>
Public Class frmConfig
    Friend ReadOnly Boxes() As NumericUpDown    '参数0～22

    Public Sub New()
        InitializeComponent()
        ' This gives the labels 参数0 to 参数22, matching indices 0 to 22 of IndataConfig.
        Boxes = AddBoxes(TableLayoutPanel1, "参数", 23, AddressOf Box_ValueChanged)
    End Sub

    '在表格中加入Count个带名称的输入框（0～65535），数值改变时调用Changed
    Friend Shared Function AddBoxes(ByVal Table As TableLayoutPanel, ByVal Name As String, ByVal Count As Integer, ByVal Changed As EventHandler) As NumericUpDown()
        Dim Boxes(Count - 1) As NumericUpDown
        For i = 0 To Count - 1
            Table.Controls.Add(New Label With {.Text = Name & i, .AutoSize = True, .Anchor = AnchorStyles.Right})
            ' The minimum stays at the default 0, so each box covers the full unsigned 16-bit
            ' range.
            Boxes(i) = New NumericUpDown With {.Maximum = 65535}
            AddHandler Boxes(i).ValueChanged, Changed
            Table.Controls.Add(Boxes(i))
        Next
        Return Boxes
    End Function

    '用户的修改直接存入IndataConfig（模态窗口使本页的Enabled改变时，显示的仍是用户的修改）
    Private Sub Box_ValueChanged(sender As Object, e As EventArgs)
        ' IndexOf maps the sender back to its parameter, so the third box writes IndataConfig(2);
        ' this also fires when ShowConfig fills the boxes and only writes the same value back.
        IndataConfig(Array.IndexOf(Boxes, sender)) = sender.Value
    End Sub

    'HGM501_Main与SaveFile设置ReadWriteFlag后切换fr.Enabled：True时显示读取的配置，False时将界面上的数值存入IndataConfig
    Private Sub frmConfig_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        ShowConfig(ReadWriteFlag)
    End Sub

    '显示本页时显示IndataConfig，离开本页时保存用户的修改
    Private Sub frmConfig_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ShowConfig(Visible)
    End Sub

    Private Sub ShowConfig(ByVal Show As Boolean)
        For i = 0 To 22
            If Show Then
                ' Assigning Value raises Box_ValueChanged, which stores the identical value into
                ' IndataConfig again.
                Boxes(i).Value = IndataConfig(i)
            Else
                IndataConfig(i) = Boxes(i).Value
            End If
        Next
    End Sub
End Class
