Module modMain

    ''' <summary>
    ''' Shows the restaurant list and, once one is picked, its number.
    ''' </summary>
    Public Sub Main()
        Dim sNumber As String = ""
        If frmPickRestaurant.LoadTheForm(sNumber, Nothing) Then MsgBox(sNumber)
    End Sub

End Module
