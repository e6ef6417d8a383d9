<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmJZ
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnWrite = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Enabled = False
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'BtnWrite
        '
        Me.BtnWrite.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BtnWrite.Enabled = False
        Me.BtnWrite.Name = "BtnWrite"
        Me.BtnWrite.Text = "写入"
        '
        'Timer1
        '
        Me.Timer1.Interval = 200
        '
        'frmJZ
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(600, 440)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.BtnWrite)
        Me.Name = "frmJZ"
        Me.Text = "校准"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnWrite As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
