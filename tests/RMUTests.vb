''' <summary>
''' Checks that frmMain returns addresses comma-joined and puts the 10.x address into NetworkIP.
''' </summary>
Public Class RMUTests

    ' tests/run gives the namespace's veth 110.0.0.5 first, then 10.1.2.3.
    <Fact>
    Public Sub GetIPv4Addresses_TakesThe10NetworkAndListsWhatCameBefore()
        Using form As New RMU.frmMain
            Assert.Equal("110.0.0.5, 10.1.2.3", form.GetIPv4Addresses())
            ' Read only after the call above, which fills it.
            Assert.Equal("10.1.2.3", form.NetworkIP.Text)
        End Using
    End Sub

End Class
