''' <summary>
''' Holds the module model code and the message texts in Chinese and English, both indexed by
''' info_Text, and prepares InitConfig.
''' </summary>
Module Initial_Value
    Public ModuleModel As Byte = 6      '模块型号代码（6及以上只有一组状态位）

    '信息文本的序号
    Public Enum info_Text
        应用程序已打开 = 0
        读取数据失败 = 1
        提示 = 2
        读取配置完成 = 3
        写入数据失败 = 4
        模块配置写入完成 = 5
        密码错误 = 6
        文件保存成功 = 7
        文件保存失败 = 8
    End Enum

    '汉语信息文本
    Public info_Text_C() As String = {"应用程序已打开！", "读取数据失败！", "提示", "读取配置完成！", "写入数据失败！", "模块配置写入完成！",
                                      "密码错误！", "文件保存成功！", "文件保存失败！"}
    '英文信息文本
    Public info_Text_E() As String = {"The application is already open!", "Failed to read data!", "Information", "Configuration read!",
                                      "Failed to write data!", "Module configuration written!", "Wrong password!", "File saved!",
                                      "Failed to save the file!"}

    '初始化模块的默认配置
    Public Sub IndataConfig_Init()
        ' ReDim without Preserve gives 23 zeroed elements, indices 0 to 22, one for each
        ' configuration parameter.
        ReDim InitConfig(22)
    End Sub
End Module
