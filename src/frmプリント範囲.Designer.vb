<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmプリント範囲
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.txt年月日From = New System.Windows.Forms.TextBox()
        Me.txt年月日To = New System.Windows.Forms.TextBox()
        Me.chk入金印字 = New System.Windows.Forms.CheckBox()
        Me.btn印刷 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txt年月日From
        '
        Me.txt年月日From.Location = New System.Drawing.Point(12, 12)
        Me.txt年月日From.Name = "txt年月日From"
        Me.txt年月日From.Size = New System.Drawing.Size(100, 19)
        '
        'txt年月日To
        '
        Me.txt年月日To.Location = New System.Drawing.Point(130, 12)
        Me.txt年月日To.Name = "txt年月日To"
        Me.txt年月日To.Size = New System.Drawing.Size(100, 19)
        '
        'chk入金印字
        '
        Me.chk入金印字.Location = New System.Drawing.Point(12, 40)
        Me.chk入金印字.Name = "chk入金印字"
        Me.chk入金印字.Text = "入金印字"
        '
        'btn印刷
        '
        Me.btn印刷.Location = New System.Drawing.Point(130, 40)
        Me.btn印刷.Name = "btn印刷"
        Me.btn印刷.Text = "印刷"
        '
        'frmプリント範囲
        '
        Me.ClientSize = New System.Drawing.Size(244, 75)
        Me.Controls.Add(Me.txt年月日From)
        Me.Controls.Add(Me.txt年月日To)
        Me.Controls.Add(Me.chk入金印字)
        Me.Controls.Add(Me.btn印刷)
        Me.Name = "frmプリント範囲"
        Me.Text = "プリント範囲"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents txt年月日From As System.Windows.Forms.TextBox
    Friend WithEvents txt年月日To As System.Windows.Forms.TextBox
    Friend WithEvents chk入金印字 As System.Windows.Forms.CheckBox
    Friend WithEvents btn印刷 As System.Windows.Forms.Button
End Class
