''' <summary>
''' Covers startup and communication: the address combo and the saved address, one real-time cycle
''' shown on frmWatch, the CRC routine, a read that fails when an answer is lost, Calc_Point at the
''' lowest value, and the password dialog.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartFillsTheAddressesAndTakesTheSavedAddress()
        Run(Sub()
                Dim Combo = My.MyProject.Forms.FrmMain.ModAddrToolStripComboBox
                ' There are 254 addresses, 1 to 254, with index 253 holding 254.
                Assert.Equal(254, Combo.Items.Count)
                Assert.Equal(1, CInt(Combo.Items(0)))
                Assert.Equal(254, CInt(Combo.Items(253)))
                ' Ui sets My.Settings.ModAddr to 5 before FrmMain loads, so this proves the saved
                ' address is taken.
                Assert.Equal(5, CInt(ModAddr))
                Assert.Equal(5, CInt(Combo.SelectedItem))
            End Sub)
    End Sub

    <Fact>
    Public Sub RealTimeCycleReadsTheModuleAndShowsIt()
        Run(Sub()
                WorkNum = 1
                HGM501_Main()
                ' One cycle yields 27 values, of which the first 24 are the module's registers 0
                ' to 23.
                Assert.Equal(New UShort() {2301, 2298, 2305, 3985, 3990, 3978, 5000, 152, 13, 850, 1500, 120, 118, 121, 46, 275,
                                           1420, 12, 3, 65, 80, 1, 2, 5, 15, 200, 600}, RealTimeData)
                Assert.Equal(1, CInt(BitData(0)))
                Assert.Equal(1520, CInt(RunTimeH))
                Assert.Equal(37, CInt(RunTimeM))
                Dim Page = My.MyProject.Forms.frmWatch
                ' frmWatch's Timer1 switches itself off after one redraw, so waiting for that
                ' means the list is filled.
                WaitFor(Function() Not Page.Timer1.Enabled)
                Assert.Contains("模块软件版本 = v1.3", Page.ListBox1.Items.Cast(Of String))
                Assert.Contains("运行时间 = 1520:37", Page.ListBox1.Items.Cast(Of String))
            End Sub)
    End Sub

    <Fact>
    Public Sub ModbusCrcOfAKnownFrame()
        Run(Sub()
                ' The CRC starts at FFFF split into two bytes; frame 01 03 00 00 00 01 gives 0A84,
                ' checked as low byte 84 and high byte 0A.
                CRCH = &HFF
                CRCL = &HFF
                For Each Value As Byte In {1, 3, 0, 0, 0, 1}
                    Calc_CRC(Value)
                Next
                Assert.Equal(&H84, CInt(CRCL))
                Assert.Equal(&HA, CInt(CRCH))
            End Sub)
    End Sub

    <Fact>
    Public Sub ModbusReadFailsWhenOneOfItsFramesGetsNoAnswer()
        Run(Sub()
                ' This predicts the YzCode of the read's first frame: it follows the current value
                ' and wraps from &HFF to 1.
                Dim FirstFrame As Byte = If(YzCode = &HFF, 1, YzCode + 1)
                'Every answer to the first of the read's two frames (93 and 7 registers) is lost on the link
                Using Drop As New Timer With {.Interval = 10}
                    ' A one-byte frame is too short to be answered, and sending it drops the
                    ' pending reply, so the first frame's answer never arrives.
                    AddHandler Drop.Tick, Sub() If YzCode = FirstFrame Then USB_HID.WriteReport({0})
                    Drop.Start()
                    ' 100 registers from address 0 are requested, so the lost answer must make the
                    ' whole read fail and set ComData_Err.
                    Assert.False(ReadWriteData(ModAddr, 3, 0, 100))
                End Using
                Assert.True(ComData_Err)
            End Sub)
    End Sub

    <Fact>
    Public Sub PointValueOfTheLowestNumber()
        ' &H8000 is -32768 as a signed 16-bit value, and the expected text is "-327".
        Assert.Equal("-327", Calc_Point(&H8000))
    End Sub

    <Fact>
    Public Sub PasswordDialogRefusesAWrongPasswordAndTakesTheRightOne()
        Run(Sub()
                InputPassword = -1
                Dim Result As ReadPWResult
                ' The first password "1" is refused with a message, then "1234" is accepted, and
                ' InputPassword keeps the accepted value.
                Dim Shown = Answering(Sub() Result = ReadModulePassword(ModAddr), "1", "1234")
                Assert.Equal({Info(Initial_Value.info_Text.密码错误)}, Shown)
                Assert.Equal(ReadPWResult.密码正确, Result)
                Assert.Equal(1234, InputPassword)
            End Sub)
    End Sub
End Class
