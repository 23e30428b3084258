''' <summary>
''' The add-in's shared objects, as VSTO generates them beside an add-in.
''' </summary>
Friend NotInheritable Class Globals

    Private Sub New()
    End Sub

    Friend Shared SMSAddIn As SMSAddIn

    Friend Shared Factory As Global.Microsoft.Office.Tools.Excel.ApplicationFactory

    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            Return New ThisRibbonCollection(Factory.GetRibbonFactory())
        End Get
    End Property
End Class
