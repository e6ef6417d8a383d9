Imports System.IO.Ports

Module HGM501
    '------------------------------------------------------------------------------------------------------
    '初始化软件
    '------------------------------------------------------------------------------------------------------
    Public Sub Works()
        ' Prepares the shared arrays and communication defaults, then starts TmrWork. It allocates
        ' 23 configuration words (registers 4096 to 4118) and 27 real-time words. InitConfig must
        ' hold at most 23 entries once IndataConfig_Init returns, since it is copied over
        ' IndataConfig. USB mode is selected first; the 9600-baud serial settings apply only when
        ' USB_Com is False.
        ReDim IndataConfig(22)
        ReDim ModConfig(22)
        ' BitData gets two elements when ModuleModel is below 6, otherwise one.
        ReDim BitData(IIf(ModuleModel < 6, 1, 0))
        ReDim RealTimeData(26)
        IndataConfig_Init()
        InitConfig.CopyTo(IndataConfig, 0) '初始化配置信息
        InitModConfig()                             '初始化模块配置信息
        USB_Com = True
        COM.BaudRate = 9600
        COM.DataBits = 8
        COM.StopBits = StopBits.One
        FrmMain.TmrWork.Interval = 10      '设置定时器Modbus初值
        FrmMain.TmrWork.Enabled = True     '打开通讯定时器
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    'HGM501主程序
    Public Sub HGM501_Main()
        ' Advances a state machine one step per call through WorkNum. Step 1 resets request flags,
        ' 2 polls real-time values, 3 reads the configuration, 4 writes it, 5 reads calibration
        ' parameters and 6 writes calibration data; any other value returns to 1. Steps 3 to 6 act
        ' only when their ComCmd request is set. Failure paths set WorkNum so that the next
        ' increment lands on a chosen step.
        Dim i As Integer
        WorkNum += 1
        ' A pending calibration write jumps straight to step 6 on any call after step 1, ahead of
        ' the other steps.
        If ComCmd.WriteJZData > 0 And WorkNum > 1 Then WorkNum = 6
        Select Case WorkNum  '执行优先级 写配置>读配置>
            Case 1
                ' Step 1 clears RConfig and WConfig, so only a request set after this step is
                ' served in the same round.
                ComCmd.RConfig = False '读取配置
                ComCmd.WConfig = False '写入配置
                ComCmd.RData = 0 '读取实时测量值  0-此次不读取实时测量值，1-需要读取实时测量值
                ComCmd.RModeConfig = True
            Case 2 '主要用于实时数据传输
                '----------------------------------------------读实时测量值---------------------------------------
                If ReadWriteData(ModAddr, 3, 0, 11) = False Then
                    ' On any failed read WorkNum becomes 3, so the next increment lands on step 4
                    ' and the configuration read is skipped this round. frmWatch.Timer1 is enabled
                    ' on every path out of step 2.
                    WorkNum = 3
                    frmWatch.Timer1.Enabled = True
                    Exit Select
                Else
                    For i = 0 To 10
                        RealTimeData(i) = InData(i)
                    Next
                End If
                If ReadWriteData(ModAddr, 3, 11, 13) = False Then
                    WorkNum = 3
                    frmWatch.Timer1.Enabled = True
                    Exit Select
                Else
                    For i = 11 To 23
                        RealTimeData(i) = InData(i - 11)
                    Next
                End If
                If ReadWriteData(ModAddr, 3, 4101, 4) = False Then
                    WorkNum = 3
                    frmWatch.Timer1.Enabled = True
                    Exit Select
                Else
                    RealTimeData(26) = InData(0)
                    RealTimeData(24) = InData(2)
                    RealTimeData(25) = InData(3)
                End If

                ' Function 1 with an expected 6-byte reply yields one data byte, which
                ' ReadWriteData stores in InData(0) before it is copied into BitData.
                If ReadWriteData(ModAddr, 1, 0, 1, 6) = False Then
                    WorkNum = 3
                    frmWatch.Timer1.Enabled = True
                    Exit Select
                Else
                    InData.CopyTo(BitData, 0)
                End If
                If ReadWriteData(ModAddr, 3, 4119, 2) = False Then
                    WorkNum = 3
                    frmWatch.Timer1.Enabled = True
                    Exit Select
                Else
                    RunTimeH = InData(0)
                    RunTimeM = InData(1)
                End If

                frmWatch.Timer1.Enabled = True
            Case 3 '读取模块配置
                If ComCmd.RConfig Then
                    ' Step 3 reads all 23 configuration registers from 4096 into IndataConfig and
                    ' also copies them into ModConfig as the module's current state.
                    If ReadWriteData(ModAddr, 3, 4096, 23) = False Then
                        MsgBox(Info(Initial_Value.info_Text.读取数据失败), vbInformation, Info(Initial_Value.info_Text.提示))
                        ' A failed read sends the next call to step 1, which clears RConfig, so
                        ' the read is not repeated automatically.
                        WorkNum = 0
                        Exit Select
                    Else
                        For i = 0 To 22
                            IndataConfig(i) = InData(i)
                        Next
                        IndataConfig.CopyTo(ModConfig, 0) '将读取到的配置数据复制到模块配置数据数组中
                        ReadWriteFlag = True
                        fr.Enabled = False '临时增加一个替代Update
                        fr.Enabled = True
                        ComCmd.RConfig = False
                        MsgBox(Info(Initial_Value.info_Text.读取配置完成), vbInformation, Info(Initial_Value.info_Text.提示))
                    End If
                End If
            Case 4
                If ComCmd.WConfig Then '写入配置
                    ' Step 4 writes only after ReadModulePassword grants access. Both refusal
                    ' outcomes clear WConfig, so the request is dropped.
                    Select Case ReadModulePassword(ModAddr)
                        Case ReadPWResult.通讯失败
                            ComCmd.WConfig = False
                            MsgBox(Info(Initial_Value.info_Text.写入数据失败), vbInformation, Info(Initial_Value.info_Text.提示))
                        Case ReadPWResult.密码错误
                            ComCmd.WConfig = False
                            ProgressBar.Visible = False
                        Case ReadPWResult.密码正确
                            ReadWriteFlag = False
                            fr.Enabled = False '临时函数，用于解决窗体内的LCD控件刷新问题,实现窗体刷新
                            fr.Enabled = True
                            FrmMain.StateToolStripProgressBar.Value = 0  '显示写入时的进度条
                            FrmMain.StateToolStripProgressBar.Visible = True  '显示写入时的进度条
                            FrmMain.BtnCancel.Visible = True
                            If WriteConfig() Then
                                MsgBox(Info(Initial_Value.info_Text.模块配置写入完成), vbInformation, Info(Initial_Value.info_Text.提示))
                                ' ModConfig is refreshed from IndataConfig only when WriteConfig
                                ' reports completion.
                                IndataConfig.CopyTo(ModConfig, 0) '将读取到的配置数据复制到模块配置数据数组中
                            End If
                            ' CancelFlag goes back to 1 after every attempt, so a cancel does not
                            ' carry over to the next write.
                            CancelFlag = 1
                            ComCmd.WConfig = False
                    End Select
                End If
            Case 5
                If ComCmd.ReadJZData Then
                    ' Step 5 reads the 11 calibration registers 4105 to 4115 into JZCSData and
                    ' marks them read. On failure the next call goes to step 1.
                    If ReadWriteData(ModAddr, 3, 4105, 11) = False Then
                        WorkNum = 0
                    Else
                        ReDim JZCSData(10)
                        For i = 0 To 10
                            JZCSData(i) = InData(i)
                        Next
                        JZCSFlag = True '校准参数已读取
                    End If
                End If
            Case 6

                '用户点击写入按钮
                If ComCmd.WriteJZData <> 0 Then
                    '------------------------------ 写模块密码 -------------------------------
                    Select Case ReadModulePassword(ModAddr) '从模块读取密码
                        Case ReadPWResult.通讯失败 '读取模块密码失败
                            ComCmd.WriteJZData = 0 '结束写入流程
                            MsgBox(Info(Initial_Value.info_Text.写入数据失败), vbInformation, Info(Initial_Value.info_Text.提示))
                            ' Exit Sub leaves WorkNum at 6, so the following call moves to 7,
                            ' takes the Else branch and returns to step 1.
                            Exit Sub '退出函数等待下次写入
                        Case ReadPWResult.密码错误 '密码错误
                            ComCmd.WriteJZData = 0 '关闭写入标志
                            ProgressBar.Visible = False '隐藏进度条
                            Exit Sub  '不进行后续的写操作
                        Case ReadPWResult.密码正确 '密码正确，允许进行操作
                        Case Else
                            '未定义的情况
                    End Select
                    '------------------------------------------------------------------------------

                    For i = 0 To UBound(JZDataBuf)
                        ' Entries equal to &HFFFF are skipped. WriteJZData carries the station
                        ' address in its upper 16 bits and the first register in its lower 16. For
                        ' example, &H11009 writes JZDataBuf(2) to station 1, register 4107 (&H1009
                        ' + 2).
                        If JZDataBuf(i) <> &HFFFF Then
                            If ReadWriteData(ComCmd.WriteJZData >> 16, 6, (ComCmd.WriteJZData And &HFFFF) + i, JZDataBuf(i)) = False Then
                                WorkNum = 0
                                ComCmd.WriteJZData = 0
                                Exit Sub
                            End If
                        End If
                    Next
                    ' Clearing WriteJZData ends the priority jump at the top of this routine.
                    ComCmd.WriteJZData = 0 '写入标志复位
                End If

            Case Else
                WorkNum = 1
        End Select
    End Sub
End Module
