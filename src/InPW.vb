''' <summary>
''' Password dialog that closes with OK only when the typed text equals ModPassword's string form;
''' otherwise it shows 密码错误 and keeps the dialog open.
''' </summary>
Public Class InPW
    '密码与模块密码相同时才确定，否则提示密码错误并留在本窗口
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        If TextBox1.Text = ModPassword.ToString Then
            DialogResult = DialogResult.OK
        Else
            MsgBox(Info(info_Text.密码错误), vbExclamation, Info(info_Text.提示))
            TextBox1.SelectAll()
        End If
    End Sub
End Class
