<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'Runs the tests on one STA thread, as the program runs on its own: its forms, their default instances
'and its timers belong to the thread that made them. The program is started there once, as it starts itself,
'with ModAddr 5 in the settings; then TmrWork is stopped and the tests run HGM501_Main as its tick does.
Module Ui
    Private ReadOnly Work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private ReadOnly Thread As Threading.Thread = StartThread()

    Private Function StartThread() As Threading.Thread
        Dim Program As New Threading.Thread(
            Sub()
                My.Settings.ModAddr = 5
                My.MyProject.Forms.FrmMain.Show()
                My.MyProject.Forms.FrmMain.TmrWork.Stop()
                For Each Action In Work.GetConsumingEnumerable()
                    Action()
                Next
            End Sub) With {.IsBackground = True}
        Program.SetApartmentState(Threading.ApartmentState.STA)
        Program.Start()
        Return Program
    End Function

    Public Sub Run(ByVal Test As Action)
        Dim Failure As Exception = Nothing
        Dim Done As New Threading.ManualResetEventSlim
        Work.Add(Sub()
                     Try
                         Test()
                     Catch ex As Exception
                         Failure = ex
                     End Try
                     Done.Set()
                 End Sub)
        If Not Done.Wait(120000) Then Throw New TimeoutException()
        If Failure IsNot Nothing Then ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    'Shows a page of TreeView1: 0 实时数据, 1 参数配置, 2 校准
    Public Sub ShowPage(ByVal Index As Integer)
        My.MyProject.Forms.FrmMain.TreeView1.SelectedNode = My.MyProject.Forms.FrmMain.TreeView1.Nodes(Index)
    End Sub

    'Count of the module's registers from Start, read through ReadModConfig
    Public Function ModuleRegisters(ByVal Start As UShort, ByVal Count As Integer) As UShort()
        Dim Values(Count - 1) As UShort
        Assert.True(ReadModConfig(Values, Start))
        Return Values
    End Function

    'Handles the program's messages until Done holds (at most 5 s)
    Public Sub WaitFor(ByVal Done As Func(Of Boolean))
        Dim Clock = Stopwatch.StartNew()
        While Not Done() AndAlso Clock.ElapsedMilliseconds < 5000
            Application.DoEvents()
        End While
        Assert.True(Done())
    End Sub

    'Runs Work while a timer answers the dialogs it shows: each password dialog with the next of Passwords
    '(Nothing: Cancel), each message box closed; returns the messages shown.
    Public Function Answering(ByVal Work As Action, ParamArray Passwords() As String) As List(Of String)
        Dim Shown As New List(Of String)
        Dim Answered As Integer = 0
        Using Timer As New Timer With {.Interval = 50}
            AddHandler Timer.Tick,
                Sub()
                    Dim Dialog = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal)
                    If Dialog Is Nothing Then Return
                    Dim Message = Dialog.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If Message IsNot Nothing Then
                        Shown.Add(Message.GetValue(Dialog))
                        Dialog.Close()
                    ElseIf TypeOf Dialog Is InPW Then
                        Dim Password = Passwords(Answered)
                        Answered += 1
                        Dialog.BeginInvoke(Sub()
                                               If Password Is Nothing Then
                                                   CType(Dialog, InPW).BtnCancel.PerformClick()
                                               Else
                                                   CType(Dialog, InPW).TextBox1.Text = Password
                                                   CType(Dialog, InPW).BtnOK.PerformClick()
                                               End If
                                           End Sub)
                    End If
                End Sub
            Timer.Start()
            Work()
        End Using
        Assert.Equal(Passwords.Length, Answered)
        Return Shown
    End Function
End Module
