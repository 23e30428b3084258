<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAccountInfo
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
        Me.LblName = New System.Windows.Forms.Label()
        Me.LblEmail = New System.Windows.Forms.Label()
        Me.LblMobile = New System.Windows.Forms.Label()
        Me.LblBalance = New System.Windows.Forms.Label()
        Me.LblHangedBalance = New System.Windows.Forms.Label()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblName
        '
        Me.LblName.Location = New System.Drawing.Point(12, 15)
        Me.LblName.Size = New System.Drawing.Size(333, 20)
        Me.LblName.Text = ""
        Me.LblName.Name = "LblName"
        '
        'LblEmail
        '
        Me.LblEmail.Location = New System.Drawing.Point(12, 45)
        Me.LblEmail.Size = New System.Drawing.Size(333, 20)
        Me.LblEmail.Text = ""
        Me.LblEmail.Name = "LblEmail"
        '
        'LblMobile
        '
        Me.LblMobile.Location = New System.Drawing.Point(12, 75)
        Me.LblMobile.Size = New System.Drawing.Size(333, 20)
        Me.LblMobile.Text = ""
        Me.LblMobile.Name = "LblMobile"
        '
        'LblBalance
        '
        Me.LblBalance.Location = New System.Drawing.Point(12, 105)
        Me.LblBalance.Size = New System.Drawing.Size(333, 20)
        Me.LblBalance.Text = ""
        Me.LblBalance.Name = "LblBalance"
        '
        'LblHangedBalance
        '
        Me.LblHangedBalance.Location = New System.Drawing.Point(12, 135)
        Me.LblHangedBalance.Size = New System.Drawing.Size(333, 20)
        Me.LblHangedBalance.Text = ""
        Me.LblHangedBalance.Name = "LblHangedBalance"
        '
        'BtnClose
        '
        Me.BtnClose.Location = New System.Drawing.Point(245, 162)
        Me.BtnClose.Size = New System.Drawing.Size(100, 28)
        Me.BtnClose.Text = "إغلاق"
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.TabIndex = 5
        '
        'FrmAccountInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 200)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.LblHangedBalance)
        Me.Controls.Add(Me.LblBalance)
        Me.Controls.Add(Me.LblMobile)
        Me.Controls.Add(Me.LblEmail)
        Me.Controls.Add(Me.LblName)
        Me.CancelButton = Me.BtnClose
        Me.Name = "FrmAccountInfo"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RightToLeftLayout = True
        Me.Text = "بيانات الحساب"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblName As System.Windows.Forms.Label
    Friend WithEvents LblEmail As System.Windows.Forms.Label
    Friend WithEvents LblMobile As System.Windows.Forms.Label
    Friend WithEvents LblBalance As System.Windows.Forms.Label
    Friend WithEvents LblHangedBalance As System.Windows.Forms.Label
    Friend WithEvents BtnClose As System.Windows.Forms.Button
End Class
