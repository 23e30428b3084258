Module Module1
    ''' <summary>
    ''' The signed-in user's id, stored by the ribbon's sign-in.
    ''' </summary>
    Public UserID As Integer
End Module
