<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the add-in end to end. A local gateway answers the add-in's web calls through the proxy
''' settings, a real Excel instance hosts the add-in, and each test clicks ribbon buttons and form
''' controls as a user would. The tests share static state (SMSManager, Globals and open forms), and
''' the assembly attribute keeps them from running in parallel.
''' </summary>
Public Class AddInTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets a fresh gateway loaded from
    ''' accounts.csv, a fresh Excel and a fresh host.
    ''' </summary>
    Private ReadOnly Gateway As New SmsGateway.Gateway(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(AddInTests).Assembly.Location), "accounts.csv"))
    Private ReadOnly App As New Microsoft.Office.Interop.Excel.Application
    Private ReadOnly Host As ExcelHost.Host
    Private ReadOnly Ribbon As Ribbon1

    Public Sub New()
        ' Port 0 makes the OS choose a free loopback port; the listener is stopped at once so the
        ' gateway can listen on that port.
        Dim Free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Free.Start()
        Dim Port As Integer = CType(Free.LocalEndpoint, Net.IPEndPoint).Port
        Free.Stop()
        Gateway.Start(Port)
        ' With every request proxied to the gateway, the add-in can keep the site name typed at
        ' login, sms.example, and the gateway still answers.
        SMSManager.proxy.UseProxy = True
        SMSManager.proxy.ProxyServer = "127.0.0.1"
        SMSManager.proxy.ProxyPort = Port.ToString
        App.OpenWorkbook("Sheet1", "Contacts")
        Host = New ExcelHost.Host(GetType(SMSAddIn).Assembly, App)
        ' Globals.Ribbons builds a new collection on every read, so the ribbon is fetched once and
        ' kept.
        Ribbon = Globals.Ribbons.Ribbon1
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The list is copied first because closing a form changes OpenForms; closing leftovers
        ' keeps dialogs from leaking into the next test.
        For Each Open As Form In Application.OpenForms.Cast(Of Form).ToList
            Open.Close()
        Next
        Gateway.Stop()
    End Sub

    ''' <summary>
    ''' Runs Answer on the newest open form of type T as soon as it shows, from a timer that the modal
    ''' dialog's message loop runs.
    ''' </summary>
    Private Shared Sub WhenShown(Of T As Form)(ByVal Answer As Action(Of T))
        ' A WinForms timer ticks on the UI thread's message loop, so it still fires while
        ' ShowDialog blocks the caller.
        Dim Timer As New Timer With {.Interval = 50}
        AddHandler Timer.Tick, Sub()
                                   ' With T as Form this matches any form, so it answers whichever
                                   ' form opened last.
                                   Dim Shown As T = Application.OpenForms.OfType(Of T).LastOrDefault
                                   If Shown IsNot Nothing AndAlso Shown.Visible Then
                                       ' Stopping before Answer runs makes the callback fire only
                                       ' once, even if Answer opens another dialog.
                                       Timer.Stop()
                                       Answer(Shown)
                                   End If
                               End Sub
        Timer.Start()
    End Sub

    ''' <summary>
    ''' Signs in from the ribbon; returns what the login form showed when it stayed open (then it is cancelled).
    ''' </summary>
    Private Function SignIn(Optional ByVal Password As String = "demo123", Optional ByVal Code As String = "SECURITY_CODE_PLACEHOLDER", Optional ByVal Site As String = "sms.example") As String
        ' Stays Nothing on success, because the form then closes with OK and the callback records
        ' nothing.
        Dim Shown As String = Nothing
        WhenShown(Of FrmLogin)(Sub(Login)
                                   Login.TxtSite.Text = Site
                                   Login.TxtUserName.Text = "demo"
                                   Login.TxtPassword.Text = Password
                                   Login.TxtSecCode.Text = Code
                                   Login.BtnOK.PerformClick()
                                   ' BtnOK_Click sets OK only when both steps succeed, so any
                                   ' other result means the form is still open and showing its
                                   ' error.
                                   If Login.DialogResult <> DialogResult.OK Then
                                       Shown = Login.LblError.Text
                                       ' Cancel ends the modal dialog, so the ribbon click below
                                       ' can return.
                                       Login.DialogResult = DialogResult.Cancel
                                   End If
                               End Sub)
        ' Blocks inside the login dialog until the timer callback closes it; only after that is
        ' Shown read.
        Ribbon.BtnLogin.PerformClick()
        Return Shown
    End Function

    <Fact>
    Public Sub SignIn_WrongPasswordShowsTheSitesMessage_RightOneShowsTheAccount()
        ' A wrong password keeps the sign-in group. The right one swaps it for the data and SMS
        ' groups and stores user id 1 in UserID.
        Assert.Equal("اسم المستخدم أو كلمة المرور غير صحيحة", SignIn("wrong"))
        Assert.True(Ribbon.GrpLogin.Visible)
        Assert.Null(SignIn())
        Assert.False(Ribbon.GrpLogin.Visible)
        Assert.True(Ribbon.GrpData.Visible And Ribbon.GrpSMS.Visible)
        Assert.Equal("اسم العميل : Demo Customer", Ribbon.lblName.Label)
        Assert.Equal("الرصيد : 100", Ribbon.LblBalance.Label)
        Assert.Equal(1, UserID)
    End Sub

    <Fact>
    Public Sub SignIn_NamesAnEmptyFieldAndRefusesAWrongSecurityCode()
        Assert.Equal("الرجاء إدخال الموقع", SignIn(Site:=""))
        ' GetAPI checks the security code before any sign-in, so this message comes from
        ' Provider.Error.
        Assert.Equal("غير مصرح لك بالعملية", SignIn(Code:="wrong"))
        Assert.True(Ribbon.GrpLogin.Visible)
    End Sub

    <Fact>
    Public Sub SignOut_AsksAndYesShowsTheSignInGroupAgain()
        SignIn()
        ' No comes first, so the groups must still show the signed-in state; Yes then signs out.
        For Each Answer As DialogResult In {DialogResult.No, DialogResult.Yes}
            WhenShown(Of Form)(Sub(Question) Question.DialogResult = Answer)
            Ribbon.BtnLogout.PerformClick()
            Assert.Equal(Answer = DialogResult.Yes, Ribbon.GrpLogin.Visible)
            Assert.Equal(Answer = DialogResult.No, Ribbon.GrpData.Visible And Ribbon.GrpSMS.Visible)
        Next
    End Sub

    <Fact>
    Public Sub ClosingTheWorkbook_PutsTheRibbonBackInItsSignInState()
        SignIn()
        Assert.True(Host.Close())
        Assert.True(Ribbon.GrpLogin.Visible)
        Assert.False(Ribbon.GrpData.Visible Or Ribbon.GrpSMS.Visible)
    End Sub

    <Fact>
    Public Sub AccountInfoAndAbout_ShowTheirData()
        SignIn()
        Ribbon.BtnAccountInfo.PerformClick()
        ' Single fails unless exactly one such form is open.
        Dim Info As FrmAccountInfo = Application.OpenForms.OfType(Of FrmAccountInfo).Single
        Assert.Equal("الاسم : Demo Customer", Info.LblName.Text)
        Assert.Equal("الجوال : 966500000001", Info.LblMobile.Text)
        Assert.Equal("الرصيد : 100", Info.LblBalance.Text)
        Ribbon.BtnAbout.PerformClick()
        Dim About As AboutBox1 = Application.OpenForms.OfType(Of AboutBox1).Single
        ' AboutBox1 reads the add-in's own assembly, not Excel's, so its product name shows here.
        Assert.Equal("SMSExcel2007AddIn", About.LabelProductName.Text)
        Assert.Equal("الإصدار 1.0.0.0", About.LabelVersion.Text)
        About.OKButton.PerformClick()
        Assert.False(About.Visible)
    End Sub

    <Fact>
    Public Sub Senders_AddThenActivate_AndAWrongCodeIsRefused()
        SignIn()
        Ribbon.BtnSenders.PerformClick()
        Dim Senders As FrmAddSender = Application.OpenForms.OfType(Of FrmAddSender).Single
        Senders.BtnAdd.PerformClick()
        Assert.Equal("الرجاء إدخال اسم المرسل", Senders.LblResult.Text)
        Senders.TxtSenderName.Text = "Club"
        Senders.BtnAdd.PerformClick()
        ' The new sender lands third, after the demo account's two existing ones.
        Dim Club As ListViewItem = Senders.LstSenders.Items(2)
        Assert.Equal({"Club", "جديد"}, {Club.Text, Club.SubItems(1).Text})
        ' The wrong code 0000 is tried first, then the code the gateway issued on adding. The end
        ' state is activated, with three activated senders.
        For Each Code As String In {"0000", Gateway.Senders.Last.Code}
            Senders.LstSenders.Items(2).Selected = True
            Senders.TxtActiveCode.Text = Code
            Senders.BtnActivate.PerformClick()
        Next
        Assert.Equal("مفعل", Senders.LstSenders.Items(2).SubItems(1).Text)
        Assert.Equal(3, SMSManager.Senders.GetActivated().Count)
    End Sub

    ''' <summary>
    ''' A header row, three numbers with their own messages, one number malformed.
    ''' </summary>
    Private Function SendScreen(ByVal SecondMessage As String) As FrmSendPrivateSMSe
        Dim Sheet = App.Worksheets(1)
        ' Row 1 is a header and 12345 fails IsTrueNumber, so only rows 2 and 4 reach the site. The
        ' gateway records 0500000002 as 966500000002.
        Dim Rows = {({"الرقم", "الرسالة"}), ({"0500000002", "أهلا أحمد"}), ({"12345", "خطأ"}), ({"966500000003", SecondMessage})}
        For Row As Integer = 1 To 4
            Sheet.Cells(Row, 1).Value2 = Rows(Row - 1)(0)
            Sheet.Cells(Row, 2).Value2 = Rows(Row - 1)(1)
        Next
        SignIn()
        Ribbon.BtnSendSMS.PerformClick()
        Dim Screen As FrmSendPrivateSMSe = Application.OpenForms.OfType(Of FrmSendPrivateSMSe).Single
        ' Moving from the index 0 chosen on load raises SelectedIndexChanged. That handler
        ' activates the sheet and fills the column lists that the next two lines pick from.
        Screen.CmbSheets.SelectedIndex = 1
        Screen.CmbNumbers.SelectedItem = "A"
        Screen.CmbMessages.SelectedItem = "B"
        Return Screen
    End Function

    <Fact>
    Public Sub SendScreen_CountsThenSendsEachRowWithItsOwnText()
        ' The & and + in the second text check that the XML reaches the gateway intact through
        ' form encoding.
        Dim Screen As FrmSendPrivateSMSe = SendScreen("Hello Sara & Ali +1")
        Screen.BtnCount.PerformClick()
        ' Two valid rows give 2 points; justcalc only counts, so Gateway.Sent stays empty until
        ' the real send.
        Assert.Equal("عدد النقاط المطلوبة: 2", Screen.LblResult.Text)
        Screen.BtnSend.PerformClick()
        Assert.Equal({"966500000002 أهلا أحمد", "966500000003 Hello Sara & Ali +1"}, Gateway.Sent.Select(Function(M) M.Number & " " & M.Text))
        ' 100 minus the 2 points just sent.
        Assert.Equal("الرصيد : 98", Ribbon.LblBalance.Label)
    End Sub

    <Fact>
    Public Sub SendScreen_PastTheBalanceShowsTheRefusalAndKeepsTheBalance()
        ' 160 * 153 = 24,480 characters, which needs more points than the balance of 100, so the
        ' site refuses the whole send.
        Dim Screen As FrmSendPrivateSMSe = SendScreen(New String("a"c, 160 * 153))
        Screen.BtnSend.PerformClick()
        Assert.Equal("رصيدك غير كاف", Screen.LblResult.Text)
        ' GetBalance still runs after the refusal, and the label stays at 100.
        Assert.Equal("الرصيد : 100", Ribbon.LblBalance.Label)
        Assert.Empty(Gateway.Sent)
    End Sub

    <Fact>
    Public Sub ColumnNames_CrossTheZToAAEdge()
        ' Each case writes column n of row 1 and expects that column's name and the next one: 26
        ' gives Z then AA, 27 gives AA then AB, 52 gives AZ then BA.
        Dim Cases = {({26, "Z", "AA"}), ({27, "AA", "AB"}), ({52, "AZ", "BA"})}
        For Each Expected In Cases
            ' Earlier values stay in place, which is fine because each case moves the last used
            ' column further right.
            App.ActiveSheet.Cells(1, Expected(0)).Value2 = "x"
            Assert.Equal(Expected(1), Globals.SMSAddIn.GetLastColumnName())
            Assert.Equal(Expected(2), Globals.SMSAddIn.GetNextColumnName())
        Next
    End Sub

    <Fact>
    Public Sub SelectRng_FallsBackToA1OnAnAddressThatCantBeParsed()
        ' B2:B4 selects three cells.
        Globals.SMSAddIn.SelectRng("B2", "B4")
        Assert.Equal(3, Globals.SMSAddIn.GetSelectedCellCount())
        ' An unparseable start address makes SelectRng select A1 alone: row 1, column 1, one cell.
        Dim Selected = Globals.SMSAddIn.SelectRng("not a cell", "C3")
        Assert.Equal({1, 1, 1}, {Selected.Row, Selected.Column, Globals.SMSAddIn.GetSelectedCellCount()})
    End Sub
End Class
