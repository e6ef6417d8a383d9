''' <summary>
''' Live data page whose Timer1, once enabled, redraws ListBox1 from RealTimeData, the BitData
''' status bits, the version and the running time, then disables itself, so each enable produces one
''' redraw.
''' </summary>
Public Class frmWatch
    '每次读取实时数据后显示
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim i As Integer
        ListBox1.BeginUpdate()
        ListBox1.Items.Clear()
        For i = 0 To UBound(RealTimeData)
            ListBox1.Items.Add("实时数据" & i & " = " & RealTimeData(i))
        Next
        For i = 0 To BitData.Length * 8 - 1
            ' i \ 8 picks the byte, so for example status bit 9 reads from BitData(1).
            ListBox1.Items.Add("状态位" & i & " = " & IIf(BitState(BitData(i \ 8), i), 1, 0))
        Next
        ' A value of 13 in RealTimeData(8) is shown as v1.3.
        ListBox1.Items.Add("模块软件版本 = v" & Format(RealTimeData(8) / 10, "0.0"))
        ListBox1.Items.Add("运行时间 = " & RunTimeH & ":" & Format(RunTimeM, "00"))
        ListBox1.EndUpdate()
        Timer1.Enabled = False
    End Sub
End Class
