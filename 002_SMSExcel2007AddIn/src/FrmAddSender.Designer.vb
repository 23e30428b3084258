<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAddSender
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
        Me.LstSenders = New System.Windows.Forms.ListView()
        Me.ColSenderName = New System.Windows.Forms.ColumnHeader()
        Me.ColState = New System.Windows.Forms.ColumnHeader()
        Me.ColDefault = New System.Windows.Forms.ColumnHeader()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtSenderName = New System.Windows.Forms.TextBox()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtActiveCode = New System.Windows.Forms.TextBox()
        Me.BtnActivate = New System.Windows.Forms.Button()
        Me.LblResult = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LstSenders
        '
        Me.LstSenders.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColSenderName, Me.ColState, Me.ColDefault})
        Me.LstSenders.FullRowSelect = True
        Me.LstSenders.HideSelection = False
        Me.LstSenders.Location = New System.Drawing.Point(12, 12)
        Me.LstSenders.MultiSelect = False
        Me.LstSenders.Size = New System.Drawing.Size(396, 160)
        Me.LstSenders.View = System.Windows.Forms.View.Details
        Me.LstSenders.Name = "LstSenders"
        Me.LstSenders.TabIndex = 0
        '
        'ColSenderName
        '
        Me.ColSenderName.Text = "اسم المرسل"
        Me.ColSenderName.Width = 180
        Me.ColSenderName.Name = "ColSenderName"
        '
        'ColState
        '
        Me.ColState.Text = "الحالة"
        Me.ColState.Width = 110
        Me.ColState.Name = "ColState"
        '
        'ColDefault
        '
        Me.ColDefault.Text = "افتراضي"
        Me.ColDefault.Width = 80
        Me.ColDefault.Name = "ColDefault"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 185)
        Me.Label1.Size = New System.Drawing.Size(110, 20)
        Me.Label1.Text = "اسم المرسل الجديد"
        Me.Label1.Name = "Label1"
        '
        'TxtSenderName
        '
        Me.TxtSenderName.Location = New System.Drawing.Point(125, 182)
        Me.TxtSenderName.Size = New System.Drawing.Size(175, 20)
        Me.TxtSenderName.Name = "TxtSenderName"
        Me.TxtSenderName.TabIndex = 5
        '
        'BtnAdd
        '
        Me.BtnAdd.Location = New System.Drawing.Point(308, 178)
        Me.BtnAdd.Size = New System.Drawing.Size(100, 28)
        Me.BtnAdd.Text = "إضافة"
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 220)
        Me.Label2.Size = New System.Drawing.Size(110, 20)
        Me.Label2.Text = "كود التفعيل"
        Me.Label2.Name = "Label2"
        '
        'TxtActiveCode
        '
        Me.TxtActiveCode.Location = New System.Drawing.Point(125, 217)
        Me.TxtActiveCode.Size = New System.Drawing.Size(175, 20)
        Me.TxtActiveCode.Name = "TxtActiveCode"
        Me.TxtActiveCode.TabIndex = 8
        '
        'BtnActivate
        '
        Me.BtnActivate.Location = New System.Drawing.Point(308, 213)
        Me.BtnActivate.Size = New System.Drawing.Size(100, 28)
        Me.BtnActivate.Text = "تفعيل"
        Me.BtnActivate.Name = "BtnActivate"
        Me.BtnActivate.TabIndex = 9
        '
        'LblResult
        '
        Me.LblResult.Location = New System.Drawing.Point(12, 255)
        Me.LblResult.Size = New System.Drawing.Size(396, 60)
        Me.LblResult.Name = "LblResult"
        '
        'FrmAddSender
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 330)
        Me.Controls.Add(Me.LblResult)
        Me.Controls.Add(Me.BtnActivate)
        Me.Controls.Add(Me.TxtActiveCode)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BtnAdd)
        Me.Controls.Add(Me.TxtSenderName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LstSenders)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "FrmAddSender"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RightToLeftLayout = True
        Me.Text = "أسماء المرسلين"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LstSenders As System.Windows.Forms.ListView
    Friend WithEvents ColSenderName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColState As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColDefault As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtSenderName As System.Windows.Forms.TextBox
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtActiveCode As System.Windows.Forms.TextBox
    Friend WithEvents BtnActivate As System.Windows.Forms.Button
    Friend WithEvents LblResult As System.Windows.Forms.Label
End Class
