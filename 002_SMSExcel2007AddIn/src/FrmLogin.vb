Public Class FrmLogin

    ''' <summary>
    ''' Connects to the site with the security code, then signs in. The form stays open with the reason
    ''' shown until both succeed; then it closes with OK and SMSManager.User holds the account.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' The first empty field is named before any call to the site.
        Dim Empty As Label = If(TxtSite.Text.Trim = "", LblSite, If(TxtUserName.Text.Trim = "", LblUserName, If(TxtPassword.Text = "", LblPassword, If(TxtSecCode.Text.Trim = "", LblSecCode, Nothing))))
        If Empty IsNot Nothing Then
            LblError.Text = "الرجاء إدخال " & Empty.Text
            Exit Sub
        End If

        SMSManager.Provider.Domain = TxtSite.Text.Trim
        SMSManager.Provider.GetAPI(TxtSecCode.Text.Trim)
        If Not SMSManager.Provider.CanContinue Then
            LblError.Text = SMSManager.Provider.Error
            Exit Sub
        End If

        SMSManager.User.UserName = TxtUserName.Text.Trim
        SMSManager.User.Password = TxtPassword.Text
        If SMSManager.Functions.CheckUser() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            LblError.Text = SMSManager.Provider.Error
        End If
    End Sub
End Class
