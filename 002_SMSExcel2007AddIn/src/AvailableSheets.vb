''' <summary>
''' A worksheet of the active workbook, as ListSheets lists it for a sheet picker.
''' </summary>
Public Class AvailableSheets
    Public Property SheetName As String

    Public Sub New(ByVal SheetName As String)
        Me.SheetName = SheetName
    End Sub

    Public Overrides Function ToString() As String
        Return SheetName
    End Function
End Class
