''' <summary>
''' Shows the signed-in account's name, email, mobile, Balance and HangedBalance, each read from
''' SMSManager.User once on load, so the values do not refresh while the form stays open.
''' </summary>
Public Class FrmAccountInfo

    Private Sub FrmAccountInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LblName.Text = "الاسم : " & SMSManager.User.Name
        LblEmail.Text = "البريد الإلكتروني : " & SMSManager.User.Email
        LblMobile.Text = "الجوال : " & SMSManager.User.Mobile
        LblBalance.Text = "الرصيد : " & SMSManager.User.Balance.ToString
        LblHangedBalance.Text = "الرصيد المعلق : " & SMSManager.User.HangedBalance.ToString
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
End Class
