Namespace Global.ZENLAVEL
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class ServerConnect
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.TextBox1 = New System.Windows.Forms.TextBox()
            Me.TextBox2 = New System.Windows.Forms.TextBox()
            Me.TextBox3 = New System.Windows.Forms.TextBox()
            Me.Button1 = New System.Windows.Forms.Button()
            Me.Button2 = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(12, 15)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(72, 20)
            Me.Label1.Text = "Сервер:"
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(12, 41)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(72, 20)
            Me.Label2.Text = "Логин:"
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(12, 67)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(72, 20)
            Me.Label3.Text = "Пароль:"
            '
            'TextBox1
            '
            Me.TextBox1.Location = New System.Drawing.Point(90, 12)
            Me.TextBox1.Name = "TextBox1"
            Me.TextBox1.Size = New System.Drawing.Size(190, 20)
            Me.TextBox1.TabIndex = 0
            '
            'TextBox2
            '
            Me.TextBox2.Location = New System.Drawing.Point(90, 38)
            Me.TextBox2.Name = "TextBox2"
            Me.TextBox2.Size = New System.Drawing.Size(190, 20)
            Me.TextBox2.TabIndex = 1
            '
            'TextBox3
            '
            Me.TextBox3.Location = New System.Drawing.Point(90, 64)
            Me.TextBox3.Name = "TextBox3"
            Me.TextBox3.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
            Me.TextBox3.Size = New System.Drawing.Size(190, 20)
            Me.TextBox3.TabIndex = 2
            '
            'Button1
            '
            Me.Button1.Location = New System.Drawing.Point(124, 100)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(75, 23)
            Me.Button1.TabIndex = 3
            Me.Button1.Text = "OK"
            '
            'Button2
            '
            Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Button2.Location = New System.Drawing.Point(205, 100)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(75, 23)
            Me.Button2.TabIndex = 4
            Me.Button2.Text = "Отмена"
            '
            'ServerConnect
            '
            Me.AcceptButton = Me.Button1
            Me.CancelButton = Me.Button2
            Me.ClientSize = New System.Drawing.Size(292, 135)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Label2, Me.Label3, Me.TextBox1, Me.TextBox2, Me.TextBox3, Me.Button1, Me.Button2})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.Name = "ServerConnect"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Коннект к SQL-серверу"
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
        Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
        Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
        Friend WithEvents Button1 As System.Windows.Forms.Button
        Friend WithEvents Button2 As System.Windows.Forms.Button
    End Class
End Namespace
