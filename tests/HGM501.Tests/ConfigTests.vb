''' <summary>
''' Tests the configuration page against the 23 module registers from 4096. Reading must fill
''' IndataConfig, ModConfig and the boxes. Writing must need the password, leave parameters 9 and 22
''' unchanged in the module, and stop when cancelled. SaveFile must write a header followed by one
''' line per parameter. Each test runs on the program's thread through Run and calls HGM501_Main
''' directly after setting WorkNum.
''' </summary>
Public Class ConfigTests
    'The configuration page showing Values, as after a read
    Private Shared Function ConfigPage(ByVal Values() As UShort) As frmConfig
        ' Going to page 0 first makes sure that selecting page 1 really changes the node. That
        ' fires VisibleChanged, which loads the copied Values into the boxes even if the page was
        ' already shown.
        ShowPage(0)
        Values.CopyTo(IndataConfig, 0)
        ShowPage(1)
        Return My.MyProject.Forms.frmConfig
    End Function

    'The module's 23 configuration parameters
    Private Shared Function ModuleConfig() As UShort()
        ' The values are read through ReadModConfig, so they come from the module and not from
        ' program state.
        Return ModuleRegisters(4096, 23)
    End Function

    'Clicks 写入配置 and runs the state machine from case 4 on, answering the password dialog with Passwords
    Private Shared Function WriteConfiguration(ParamArray Passwords() As String) As List(Of String)
        My.MyProject.Forms.FrmMain.WConfigToolStripButton.PerformClick()
        WorkNum = 3
        Return Answering(AddressOf HGM501_Main, Passwords)
    End Function

    <Fact>
    Public Sub ReadConfigurationShowsTheModuleConfiguration()
        Run(Sub()
                ' The boxes start at zero, so the final check proves that the read refreshed them.
                Dim Page = ConfigPage(New UShort(22) {})
                My.MyProject.Forms.FrmMain.RConfigToolStripButton.PerformClick()
                WorkNum = 2
                ' A read shows no password dialog, so it runs with no passwords and only 读取配置完成 is
                ' expected.
                Assert.Equal({Info(info_Text.读取配置完成)}, Answering(AddressOf HGM501_Main))
                Assert.Equal(ModuleConfig(), IndataConfig)
                Assert.Equal(IndataConfig, ModConfig)
                ' NumericUpDown.Value is Decimal, hence the 1234D literal.
                Assert.Equal(1234D, Page.Boxes(22).Value)
            End Sub)
    End Sub

    <Fact>
    Public Sub WriteConfigurationWritesTheChangeButNotTheCalibrationNorThePassword()
        Run(Sub()
                Dim Before = ModuleConfig()
                Dim Page = ConfigPage(Before)
                Page.Boxes(0).Value = Before(0) + 1
                Page.Boxes(9).Value = Before(9) + 1
                Page.Boxes(22).Value = Before(22) + 1
                ' With InputPassword reset, the write must show the password dialog once;
                ' Answering asserts that every given password was used.
                InputPassword = -1
                Assert.Equal({Info(info_Text.模块配置写入完成)}, WriteConfiguration("1234"))
                Dim After = ModuleConfig()
                Assert.Equal(Before(0) + 1, CInt(After(0)))
                ' Parameters 9 and 22 were edited on the page, yet the module must keep their old
                ' values.
                Assert.Equal(Before(9), After(9))
                Assert.Equal(Before(22), After(22))
            End Sub)
    End Sub

    <Fact>
    Public Sub WrongPasswordWritesNothing()
        Run(Sub()
                Dim Before = ModuleConfig()
                ConfigPage(Before).Boxes(0).Value = Before(0) + 1
                InputPassword = -1
                ' The first password is wrong and raises 密码错误; Nothing then cancels the second
                ' dialog, so nothing is written.
                Assert.Equal({Info(info_Text.密码错误)}, WriteConfiguration("1", Nothing))
                Assert.Equal(Before, ModuleConfig())
            End Sub)
    End Sub

    <Fact>
    Public Sub CancelStopsTheWriteAfterTheFirstRegister()
        Run(Sub()
                Dim Before = ModuleConfig()
                Dim Page = ConfigPage(Before)
                Page.Boxes(0).Value = Before(0) + 1
                Page.Boxes(1).Value = Before(1) + 1
                InputPassword = -1
                Using Cancel As New Timer With {.Interval = 10}
                    ' The timer clicks BtnCancel as soon as it appears during the write.
                    AddHandler Cancel.Tick, Sub() If My.MyProject.Forms.FrmMain.BtnCancel.Visible Then My.MyProject.Forms.FrmMain.BtnCancel.PerformClick()
                    Cancel.Start()
                    ' A cancelled write shows no message at all.
                    Assert.Empty(WriteConfiguration("1234"))
                End Using
                Dim After = ModuleConfig()
                Assert.Equal(Before(0) + 1, CInt(After(0)))
                Assert.Equal(Before(1), After(1))
                Assert.False(My.MyProject.Forms.FrmMain.BtnCancel.Visible)
                ' Once the cancelled write has ended, CancelFlag is back at 1 and BtnCancel is
                ' hidden.
                Assert.Equal(1, CInt(CancelFlag))
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveFileWritesTheVersionsAndTheEditedConfiguration()
        Run(Sub()
                Dim Values(22) As UShort
                For i = 0 To 22
                    ' The values are 0, 3, 6 and so on up to 66, with the edited box 5 changed to
                    ' 4242 below.
                    Values(i) = i * 3
                Next
                ConfigPage(Values).Boxes(5).Value = 4242
                Values(5) = 4242
                RealTimeData(8) = 13
                Dim Name = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString & ".hgm")
                Assert.True(SaveFile(Name))
                ' The file has three header lines, with the version v1.3 coming from
                ' RealTimeData(8) = 13, then one " = value" line for each of the 23 parameters.
                Assert.Equal({"File version = Ver" & SoftwareNumber, "Module software = v1.3", "控制器型号 = HGM401"}.Concat(Values.Select(Function(v) " = " & v)), IO.File.ReadAllLines(Name))
                IO.File.Delete(Name)
                ' A name without the .hgm extension is refused and no file is created.
                Assert.False(SaveFile(IO.Path.ChangeExtension(Name, ".txt")))
                Assert.False(IO.File.Exists(IO.Path.ChangeExtension(Name, ".txt")))
            End Sub)
    End Sub
End Class
