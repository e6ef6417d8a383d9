''' <summary>
''' Tests the calibration page against the 11 module registers from 4105: a read fills JZCSData, a
''' write changes only the edited values and leaves ComCmd.WriteJZData at 0, and a wrong password
''' writes nothing.
''' </summary>
Public Class JZTests
    'The calibration page after a calibration read, with the module's 11 calibration parameters shown
    Private Shared Function CalibrationPage() As frmJZ
        Dim Page = My.MyProject.Forms.frmJZ
        ShowPage(2)
        ' Clearing JZCSFlag first means the wait below can only succeed after a fresh read.
        JZCSFlag = False
        WorkNum = 4
        HGM501_Main()
        ' WaitFor pumps messages so that Timer1 copies JZCSData into the boxes and enables
        ' BtnWrite.
        WaitFor(Function() Page.BtnWrite.Enabled AndAlso Page.Boxes(10).Value = JZCSData(10))
        Return Page
    End Function

    'Changes the first two values on the page, clicks 写入 and runs case 6, answering the password dialog with Passwords
    Private Shared Function WriteTwoValues(ByVal Before() As UShort, ParamArray Passwords() As String) As List(Of String)
        Dim Page = CalibrationPage()
        ' Only slots 0 and 1 become pending edits in JZDataBuf; the other nine stay at &HFFFF.
        Page.Boxes(0).Value = Before(0) + 1
        Page.Boxes(1).Value = Before(1) + 1
        Page.BtnWrite.PerformClick()
        InputPassword = -1
        WorkNum = 2
        Return Answering(AddressOf HGM501_Main, Passwords)
    End Function

    <Fact>
    Public Sub CalibrationReadFillsJZCSData()
        Run(Sub()
                CalibrationPage()
                Assert.True(JZCSFlag)
                Assert.Equal(ModuleRegisters(4105, 11), JZCSData)
                ' The values from index 2 on are those of registers 4107 to 4115.
                Assert.Equal(New UShort() {998, 1001, 999, 1000, 1003, 997, 1000, 1000, 1000}, JZCSData.Skip(2))
            End Sub)
    End Sub

    <Fact>
    Public Sub CalibrationWriteWritesTheChangedValuesOnly()
        Run(Sub()
                Dim Before = ModuleRegisters(4105, 11)
                Assert.Empty(WriteTwoValues(Before, "1234"))
                Dim After = ModuleRegisters(4105, 11)
                Assert.Equal(Before(0) + 1, CInt(After(0)))
                Assert.Equal(Before(1) + 1, CInt(After(1)))
                Assert.Equal(Before.Skip(2), After.Skip(2))
                ' WriteJZData must be cleared after the write, whether it succeeded or was
                ' refused.
                Assert.Equal(0UI, ComCmd.WriteJZData)
            End Sub)
    End Sub

    <Fact>
    Public Sub CalibrationWriteWithAWrongPasswordWritesNothing()
        Run(Sub()
                Dim Before = ModuleRegisters(4105, 11)
                Assert.Equal({Info(info_Text.密码错误)}, WriteTwoValues(Before, "1", Nothing))
                Assert.Equal(Before, ModuleRegisters(4105, 11))
                Assert.Equal(0UI, ComCmd.WriteJZData)
            End Sub)
    End Sub
End Class
