''' <summary>
''' Builds an Excel workbook ribbon whose custom tab switches between a signed-out state and a
''' signed-in state, and whose buttons open the add-in's windows. InitializeComponent creates every
''' tab, group, button and label through the ribbon factory, and it hides the data and program
''' groups until sign-in. The sign-in handler reads SMSManager.User after the login dialog returns
''' OK. It copies the user's name and balance into the labels and stores the ID in UserID. Sign-out
''' hides those groups again, and the other handlers each build and show a new window.
''' ThisRibbonCollection gives typed access to the Ribbon1 instance through GetRibbon.
''' </summary>
Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Chaining to the parameterless constructor first makes the controls exist before the
        ' ribbon joins the container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            ' Once the ribbon is in the container, disposing that container also disposes this
            ' ribbon.
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' Me.Factory, which InitializeComponent uses to create every control, comes from the
        ' factory passed here, so the base must be built before InitializeComponent runs.
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base cleanup run even if disposing the component container
        ' throws.
        Try
            ' When disposing is False, as during finalization, managed components are left alone
            ' and only the base cleanup runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.Tab2 = Me.Factory.CreateRibbonTab
        Me.GrpLogin = Me.Factory.CreateRibbonGroup
        Me.BtnLogin = Me.Factory.CreateRibbonButton
        Me.GrpData = Me.Factory.CreateRibbonGroup
        Me.lblName = Me.Factory.CreateRibbonLabel
        Me.LblBalance = Me.Factory.CreateRibbonLabel
        Me.BtnAccountInfo = Me.Factory.CreateRibbonButton
        Me.BtnLogout = Me.Factory.CreateRibbonButton
        Me.GrpSMS = Me.Factory.CreateRibbonGroup
        Me.BtnSenders = Me.Factory.CreateRibbonButton
        Me.BtnSendSMS = Me.Factory.CreateRibbonButton
        Me.BtnArchive = Me.Factory.CreateRibbonButton
        Me.BtnAbout = Me.Factory.CreateRibbonButton
        Me.Tab1.SuspendLayout()
        Me.Tab2.SuspendLayout()
        Me.GrpLogin.SuspendLayout()
        Me.GrpData.SuspendLayout()
        Me.GrpSMS.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Label = "TabAddIns"
        Me.Tab1.Name = "Tab1"
        '
        'Tab2
        '
        Me.Tab2.Groups.Add(Me.GrpLogin)
        Me.Tab2.Groups.Add(Me.GrpData)
        Me.Tab2.Groups.Add(Me.GrpSMS)
        Me.Tab2.Label = "رسائل الجوال"
        Me.Tab2.Name = "Tab2"
        '
        'GrpLogin
        '
        Me.GrpLogin.Items.Add(Me.BtnLogin)
        Me.GrpLogin.Label = "بيانات المستخدم"
        Me.GrpLogin.Name = "GrpLogin"
        '
        'BtnLogin
        '
        Me.BtnLogin.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnLogin.Image = My.Resources.Resources.login48
        Me.BtnLogin.Label = "تسجيل_الدخول"
        Me.BtnLogin.Name = "BtnLogin"
        Me.BtnLogin.ShowImage = True
        '
        'GrpData
        '
        Me.GrpData.Items.Add(Me.lblName)
        Me.GrpData.Items.Add(Me.LblBalance)
        Me.GrpData.Items.Add(Me.BtnAccountInfo)
        Me.GrpData.Items.Add(Me.BtnLogout)
        Me.GrpData.Label = "بيانات المستخدم"
        Me.GrpData.Name = "GrpData"
        Me.GrpData.Visible = False
        '
        'lblName
        '
        Me.lblName.Label = "Label1"
        Me.lblName.Name = "lblName"
        '
        'LblBalance
        '
        Me.LblBalance.Label = "Label1"
        Me.LblBalance.Name = "LblBalance"
        '
        'BtnAccountInfo
        '
        Me.BtnAccountInfo.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnAccountInfo.Image = My.Resources.Resources.personal32
        Me.BtnAccountInfo.Label = "بيانات.الحساب"
        Me.BtnAccountInfo.Name = "BtnAccountInfo"
        Me.BtnAccountInfo.ShowImage = True
        Me.BtnAccountInfo.Visible = False
        '
        'BtnLogout
        '
        Me.BtnLogout.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnLogout.Image = My.Resources.Resources.exit32
        Me.BtnLogout.Label = "تسجيل.الخروج"
        Me.BtnLogout.Name = "BtnLogout"
        Me.BtnLogout.ShowImage = True
        '
        'GrpSMS
        '
        Me.GrpSMS.Items.Add(Me.BtnSenders)
        Me.GrpSMS.Items.Add(Me.BtnSendSMS)
        Me.GrpSMS.Items.Add(Me.BtnArchive)
        Me.GrpSMS.Items.Add(Me.BtnAbout)
        Me.GrpSMS.Label = "البرنامج"
        Me.GrpSMS.Name = "GrpSMS"
        Me.GrpSMS.Visible = False
        '
        'BtnSenders
        '
        Me.BtnSenders.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnSenders.Image = My.Resources.Resources.mail_reply_sender32
        Me.BtnSenders.Label = "أسماء.المرسلين"
        Me.BtnSenders.Name = "BtnSenders"
        Me.BtnSenders.ShowImage = True
        '
        'BtnSendSMS
        '
        Me.BtnSendSMS.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnSendSMS.Image = My.Resources.Resources.sms64
        Me.BtnSendSMS.Label = "إرســــال.رسالــة"
        Me.BtnSendSMS.Name = "BtnSendSMS"
        Me.BtnSendSMS.ShowImage = True
        '
        'BtnArchive
        '
        Me.BtnArchive.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnArchive.Image = My.Resources.Resources.mail128
        Me.BtnArchive.Label = "أرشيف.الرسائل.المرسلة"
        Me.BtnArchive.Name = "BtnArchive"
        Me.BtnArchive.ShowImage = True
        Me.BtnArchive.Visible = False
        '
        'BtnAbout
        '
        Me.BtnAbout.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnAbout.Image = My.Resources.Resources.software_green_2
        Me.BtnAbout.Label = "المــطــور"
        Me.BtnAbout.Name = "BtnAbout"
        Me.BtnAbout.ShowImage = True
        Me.BtnAbout.Visible = False
        '
        'Ribbon1
        '
        Me.Name = "Ribbon1"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.Tab1)
        Me.Tabs.Add(Me.Tab2)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.Tab2.ResumeLayout(False)
        Me.Tab2.PerformLayout()
        Me.GrpLogin.ResumeLayout(False)
        Me.GrpLogin.PerformLayout()
        Me.GrpData.ResumeLayout(False)
        Me.GrpData.PerformLayout()
        Me.GrpSMS.ResumeLayout(False)
        Me.GrpSMS.PerformLayout()

    End Sub

    Friend WithEvents GrpLogin As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents BtnLogin As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents GrpData As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents lblName As Microsoft.Office.Tools.Ribbon.RibbonLabel
    Friend WithEvents BtnLogout As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents GrpSMS As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents BtnSenders As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnSendSMS As Microsoft.Office.Tools.Ribbon.RibbonButton
    ''' <summary>
    ''' LblBalance is declared Public rather than Friend, so code outside this assembly can also
    ''' change the balance text.
    ''' </summary>
    Public WithEvents LblBalance As Microsoft.Office.Tools.Ribbon.RibbonLabel
    ''' <summary>
    ''' Tab1 points at a built-in Office tab through its Office ControlIdType and gets no groups, so
    ''' every control of this ribbon sits on Tab2.
    ''' </summary>
    Public WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Tab2 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents BtnArchive As Microsoft.Office.Tools.Ribbon.RibbonButton
    ''' <summary>
    ''' BtnAccountInfo starts hidden inside GrpData, so it stays hidden after sign-in unless other
    ''' code shows it.
    ''' </summary>
    Friend WithEvents BtnAccountInfo As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnAbout As Microsoft.Office.Tools.Ribbon.RibbonButton

    Private Sub Ribbon1_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    Private Sub BtnLogin_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnLogin.Click
        ' A new login form is built on every click, so nothing typed in an earlier attempt carries
        ' over.
        Dim MyForm As New FrmLogin
        ' The ribbon reads SMSManager.User only after the dialog returns OK, so the login form
        ' must have filled it by then. Cancelling leaves the ribbon as it was.
        If MyForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The data and program groups start hidden in the designer and appear only after a
            ' successful sign-in.
            GrpLogin.Visible = False
            lblName.Label = "اسم العميل : " & SMSManager.User.Name
            LblBalance.Label = "الرصيد : " & SMSManager.User.Balance.ToString
            ' UserID takes its value from the same user object as the labels, so the ID stays
            ' available after the dialog is closed.
            UserID = SMSManager.User.ID
            GrpData.Visible = True
            GrpSMS.Visible = True
            MyForm.Close()
        End If


    End Sub

    Private Sub BtnLogout_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnLogout.Click
        ' Sign-out only swaps group visibility. The name and balance labels and UserID keep their
        ' old values until the next sign-in overwrites them.
        If MsgBox("هل تريد فعلا تسجيل الخروج من البرنامج", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading) = MsgBoxResult.Yes Then
            GrpLogin.Visible = True
            GrpData.Visible = False
            GrpSMS.Visible = False
        End If

    End Sub

    Private Sub BtnSenders_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSenders.Click
        Dim MyForm As New FrmAddSender
        ' This window gets no TopMost, unlike the send and account windows, so it can fall behind
        ' Excel.
        MyForm.Show()

    End Sub

    Private Sub BtnSendSMS_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSendSMS.Click
        ' Each click opens a new, non-modal window, so several copies can be open at once. TopMost
        ' is set after Show to keep the window above Excel.
        Dim MyForm As New FrmSendPrivateSMSe
        MyForm.Show()
        MyForm.TopMost = True

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnArchive.Click

    End Sub

    ''' <summary>
    ''' Like the send button, each click opens another non-modal account window, and that window is
    ''' kept above Excel.
    ''' </summary>
    Private Sub BtnAccountInfo_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnAccountInfo.Click
        Dim MyForm As New FrmAccountInfo
        MyForm.Show()
        MyForm.TopMost = True
    End Sub

    ''' <summary>
    ''' BtnAbout starts hidden in the designer, so this handler runs only if other code makes it
    ''' visible.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnAbout.Click
        Dim MyForm As New AboutBox1
        MyForm.Show()
        MyForm.TopMost = True
    End Sub
End Class

<System.Diagnostics.DebuggerNonUserCode()> _
<System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property Ribbon1() As Ribbon1
        Get
            ' The base collection looks up the ribbon by its type, so callers get a Ribbon1
            ' without casting.
            Return Me.GetRibbon(Of Ribbon1)()
        End Get
    End Property

    ''' <summary>
    ''' The constructor is Friend, so only code in this assembly can build the collection from a
    ''' ribbon factory.
    ''' </summary>
    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub
End Class
