Imports System.IO

Module Common

    '系统初始化函数
    Public Sub SysInit()
        ' Runs once at start-up. It stops a second running copy, fills the station-address list
        ' and loads the saved settings into the globals that ReadWriteData and the forms read.
        ' SaveConfig writes the same six values back.
        Dim ProcessName As String
        Dim ProcessCount As Integer
        Dim i As Short
        ProcessName = System.Diagnostics.Process.GetCurrentProcess.ProcessName '得到本程序的进程名字
        '判断程序是否已经打开:
        ProcessCount = System.Diagnostics.Process.GetProcessesByName(ProcessName).Length '得到本程序进程名的进程数量
        ' The running copy counts itself, so a count above 1 means another process with the same
        ' name exists. For example, with two copies open the count is 2 and this copy closes its
        ' main form.
        If ProcessCount > 1 Then
            MsgBox(Info(Initial_Value.info_Text.应用程序已打开), MsgBoxStyle.OkOnly)   '弹出消息框
            FrmMain.Close()   '退出程序
        End If
        ProcessName = vbNullString
        ProcessCount = 0
        i = 0
        '初始化通讯地址下拉列表框
        With FrmMain.ModAddrToolStripComboBox
            .BeginUpdate()
            ' Offers station addresses 1 through 254. BeginUpdate/EndUpdate stop the combo box
            ' from redrawing on each of the 254 adds.
            For i = 1 To 254
                .Items.Add(i)
            Next
            .EndUpdate()
        End With
        '读取软件配置
        ModAddr = My.Settings.ModAddr       'Modbus通讯地址
        LanguageSoft = My.Settings.Language '软件语言
        ComPort = My.Settings.ComPort       'Modbus通讯所使用的串口
        ' Only slots (0,0), (0,1) and (1,0) of OperatePW are loaded here and saved in SaveConfig.
        ' Row 0 holds the two user passwords and (1,0) the admin password.
        OperatePW(0, 0) = My.Settings.User1 '第一个用户密码
        OperatePW(0, 1) = My.Settings.User2 '第二个用户密码
        OperatePW(1, 0) = My.Settings.Admin 'Admin密码
    End Sub
    '保存软件配置
    Public Sub SaveConfig()
        'Modbus通讯地址
        My.Settings.ModAddr = ModAddr
        '软件语言
        My.Settings.Language = LanguageSoft
        'Modbus通讯所使用的串口
        My.Settings.ComPort = ComPort
        '第一个用户密码
        My.Settings.User1 = OperatePW(0, 0)
        '第二个用户密码
        My.Settings.User2 = OperatePW(0, 1)
        'Admin密码
        My.Settings.Admin = OperatePW(1, 0)
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' 保存文件
    ''' </summary>
    ''' <param name="FileName">保存文件使用的文件名</param>
    ''' <returns>是否成功保存文件</returns>
    ''' <remarks></remarks>
    Public Function SaveFile(ByVal FileName As String) As Boolean
        ' Writes the controller configuration as UTF-8 text to a file ending in .hgm, overwriting
        ' any existing file. It returns False for a wrong extension or on any exception, and True
        ' once every line is written.
        Dim fn As Integer
        Dim i As Integer = 0
        Try
            SaveFile = False
            ' Mid takes the last four characters and compares them case-insensitively. For
            ' example, "cfg.HGM" passes, while "x.hg" is shorter than five characters and is
            ' rejected before any file is opened.
            If Len(FileName) < 5 OrElse LCase(Mid(FileName, Len(FileName) - 3, 4)) <> ".hgm" Then
                Return SaveFile
            End If
            Using SW As New StreamWriter(FileName, False, System.Text.Encoding.UTF8)
                ' Clearing ReadWriteFlag and toggling fr.Enabled is the same refresh sequence
                ' HGM501_Main uses around configuration writes.
                ReadWriteFlag = False
                fr.Enabled = False
                fr.Enabled = True
                SW.WriteLine("File version = Ver" & SoftwareNumber)           '软件版本写入记录文件
                ' RealTimeData(8) holds the controller software version times ten, so a value of
                ' 13 is written as v1.3.
                SW.WriteLine("Module software = v" & Format(RealTimeData(8) / 10, "0.0")) '控制器软件版本写入记录文件
                SW.WriteLine("控制器型号 = " & ModName) '控制器型号
                ' Writes one line per IndataConfig entry, indexes 0 to 22, matching the 23
                ' registers HGM501_Main reads from 4096.
                For i = 0 To 22     '将配置数据写入记录文件
                    SW.WriteLine(" = " & IndataConfig(i))
                Next
            End Using  '关闭记录文件
            FileClose(fn)
            SaveFile = True
        Catch ex As Exception
            FileClose(fn)
            SaveFile = False
        End Try
    End Function
    '------------------------------------------------------------------------------------------------------
    '返回指定的信息文本
    '输入参数：
    '   需要获取的信息文本
    '------------------------------------------------------------------------------------------------------
#Region "返回指定的信息文本"
    ''' <summary>
    ''' Uses the Chinese text table only when LanguageSoft equals 简体中文. 英文, 其它 and any other value
    ''' get the English table.
    ''' </summary>
    Public Function Info(ByVal inftxt As Initial_Value.info_Text) As String
        If LanguageSoft = Language.简体中文 Then
            '获取汉语信息文本
            Info = Initial_Value.info_Text_C(inftxt)
        Else
            '获取英文信息文本
            Info = Initial_Value.info_Text_E(inftxt)
        End If
    End Function

#End Region

    '------------------------------------------------------------------------------------------------------
    '打开/关闭串口
    '返回参数：
    '   是否正常打开/关闭串口
    '------------------------------------------------------------------------------------------------------
#Region "打开/关闭串口"

    ''' <summary>
    ''' Closes the serial port if it is open and switches communication to USB, so later
    ''' ReadWriteData calls take the USB_HID branch. Clearing Com_Err lets ReadWriteData run again.
    ''' </summary>
    Public Function OpenCom() As Boolean
        On Error GoTo Err

        If COM.IsOpen Then
            COM.Close()
        End If
        USB_Com = True
        Com_Err = False
        Return True
Err:
        ' An error while closing shows its message and sets Com_Err. ReadWriteData then fails at
        ' once on every call until a later successful OpenCom clears the flag.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        Com_Err = True
        Return False
    End Function
#End Region
    '------------------------------------------------------------------------------------------------------
    '读取模块配置并返回是否读取成功
    '输入参数：
    '   Data1：    所存储读取配置信息的数组
    '   Addr: 需要读取的配置的起始地址
    '------------------------------------------------------------------------------------------------------
#Region "读取模块配置并返回是否读取成功"
    ''' <summary>
    ''' Reads as many holding registers as Data1 has elements, starting at Addr, using function 3 to
    ''' station ModAddr, and copies them in order into Data1. On a failed read Data1 is left as it
    ''' was and False is returned.
    ''' </summary>
    Public Function ReadModConfig(ByRef Data1() As UShort, ByVal Addr As UShort) As Boolean
        Dim TempData As UInt16
        Dim i As Int16
        ReadModConfig = False
        If ReadWriteData(ModAddr, 3, Addr, Data1.GetLongLength(0)) Then
            For Each TempData In InData
                Data1(i) = TempData
                i += 1
            Next
            ReadModConfig = True
        End If
    End Function

#End Region
    '------------------------------------------------------------------------------------------------------
    '向模块中写入配置信息
    '返回参数：
    '   是否写入成功
    '------------------------------------------------------------------------------------------------------
#Region "向模块中写入配置信息"

    ''' <summary>
    ''' Writes IndataConfig to registers 4096 and up, one at a time with function 6, advancing the
    ''' progress bar as it goes. It does nothing and returns False while another exchange holds the
    ''' port (Com_Hold).
    ''' </summary>
    Public Function WriteConfig() As Boolean
        Dim onecard As UInt16
        WriteConfig = False
        If Not Com_Hold Then
Retry:
            For onecard = 0 To 22
                ' Index 22 (register 4118) is the controller password. It is written only when
                ' IFWriteContrPassword is True and TempContrPassword is not empty; otherwise only
                ' the progress bar advances.
                If onecard = 22 And (Not IFWriteContrPassword Or TempContrPassword = "") Then '禁止写模块密码
                    FrmMain.StateToolStripProgressBar.Value = onecard * 100 / (IndataConfig.GetLongLength(0) - 1)
                    Continue For
                End If

                ' Indexes 9 to 16 (registers 4105 to 4112) are never written here.
                If onecard >= 9 And onecard <= 16 Then
                    Continue For
                End If

                ' Index 17 is written only when RealTimeData(8) shows controller software 1.3 or
                ' later (a value of 13 or more).
                If RealTimeData(8) < 13 And onecard = 17 Then
                    Continue For
                End If

                ' The register value travels in the DataLeng argument, which function 6 sends in
                ' the frame's last two data bytes. In USB mode ReadWriteData replaces the station
                ' address 0 with the next YzCode.
                If Not ReadWriteData(0, 6, 4096 + onecard, IndataConfig(onecard)) Then
                    Select Case MsgBox(Info(Initial_Value.info_Text.写入数据失败), MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question)
                        Case MsgBoxResult.Retry
                            ' onecard is unsigned, so Retry steps it back by one and lets Next
                            ' repeat the same index. At index 0 it jumps to Retry instead,
                            ' restarting the loop from 0.
                            If onecard > 0 Then
                                onecard -= 1
                            Else
                                GoTo Retry
                            End If
                        Case Else
                            Exit For
                    End Select
                Else
                    ' A CancelFlag of 0 means cancel. It is checked after each successful write,
                    ' so cancelling stops before the next register and returns False.
                    If CancelFlag = 0 Then
                        WriteConfig = False
                        FrmMain.StateToolStripProgressBar.Visible = False  '隐藏写入时的进度条
                        FrmMain.BtnCancel.Visible = False
                        Exit Function
                    End If
                End If
                ' Progress is onecard*100/22 because IndataConfig has 23 entries; for example,
                ' index 11 shows 50 and index 22 shows 100.
                FrmMain.StateToolStripProgressBar.Value = onecard * 100 / (IndataConfig.GetLongLength(0) - 1)
            Next
            ' Only a run that reached index 22, written or skipped, leaves the bar at 100.
            ' Choosing Cancel in the failure dialog leaves the loop earlier, and the result stays
            ' False.
            If FrmMain.StateToolStripProgressBar.Value = 100 Then
                WriteConfig = True
            End If
            FrmMain.StateToolStripProgressBar.Visible = False  '隐藏写入时的进度条
            FrmMain.BtnCancel.Visible = False
        Else
            Exit Function
        End If
    End Function
#End Region
    '------------------------------------------------------------------------------------------------------
    '读取模块密码并判断是否允许对模块进行操作
    '输入参数：
    '   Addr：模块的通讯地址
    '返回参数：
    '   是否允许对模块进行操作
    '------------------------------------------------------------------------------------------------------
#Region "读取模块密码并判断是否允许对模块进行操作"
    ''' <summary>
    ''' Reads five registers from 4114 and takes the fifth (register 4118, the same register as
    ''' IndataConfig(22)) as the controller password. A match with InputPassword grants access at
    ''' once; otherwise the InPW dialog decides. A confirmed dialog copies ModPassword into
    ''' InputPassword, so later checks against the same password skip the prompt.
    ''' </summary>
    Public Function ReadModulePassword(ByVal Addr As Byte) As ReadPWResult
        If ReadWriteData(Addr, 3, 4114, 5) = False Then     '读取控制器密码
            Return ReadPWResult.通讯失败   '通讯失败
        End If
        ModPassword = InData(4)
        ' InputPassword starts at -1, which no unsigned password can equal, so the first check
        ' after start always shows the dialog.
        If ModPassword <> InputPassword Then                '控制器密码与输入的密码不符
            Using PwForm As New InPW                    '显示输入密码窗口
                If PwForm.ShowDialog = System.Windows.Forms.DialogResult.OK Then       '密码输入正确
                    InputPassword = ModPassword
                    Return ReadPWResult.密码正确
                Else                                    '密码输入不正确
                    Return ReadPWResult.密码错误
                End If
            End Using
        Else
            Return ReadPWResult.密码正确
        End If
    End Function

#End Region
    '------------------------------------------------------------------------------------------------------------------------------
    '-ReadWriteData(byte Addr,Byte FunNum,Ushort StartAddr,Ushort DataLeng,Ushort ByteNum = 0)-
    '输入参数：
    '   Addr：              需要读取控制器的通讯地址
    '   FunNum：            执行的Modbus指令
    '   StartAddr：         需要读取控制器的存储数据起始地址
    '   DataLeng：          需要读取或写入的数据长度，如果要发送的数据超过16位将自动分包发送，不能与ByteNum同时为0
    '   ByteNum：           预期返回的帧长度（可由控制器返回的数据帧的第三位确定，也可由用户确定），如果不传值或传0都表示不由用户确定，则不能与DataLeng同时为0
    '返回参数：
    '   读取（写入）数据是否成功
    '------------------------------------------------------------------------------------------------------------------------------
#Region "双向对话运行函数"
    '返回参数：
    '   Addr：              （仅用在双向对话）
    Public Function ReadWriteData(ByVal Addr As Byte, ByVal FunNum As Byte, ByVal StartAddr As UShort, ByVal DataLeng As UShort, Optional ByVal ByteNum As UInt16 = 0) As Boolean
        ' Performs a Modbus request/response over USB HID or the serial port and decodes the
        ' 16-bit values into InData. Com_Hold stays set while it runs. A request is retried on a
        ' bad or missing reply, and large function 3 reads are split into several requests. The
        ' normal end and the error jumps all pass through Err, which sets ComData_Err and releases
        ' Com_Hold.
        Dim i As UShort                         '计数器
        Dim TempData As UShort                  '本次发送数据相对于起始地址的偏移
        Dim TempDataLeng As UShort              '返回帧中有效数据的长度
        Dim OneLeng As UShort                   '一次发送的数据长度
        Dim SendLeng As UShort                  '本次指令的数据长度
        Dim RetryNum As Byte                    '若不确定返回数据长度，最在重复发送指令的次数
        Dim ComData() As Byte                   '发送到串口的数据
        Dim DataStart As Byte                   '从串口数组的第几位开始为有效数据
        Dim DataLengTemp As UShort              '用于计数时指示DataLeng的数值
        Dim DataFail As Boolean

        TempData = 0
        TempDataLeng = 0
        RetryNum = 5
        DataStart = 3
        DataLengTemp = 0

        On Error GoTo Err
        Com_Hold = True
        ' InData is sized to DataLeng so each chunk of a split read lands at its offset TempData.
        ' For function 6, DataLeng is the value being written, and the array is resized again
        ' below.
        ReDim InData(DataLeng - 1)
Retry_0:
        ' Retry_0 is re-entered for each chunk, so in USB mode every request carries a fresh
        ' YzCode in place of the station address.
        If USB_Com Then
            OneLeng = 93
            ' YzCode cycles from 1 to 255: after &HFF it restarts at 0 and is then incremented to
            ' 1.
            If YzCode = &HFF Then
                YzCode = 0
            End If
            YzCode += 1
            Addr = YzCode
        Else
            OneLeng = 120
        End If
        '数据长度较大时将会分多次发送数据（若使用USB则每次使用93个数据，若使用串口通讯则每次120个数据）
        If (DataLeng) > OneLeng And FunNum = 3 Then
            SendLeng = OneLeng
        Else
            SendLeng = DataLeng
        End If
        '发送指令并接收返回数据，失败时重发
        Do
            ReadWriteData = False
            If Com_Err Then          '串口错误
                GoTo Err
            End If
            '发送指令
            If ByteNum = 0 Then
                If FunNum = 3 Then  '若为读取保持寄存器数据
                    '指令返回信息的长度依次为：地址位、功能码位、有效数据位0（返回数据字节数）、有效数据位1（实际数据）、2个检查位，即每2字节实际数据需要有5位的数据长度
                    '依次为：Addr FunNum 字节数  数据  检查码0 检查码1
                    ByteNum = SendLeng * 2 + 5
                    ' A function 3 reply holds the address, function, byte count, two bytes per
                    ' register and two CRC bytes. For example, 11 registers give 11*2+5 = 27
                    ' bytes, with data starting at offset 3.
                    TempDataLeng = ByteNum - 5      '设置有效数据的长度
                    DataStart = 3           '有效数据的起始位置不包括地址位、功能码位、返回数据字节数
                ElseIf FunNum = 5 Then   '若为写入线圈数据
                    ' Functions 5 and 6 expect an 8-byte reply, from which two data bytes are
                    ' decoded into InData(0).
                    ByteNum = 8
                    TempDataLeng = ByteNum - 6
                    DataStart = 4
                    ReDim InData(TempDataLeng - 1)                 '设置保存写入数据的数组大小
                ElseIf FunNum = 6 Then   '若为写入保持寄存器数据
                    ByteNum = 8
                    TempDataLeng = ByteNum - 6
                    DataStart = 3
                    ReDim InData(TempDataLeng - 1)                 '设置保存写入数据的数组大小
                End If
            Else
                ' With a caller-supplied ByteNum, the payload is the frame minus 5 overhead bytes
                ' (minus 4 for function 12). For example, HGM501_Main's coil read passes 6,
                ' leaving one data byte at offset 3.
                If FunNum = 12 Then   '若为返回通讯信息则不返回检查码
                    TempDataLeng = ByteNum - 4
                    DataStart = 2
                Else
                    TempDataLeng = ByteNum - 5
                    DataStart = 3
                End If
            End If
            ' The request is always 8 bytes: address, function, start register high/low, count (or
            ' the value, for functions 5 and 6) high/low, then the CRC.
            ReDim ComData(7)                '设置向串口发送的数据组数
            ComData(0) = Addr               '通讯地址
            ComData(1) = FunNum             '功能码
            ComData(2) = (StartAddr + TempData) >> 8     '数据起始地址的高位
            ComData(3) = (StartAddr + TempData) And &HFFS    '数据起始地址的低位
            ComData(4) = SendLeng >> 8   '数据长度的高位
            ComData(5) = SendLeng And &HFFS  '数据长度的低位
            ' CRCH and CRCL are reset to &HFF before each frame because Calc_CRC accumulates into
            ' these globals. The low CRC byte is sent first.
            CRCH = &HFF     '0xFF
            CRCL = &HFF     '0xFF
            Calc_CRC(ComData(0))
            Calc_CRC(ComData(1))
            Calc_CRC(ComData(2))
            Calc_CRC(ComData(3))
            Calc_CRC(ComData(4))
            Calc_CRC(ComData(5))
            ComData(6) = CRCL               '检查码低位
            ComData(7) = CRCH               '检查码高位
            If USB_Com Then
                '发送数据(ComData是缓冲区地址)
                If USB_HID.WriteReport(ComData) = 0 Then
                    Threading.Thread.Sleep(100)
                    If USB_HID.WriteReport(ComData) = 0 Then
                        Threading.Thread.Sleep(100)
                        If USB_HID.WriteReport(ComData) = 0 Then
                            GoTo Err
                        End If
                    End If
                End If
            Else
                COM.WriteTimeout = 1000
                COM.ReadTimeout = 1000
                ' Both buffers are emptied first so leftover bytes from an earlier exchange are
                ' not read as this reply.
                COM.DiscardOutBuffer()
                COM.DiscardInBuffer()
                COM.Write(ComData, 0, 8)    '发出指令
            End If
            If ByteNum = 0 Then '不接收数据
                Exit Function
            End If


            '接收数据设置
            ReDim ComData(ByteNum - 1)  '设置接收缓冲区的大小
            ' Tmr_Rxd_Tick sets Tmr_Rxd_Flag after 2000 ms. The wait loops call
            ' Application.DoEvents so that the tick can be delivered while they poll.
            Tmr_Rxd_Flag = False
            Tmr_Rxd.Interval = 2000 '计时器初值（单位：毫秒）
            Tmr_Rxd.Enabled = True

            If USB_Com Then
                While Not Tmr_Rxd_Flag
                    If USB_HID.ReadReport(ComData) Then
                        Exit While
                    End If
                    Application.DoEvents()
                End While
                Tmr_Rxd.Enabled = False
            Else
                While 1
                    ' The wait ends only when exactly ByteNum bytes are buffered or the timer has
                    ' fired.
                    If COM.BytesToRead = ByteNum Then           '串口缓冲区已经接收完所需的数据
                        Exit While
                    End If
                    Application.DoEvents()
                    If Tmr_Rxd_Flag Then                        '数据接收超时
                        Exit While
                    End If
                End While
                Tmr_Rxd.Enabled = False
                COM.Read(ComData, 0, ByteNum)                       '串口缓冲区已经接收完所需的数据
                COM.DiscardInBuffer()
            End If

            '求取返回数据的检查码
            CRCH = &HFF     '0xFF
            CRCL = &HFF     '0xFF
            ' The CRC is recomputed over every byte except the last two, which are then compared
            ' against it, low byte first.
            For i = 0 To ByteNum - 3
                Calc_CRC(ComData(i))
                Application.DoEvents()
            Next

            If ComData(ByteNum - 2) = CRCL And ComData(ByteNum - 1) = CRCH Then     '核对检查码
                ' Each register is rebuilt big-endian from two bytes; for example, &H01 and &H2C
                ' give 300. With a single data byte (TempDataLeng 1), that byte alone is stored.
                For i = 0 To TempDataLeng - 1 Step 2
                    InData(DataLengTemp + i \ 2 + TempData) = ComData(i + DataStart)
                    If TempDataLeng > 1 Then
                        InData(DataLengTemp + i \ 2 + TempData) = (InData(DataLengTemp + i \ 2 + TempData) << 8) + ComData(i + DataStart + 1)
                    End If
                Next
                ReadWriteData = True   '接收到的数据为有效数据
            Else '重发指令
                DataFail = True
            End If

            If ReadWriteData Then
                Exit Do
            Else
                ' Each failed check counts RetryNum down from 5, so a request gets at most five
                ' attempts before the loop ends with False.
                RetryNum -= 1
            End If
        Loop While RetryNum > 0

        ' After a successful chunk, the remaining count shrinks by OneLeng. ByteNum is cleared so
        ' the next chunk's reply length is recomputed from its own SendLeng.
        If ReadWriteData And DataLeng > OneLeng And FunNum <> 1 And FunNum <> 5 And FunNum <> 6 Then
            TempData += OneLeng                           '修改数据的起始地址
            DataLeng -= OneLeng                           '修改剩余的数据个数
            ByteNum = 0
            GoTo Retry_0
        End If
Err:
        ' Reached after errors and after the last successful chunk. Releasing Com_Hold here lets
        ' WriteConfig start again.
        If Not ReadWriteData Then    '读写数据失败
            ComData_Err = True
        Else
            ComData_Err = False
        End If
        Com_Hold = False
    End Function
#End Region

    '------------------------------------------------------------------------------------------------------
    '计算Modbus通讯的检查码
    '输入参数：
    '   Va： 输入数据
    '------------------------------------------------------------------------------------------------------
#Region "计算Modbus通讯的检查码"
    ''' <summary>
    ''' Updates the running Modbus CRC-16 held in CRCH:CRCL with one byte. The byte is XORed into
    ''' the low half. Then, for each of 8 bits, the 16-bit value is shifted right and, if the bit
    ''' shifted out was 1, XORed with &amp;HA001 (&amp;HA0 into the high byte, &amp;H01 into the low
    ''' byte).
    ''' </summary>
    Public Sub Calc_CRC(ByVal Va As Byte)
        Dim i As Integer
        CRCL = (CRCL Xor Va)
        For i = 0 To 7
            If (CRCL And &H1) = 1 Then
                ShiftR(CRCH, CRCL)
                CRCH = (CRCH Xor &HA0)
                CRCL = CRCL Xor &H1
            Else
                ShiftR(CRCH, CRCL)
            End If
        Next
    End Sub

#End Region
    '将16位字右移一位
    Public Sub ShiftR(ByRef VH As Byte, ByRef VL As Byte)
        ' Treats VH:VL as one 16-bit value and shifts it right by one. VH's lowest bit moves into
        ' VL's top bit; for example, &H01:&H00 becomes &H00:&H80.
        VL = VL \ 2
        If (VH And &H1) = 1 Then
            VL = VL Or &H80
        End If
        VH = VH \ 2
    End Sub

#Region "定时器用于判断接收数据超时"
    ''' <summary>
    ''' Receive timeout for ReadWriteData. It is a Tick-based forms timer, so it fires only while
    ''' messages are being pumped, such as through DoEvents.
    ''' </summary>
    Public WithEvents Tmr_Rxd As New Timer

    Public Sub Tmr_Rxd_Tick(sender As Object, e As EventArgs) Handles Tmr_Rxd.Tick
        Tmr_Rxd_Flag = True
        ' Disabling on the first tick makes the timeout fire once; ReadWriteData re-enables it for
        ' each wait.
        Tmr_Rxd.Enabled = False

    End Sub

#End Region


    Public Enum ReadPWResult
        通讯失败 = 0
        密码正确 = 1
        密码错误 = 2
    End Enum


    '将一个小于4294967295的无符号数值转换为带符号的数值（如4294967295 将变为-1）
    Public Function Cint32(ByVal Data As UInt32) As Integer
        ' Reinterprets a 32-bit unsigned value as two's complement. For example, 4294967295 gives
        ' 4294967295 - 4294967296 = -1, while 2147483647 is returned unchanged.
        If Data >= 2147483648.0 Then
            Cint32 = Data - 4294967296.0
        Else
            Cint32 = Data
        End If
    End Function

    '将一个小于65535的无符号数值转换为带符号的数值（如65535 将变为-1）
    Public Function Cint16(ByVal Data As UInt16) As Int16
        ' Values of 32768 and above map to negatives; for example, 65535 gives -1 and 32768 gives
        ' -32768.
        If Data >= 32768 Then
            Cint16 = Data - 65536
        Else
            Cint16 = Data
        End If
    End Function

    '将一个带符号的数值转换为不带符号的数值（如-32768 将变为32768）
    Public Function Cuint16(ByVal Data As Int16) As UInt16
        ' Reverses Cint16; for example, -1 gives 65535 and -32768 gives 32768.
        If Data < 0 Then
            Cuint16 = 65536 + Data
        Else
            Cuint16 = Data
        End If
    End Function

    Public Function Calc_Current(ByVal Data As UInt16) As String
        ' The value is in hundredths and is shown with fewer decimals as it grows: 999 gives 9.99,
        ' 1234 gives 12.3, and 10000 or more shows no decimals.
        If Data < 1000 Then
            Calc_Current = Format(Data / 100, "0.00")
        ElseIf Data < 10000 Then
            Calc_Current = Format(Data / 100, "0.0")
        ElseIf Data < 100000 Then
            Calc_Current = Format(Data / 100, "0.")
        End If
    End Function


    '初始化模块配置数组
    Public Sub InitModConfig()
        Dim i As Int16
        ' Sets every entry to &HFFFF until HGM501_Main copies the configuration read from the
        ' module over it.
        For i = 0 To UBound(ModConfig)
            ModConfig(i) = &HFFFF
        Next
    End Sub
    '将二进制位的内容转化为指定的bit数据
    Public Function BitState(ByVal Data As UInt16, ByVal D As UInt16) As Boolean
        ' Only D Mod 8 is used, so D = 10 tests bit 2. For example, Data = 5 (binary 101) with D =
        ' 2 returns True.
        BitState = (Data >> (D Mod 8) And &H1) = 1
    End Function

    '将一个带符号的数值转换为带符号的小数（如-10612 将变为-106.12）
    Public Function Calc_Point(ByVal Data As UInt16) As String
        ' Data is read as signed 16-bit hundredths. For example, 54924 is -10612, whose magnitude
        ' exceeds 9999, so the integer quotient -106 is returned; 65000 is -536 and gives -5.36.
        If Math.Abs(CInt(Cint16(Data))) <= 999 Then
            Calc_Point = Format((Cint16(Data) / 100), "0.00")
        ElseIf Math.Abs(CInt(Cint16(Data))) <= 9999 Then
            Calc_Point = Format((Cint16(Data) / 100), "0.0")
        ElseIf Math.Abs(CInt(Cint16(Data))) <= 99999 Then
            Calc_Point = Cint16(Data) \ 100
        Else
            Calc_Point = "--"
        End If
    End Function
End Module
