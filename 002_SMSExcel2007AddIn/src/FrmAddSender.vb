''' <summary>
''' Manages the account's sender names. ListSenders rebuilds the list from
''' SMSManager.Senders.GetSenders on load and after every add or activate call, and stores each
''' Sender object in its item's Tag. Adding needs a non-blank trimmed name. Activating needs a
''' selected item, whose Tag supplies the ID sent with the typed code. Each call's returned text is
''' shown in LblResult unchanged.
''' </summary>
Public Class FrmAddSender

    Private Sub FrmAddSender_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListSenders()
    End Sub

    ''' <summary>
    ''' Lists the account's sender names with their state and whether each is the default.
    ''' </summary>
    Private Sub ListSenders()
        LstSenders.Items.Clear()
        For Each Sndr As SMSManager.Sender In SMSManager.Senders.GetSenders()
            Dim Item As ListViewItem = LstSenders.Items.Add(Sndr.SenderName)
            Item.SubItems.Add(Sndr.State)
            Item.SubItems.Add(If(Sndr.ISDefult, "نعم", "لا"))
            Item.Tag = Sndr
        Next
    End Sub

    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        If TxtSenderName.Text.Trim = "" Then
            LblResult.Text = "الرجاء إدخال اسم المرسل"
            Exit Sub
        End If
        ' The site sends the new name's activation code to the account's mobile.
        LblResult.Text = SMSManager.Senders.AddSender(TxtSenderName.Text.Trim, "string")
        ListSenders()
    End Sub

    Private Sub BtnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnActivate.Click
        If LstSenders.SelectedItems.Count = 0 Then
            LblResult.Text = "الرجاء اختيار اسم المرسل"
            Exit Sub
        End If
        ' Tag is typed Object, so ID is resolved at run time; this holds because ListSenders puts
        ' a Sender in every Tag.
        LblResult.Text = SMSManager.Senders.ActivateSender(LstSenders.SelectedItems(0).Tag.ID.ToString, TxtActiveCode.Text.Trim)
        ListSenders()
    End Sub
End Class
