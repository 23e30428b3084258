Public Class FrmSendPrivateSMSe

    Private ReadOnly Info As New ApplicationServices.AssemblyInfo(GetType(FrmSendPrivateSMSe).Assembly)

    Private Sub FrmSendPrivateSMSe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CmbSheets.Items.AddRange(Globals.SMSAddIn.ListSheets().ToArray)
        For Each Sndr As SMSManager.Sender In SMSManager.Senders.GetActivated()
            CmbSender.Items.Add(Sndr.SenderName)
        Next
        If CmbSender.Items.Count > 0 Then CmbSender.SelectedIndex = 0
        If CmbSheets.Items.Count > 0 Then CmbSheets.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The sheet helpers resolve addresses against the active sheet, so the chosen sheet is activated and
    ''' its columns, up to the last used one, are offered.
    ''' </summary>
    Private Sub CmbSheets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbSheets.SelectedIndexChanged
        For Each Sheet As Microsoft.Office.Interop.Excel.Worksheet In Globals.SMSAddIn.Application.Worksheets
            If Sheet.Name = CmbSheets.Text Then Sheet.Activate()
        Next
        CmbNumbers.Items.Clear()
        CmbMessages.Items.Clear()
        Dim LastColumn As String = Globals.SMSAddIn.GetLastColumnName()
        For Each First As Char In " ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            For Each Second As Char In "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
                CmbNumbers.Items.Add((First & Second).Trim)
                CmbMessages.Items.Add((First & Second).Trim)
                If (First & Second).Trim = LastColumn Then Exit Sub
            Next
        Next
    End Sub

    ''' <summary>
    ''' Reads the chosen columns down the used area into a form-encoded DataSet XML, one row per message
    ''' with its number, text and sender. Rows whose number is not a number (a header, an empty cell) are
    ''' left out; Nothing when no row is left.
    ''' </summary>
    Private Function ReadMessages() As String
        Dim LastRow As Integer = Globals.SMSAddIn.Application.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell).Row
        Dim Numbers As Microsoft.Office.Interop.Excel.Range = Globals.SMSAddIn.SelectRng(CmbNumbers.Text & "1", CmbNumbers.Text & LastRow)
        Dim Texts As Microsoft.Office.Interop.Excel.Range = Globals.SMSAddIn.GetRng(CmbMessages.Text & "1", CmbMessages.Text & LastRow)
        Dim Table As New DataTable("Message")
        Table.Columns.Add("Number")
        Table.Columns.Add("Text")
        Table.Columns.Add("Sender")
        For Row As Integer = 1 To Globals.SMSAddIn.GetSelectedCellCount()
            Dim Number As String = "" & Numbers(Row, 1).Value2
            If SMSManager.Mobile.IsTrueNumber(Number) Then
                Table.Rows.Add(Number, "" & Texts(Row, 1).Value2, CmbSender.Text)
            End If
        Next
        If Table.Rows.Count = 0 Then
            LblResult.Text = "لا توجد أرقام صحيحة في العمود المختار"
            Return Nothing
        End If
        Dim Data As New DataSet("SMS")
        Data.Tables.Add(Table)
        Return Data.GetXml()
    End Function

    ''' <summary>
    ''' The message of the site's XML reply, or the reply itself when it is not XML.
    ''' </summary>
    Private Shared Function ReplyMessage(ByVal Reply As String) As String
        Try
            Dim Data As New DataSet
            Data.ReadXml(New IO.StringReader(Reply))
            Return Data.Tables(0).Rows(0)(1).ToString
        Catch ex As Exception
            Return Reply
        End Try
    End Function

    Private Sub BtnCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCount.Click
        Dim XMLstring As String = ReadMessages()
        If XMLstring Is Nothing Then Exit Sub
        LblResult.Text = ReplyMessage(SMSManager.SMS.SendPrivate(Info.Title, Info.Version.ToString, XMLstring, "Excel", justcalc:="1"))
    End Sub

    Private Sub BtnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSend.Click
        Dim XMLstring As String = ReadMessages()
        If XMLstring Is Nothing Then Exit Sub
        LblResult.Text = ReplyMessage(SMSManager.SMS.SendPrivate(Info.Title, Info.Version.ToString, XMLstring, "Excel"))
        SMSManager.Functions.GetBalance()
        Globals.Ribbons.Ribbon1.LblBalance.Label = "الرصيد : " & SMSManager.User.Balance.ToString
    End Sub
End Class
