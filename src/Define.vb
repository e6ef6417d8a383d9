''' <summary>
''' Holds the global state shared by the communication and polling routines. ReadWriteData puts each
''' decoded reply into InData, accumulates its checksum in CRCL/CRCH, and signals through Com_Hold
''' (exchange in progress), Tmr_Rxd_Flag (timeout), Com_Err and ComData_Err. The configuration lives
''' in three 23-word arrays: InitConfig as the starting values, IndataConfig as the copy that is
''' edited, written and saved, and ModConfig as what the module last reported. HGM501_Main reads the
''' ComCmd flags to decide which request to serve. fr is a hidden form whose Enabled property is
''' toggled as a refresh trigger; clicking it moves focus to the main form's tree view.
''' </summary>
Module Define
    Public IFWriteContrPassword As Boolean      '是否可写控制器密码
    Public TempContrPassword As String = "318"      '临时控制器密码
    Public InputPassword As Integer = -1        '用户输入的密码
    Public ModPassword As UShort                '从控制器读取的密码

    Public SoftwareNumber As String = Application.ProductVersion
    Public RunTimeH As UInt16
    Public RunTimeM As UInt16
    Public WithEvents fr As New Form                    '隐藏定位

    Public ProgressBar As ToolStripProgressBar = FrmMain.StateToolStripProgressBar '用于显示进度条

    Public ModAddr As Byte              'Modbus通讯地址
    Public ModName As String = "HGM401"         '型号
    Public LanguageSoft As Byte         '软件语言 0-简体中文 1-English 2-其他
    Public ComPort As String            'Modbus通讯使用的串口号
    Public OperatePW(1, 1) As String    '用户密码及管理员密码
    Public OperatePower As Byte     '操作者的权限

    Public Enum Language
        简体中文 = 0
        英文 = 1
        其它 = 2
    End Enum

    Public InitConfig() As UInt16       '保存未经修改的模块配置
    Public IndataConfig() As UInt16     '当前的模块配置
    Public ModConfig() As UInt16        '保存实际的模块配置
    Public RealTimeData() As UInt16     '模块的实时测量值
    Public BitData() As UInt16          '模块相关状态信息

    Public Tmr_Rxd_Flag As Boolean      '是否接收数据超时
    Public Com_Hold As Boolean          '串口缓冲区操作正在进行
    Public Com_Err As Boolean           '串口错误
    Public ComData_Err As Boolean       '接收到的数据无效
    Public COM As New System.IO.Ports.SerialPort    '串口
    Public CRCL As Byte                 '命令码低8位
    Public CRCH As Byte                 '命令码高8位
    Public USB_Com As Boolean           '是否使用USB进行通讯
    Public YzCode As Byte               'USB通讯时所采用的验证码
    Public InData() As UInt16           '接收到的数据
    Public ComCmd As Cmd                '调取的指令

    Public ReadWriteFlag As Boolean     '读取配置标志

    Public WorkNum As Byte              '循环执行的序号
    Public CancelFlag As Byte = 1       '标示是否中断下载程序 0-中断下载
    Public JZCSData() As UInt16         '校准参数读取值
    Public JZSJData() As UInt16         '校准数据写入值
    Public JZDataBuf() As UInt16        '校准时界面上显示的数值（避免用户不点提交按钮）
    Public JZCSFlag As Boolean = False  '标示设备校准参数是否已经已读取

    Public Sub Fr_Click(sender As Object, e As EventArgs) Handles fr.Click
        FrmMain.TreeView1.Focus()
    End Sub

    Public Structure Cmd                    '调取的指令
        Dim RConfig As Boolean          '是否读取配置
        Dim WConfig As Boolean          '是否写入配置
        Dim RemoteControl As Byte       '是否需要进行远程操作      0-此处没有指令需要操作，1-闭合发电机，开始工作

        Dim RData As Byte               '是否读取实时测量值
        Dim RModeConfig As Boolean
        Dim RLCDDisPlay As Boolean      '是否读取LCD显示指令
        Dim ClrEventLog As Boolean      '是否清除事件记录

        Dim ReadEventLog As Boolean     '读取事件记录
        Dim ReadJZData As Boolean       '是否读取校准参数
        Dim WriteJZData As UInt32       '需要写入的校准数据（高16位为通讯地址，低16位为起始地址）0-此处没有指令需要操作

    End Structure
End Module
