<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSendPrivateSMSe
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
        Me.CmbSheets = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CmbNumbers = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CmbMessages = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CmbSender = New System.Windows.Forms.ComboBox()
        Me.BtnCount = New System.Windows.Forms.Button()
        Me.BtnSend = New System.Windows.Forms.Button()
        Me.LblResult = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Size = New System.Drawing.Size(110, 20)
        Me.Label1.Text = "الورقة"
        Me.Label1.Name = "Label1"
        '
        'CmbSheets
        '
        Me.CmbSheets.Location = New System.Drawing.Point(125, 12)
        Me.CmbSheets.Size = New System.Drawing.Size(220, 20)
        Me.CmbSheets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSheets.Name = "CmbSheets"
        Me.CmbSheets.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Size = New System.Drawing.Size(110, 20)
        Me.Label2.Text = "عمود الأرقام"
        Me.Label2.Name = "Label2"
        '
        'CmbNumbers
        '
        Me.CmbNumbers.Location = New System.Drawing.Point(125, 42)
        Me.CmbNumbers.Size = New System.Drawing.Size(220, 20)
        Me.CmbNumbers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbNumbers.Name = "CmbNumbers"
        Me.CmbNumbers.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 75)
        Me.Label3.Size = New System.Drawing.Size(110, 20)
        Me.Label3.Text = "عمود الرسائل"
        Me.Label3.Name = "Label3"
        '
        'CmbMessages
        '
        Me.CmbMessages.Location = New System.Drawing.Point(125, 72)
        Me.CmbMessages.Size = New System.Drawing.Size(220, 20)
        Me.CmbMessages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMessages.Name = "CmbMessages"
        Me.CmbMessages.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 105)
        Me.Label4.Size = New System.Drawing.Size(110, 20)
        Me.Label4.Text = "اسم المرسل"
        Me.Label4.Name = "Label4"
        '
        'CmbSender
        '
        Me.CmbSender.Location = New System.Drawing.Point(125, 102)
        Me.CmbSender.Size = New System.Drawing.Size(220, 20)
        Me.CmbSender.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSender.Name = "CmbSender"
        Me.CmbSender.TabIndex = 7
        '
        'BtnCount
        '
        Me.BtnCount.Location = New System.Drawing.Point(135, 135)
        Me.BtnCount.Size = New System.Drawing.Size(100, 28)
        Me.BtnCount.Text = "حساب النقاط"
        Me.BtnCount.Name = "BtnCount"
        Me.BtnCount.TabIndex = 8
        '
        'BtnSend
        '
        Me.BtnSend.Location = New System.Drawing.Point(245, 135)
        Me.BtnSend.Size = New System.Drawing.Size(100, 28)
        Me.BtnSend.Text = "إرسال"
        Me.BtnSend.Name = "BtnSend"
        Me.BtnSend.TabIndex = 9
        '
        'LblResult
        '
        Me.LblResult.Location = New System.Drawing.Point(12, 175)
        Me.LblResult.Size = New System.Drawing.Size(356, 70)
        Me.LblResult.Name = "LblResult"
        '
        'FrmSendPrivateSMSe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 260)
        Me.Controls.Add(Me.LblResult)
        Me.Controls.Add(Me.BtnSend)
        Me.Controls.Add(Me.BtnCount)
        Me.Controls.Add(Me.CmbSender)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CmbMessages)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CmbNumbers)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CmbSheets)
        Me.Controls.Add(Me.Label1)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "FrmSendPrivateSMSe"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RightToLeftLayout = True
        Me.Text = "إرسال رسالة"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CmbSheets As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CmbNumbers As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CmbMessages As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CmbSender As System.Windows.Forms.ComboBox
    Friend WithEvents BtnCount As System.Windows.Forms.Button
    Friend WithEvents BtnSend As System.Windows.Forms.Button
    Friend WithEvents LblResult As System.Windows.Forms.Label
End Class
