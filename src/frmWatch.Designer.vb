<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmWatch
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
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.ColumnWidth = 190
        Me.ListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox1.MultiColumn = True
        Me.ListBox1.Name = "ListBox1"
        '
        'Timer1
        '
        Me.Timer1.Interval = 10
        '
        'frmWatch
        '
        Me.ClientSize = New System.Drawing.Size(600, 440)
        Me.Controls.Add(Me.ListBox1)
        Me.Name = "frmWatch"
        Me.Text = "实时数据"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
