''' <summary>
''' Shows a modal list of accounts whose reference number is above zero, sorted by name, and returns
''' the reference number of the one the user double-clicks. LoadTheForm clears the result flag,
''' fills the list through LoadMyList, then blocks in ShowDialog. The double-click handler sets mbOK
''' and closes the form, after which LoadTheForm reads the selected row. Failures are written to the
''' error log, and the caller sees False.
''' </summary>
Public Class frmPickRestaurant

    Private msModuleName As String = "frmPickRestaurant"

    ''' <summary>
    ''' Set only by the double-click handler and read after ShowDialog returns; it is the only
    ''' signal that a row was picked.
    ''' </summary>
    Dim mbOK As Boolean = False

    Private Sub frmPickRestaurant_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Returns True and overwrites sText only when a row was double-clicked; closing the form any
    ''' other way leaves sText as it was.
    ''' </summary>
    Public Function LoadTheForm(ByRef sText As String, ByRef CallingForm As Form) As Boolean

        Dim bErrCode As Boolean = False

        Try

            'this is the only return.  When you click OK. 
            mbOK = False

            'you have to load it so REST wont crash
            LoadMyList()
            'do you know if the show dialog waits for everything?
            Me.ShowDialog(CallingForm)
            If mbOK Then
                bErrCode = True
                'must populate the return variable before it departs!
                sText = ListView1.SelectedItems(0).SubItems(1).Text
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadTheForm", ex.Message, Erl)
        End Try

        Return bErrCode

    End Function
    Private Sub LoadMyList()

        Dim dt As DataTable = New DataTable

        Try

            Dim drA As DataRow
            Dim lviItem As ListViewItem
            Dim sSQL As String

            ListView1.Items.Clear()

            sSQL = ""
            sSQL &= "SELECT `accounts`.`name`, `accounts_cstm`.`reference_number_c` "
            sSQL &= "FROM `sugarcrm`.`accounts` "
            sSQL &= "INNER JOIN `sugarcrm`.`accounts_cstm` ON (`accounts`.`id` = `accounts_cstm`.`id_c`) "
            sSQL &= "WHERE (`accounts_cstm`.`reference_number_c` >0) "
            sSQL &= "ORDER BY `accounts`.`name` ASC; "

            dt = RESTBigGet(sSQL)

            If dt.Rows.Count > 0 Then

                For Each drA In dt.Rows

                    ' The item text is left blank, so SubItems(1) holds the reference number and
                    ' SubItems(2) the name; LoadTheForm reads index 1.
                    lviItem = ListView1.Items.Add("")
                    lviItem.SubItems.Add(drA("reference_number_c").ToString)
                    lviItem.SubItems.Add(drA("name").ToString)

                Next

            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadMyList", ex.Message, Erl)
        Finally
            dt.Dispose()
            dt = Nothing
        End Try

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Try
            ' Double-clicking empty space selects nothing, so this guard keeps mbOK False and
            ' makes sure SelectedItems(0) exists when LoadTheForm reads it.
            If ListView1.SelectedItems.Count > 0 Then
                mbOK = True
                Me.Close()
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ListView1_DoubleClick", ex.Message, Erl)
        End Try
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub
End Class
