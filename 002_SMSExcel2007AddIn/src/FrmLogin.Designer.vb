<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLogin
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
        Me.LblSite = New System.Windows.Forms.Label()
        Me.TxtSite = New System.Windows.Forms.TextBox()
        Me.LblUserName = New System.Windows.Forms.Label()
        Me.TxtUserName = New System.Windows.Forms.TextBox()
        Me.LblPassword = New System.Windows.Forms.Label()
        Me.TxtPassword = New System.Windows.Forms.TextBox()
        Me.LblSecCode = New System.Windows.Forms.Label()
        Me.TxtSecCode = New System.Windows.Forms.TextBox()
        Me.LblError = New System.Windows.Forms.Label()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblSite
        '
        Me.LblSite.Location = New System.Drawing.Point(12, 15)
        Me.LblSite.Size = New System.Drawing.Size(110, 20)
        Me.LblSite.Text = "الموقع"
        Me.LblSite.Name = "LblSite"
        '
        'TxtSite
        '
        Me.TxtSite.Location = New System.Drawing.Point(125, 12)
        Me.TxtSite.Size = New System.Drawing.Size(220, 20)
        Me.TxtSite.Name = "TxtSite"
        Me.TxtSite.TabIndex = 1
        '
        'LblUserName
        '
        Me.LblUserName.Location = New System.Drawing.Point(12, 45)
        Me.LblUserName.Size = New System.Drawing.Size(110, 20)
        Me.LblUserName.Text = "اسم المستخدم"
        Me.LblUserName.Name = "LblUserName"
        '
        'TxtUserName
        '
        Me.TxtUserName.Location = New System.Drawing.Point(125, 42)
        Me.TxtUserName.Size = New System.Drawing.Size(220, 20)
        Me.TxtUserName.Name = "TxtUserName"
        Me.TxtUserName.TabIndex = 3
        '
        'LblPassword
        '
        Me.LblPassword.Location = New System.Drawing.Point(12, 75)
        Me.LblPassword.Size = New System.Drawing.Size(110, 20)
        Me.LblPassword.Text = "كلمة المرور"
        Me.LblPassword.Name = "LblPassword"
        '
        'TxtPassword
        '
        Me.TxtPassword.Location = New System.Drawing.Point(125, 72)
        Me.TxtPassword.Size = New System.Drawing.Size(220, 20)
        Me.TxtPassword.UseSystemPasswordChar = True
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.TabIndex = 5
        '
        'LblSecCode
        '
        Me.LblSecCode.Location = New System.Drawing.Point(12, 105)
        Me.LblSecCode.Size = New System.Drawing.Size(110, 20)
        Me.LblSecCode.Text = "كود الأمان"
        Me.LblSecCode.Name = "LblSecCode"
        '
        'TxtSecCode
        '
        Me.TxtSecCode.Location = New System.Drawing.Point(125, 102)
        Me.TxtSecCode.Size = New System.Drawing.Size(220, 20)
        Me.TxtSecCode.Name = "TxtSecCode"
        Me.TxtSecCode.TabIndex = 7
        '
        'LblError
        '
        Me.LblError.Location = New System.Drawing.Point(12, 135)
        Me.LblError.Size = New System.Drawing.Size(333, 36)
        Me.LblError.ForeColor = System.Drawing.Color.Red
        Me.LblError.Name = "LblError"
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(245, 180)
        Me.BtnOK.Size = New System.Drawing.Size(100, 28)
        Me.BtnOK.Text = "دخول"
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.TabIndex = 9
        '
        'BtnCancel
        '
        Me.BtnCancel.Location = New System.Drawing.Point(135, 180)
        Me.BtnCancel.Size = New System.Drawing.Size(100, 28)
        Me.BtnCancel.Text = "إلغاء"
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.TabIndex = 10
        '
        'FrmLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 220)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.LblError)
        Me.Controls.Add(Me.TxtSecCode)
        Me.Controls.Add(Me.LblSecCode)
        Me.Controls.Add(Me.TxtPassword)
        Me.Controls.Add(Me.LblPassword)
        Me.Controls.Add(Me.TxtUserName)
        Me.Controls.Add(Me.LblUserName)
        Me.Controls.Add(Me.TxtSite)
        Me.Controls.Add(Me.LblSite)
        Me.AcceptButton = Me.BtnOK
        Me.CancelButton = Me.BtnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "FrmLogin"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RightToLeftLayout = True
        Me.Text = "تسجيل الدخول"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblSite As System.Windows.Forms.Label
    Friend WithEvents TxtSite As System.Windows.Forms.TextBox
    Friend WithEvents LblUserName As System.Windows.Forms.Label
    Friend WithEvents TxtUserName As System.Windows.Forms.TextBox
    Friend WithEvents LblPassword As System.Windows.Forms.Label
    Friend WithEvents TxtPassword As System.Windows.Forms.TextBox
    Friend WithEvents LblSecCode As System.Windows.Forms.Label
    Friend WithEvents TxtSecCode As System.Windows.Forms.TextBox
    Friend WithEvents LblError As System.Windows.Forms.Label
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
End Class
