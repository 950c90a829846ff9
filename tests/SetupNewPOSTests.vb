''' <summary>
''' Runs against the CRM stand-in (stubs/) that tests/run starts. Mono's settings provider reads no
''' config file under the test host, so the path the WebServicePath setting gives is set here.
''' </summary>
Public Class SetupNewPOSTests

    ''' <summary>
    ''' xUnit builds a fresh instance of this class for each test, so the service path is set again
    ''' before every test.
    ''' </summary>
    Public Sub New()
        gsWebServicePath = "http://127.0.0.1:8089/"
    End Sub

    ''' <summary>
    ''' Runs LoadTheForm on a new form and passes its result back. The action runs once the form is
    ''' shown. listed receives what the list held at that moment.
    ''' </summary>
    Private Shared Function PickWith(action As Action(Of frmPickRestaurant), ByRef sText As String, ByRef listed As String) As Boolean
        Using form As New frmPickRestaurant
            Dim shown As String = ""
            ' Shown fires after LoadTheForm has filled the list, so the items are read before the
            ' action changes anything.
            AddHandler form.Shown, Sub()
                                       For Each item As ListViewItem In form.ListView1.Items
                                           ' Sub-items 1 and 2 hold the number and the name, so
                                           ' each entry reads like "37 Aux Trois Amis;".
                                           shown &= item.SubItems(1).Text & " " & item.SubItems(2).Text & ";"
                                       Next
                                       action(form)
                                   End Sub
            ' LoadTheForm runs inside the Using block, so the form is disposed only after it
            ' returns and sText has been written back.
            PickWith = form.LoadTheForm(sText, Nothing)
            ' The Shown handler wrote to shown through its closure, so the value is copied out
            ' only after the form has run.
            listed = shown
        End Using
    End Function

    <Fact>
    Public Sub LoadTheForm_ListsNumberedRestaurantsByName_AndReturnsTheDoubleClickedOne()
        Dim sText As String = "", listed As String = ""
        Dim picked As Boolean = PickWith(Sub(form)
                                             ' Index 1 is the second row, which the next assertion
                                             ' shows is 215 Chez Marcel, so sText must come back
                                             ' as "215".
                                             form.ListView1.Items(1).Selected = True
                                             ' OnDoubleClick is protected, so reflection is used
                                             ' to raise DoubleClick on the list as a user's
                                             ' double-click would.
                                             GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.ListView1, {EventArgs.Empty})
                                         End Sub, sText, listed)
        ' The rows come back ordered by name (37, 215, 102), not by number.
        Assert.Equal("37 Aux Trois Amis;215 Chez Marcel;102 Le Petit Bistro;", listed)
        Assert.True(picked)
        Assert.Equal("215", sText)

        ' The sentinel "kept" shows that closing without a pick returns False and leaves sText
        ' untouched.
        sText = "kept"
        Assert.False(PickWith(Sub(form) form.Close(), sText, listed))
        Assert.Equal("kept", sText)
    End Sub

    <Fact>
    Public Sub RESTCheck_TrueWhenTheServiceAnswers_FalseWhenNothingListens()
        Assert.True(RESTCheck())
        Dim sPath As String = gsWebServicePath
        Try
            gsWebServicePath = "http://127.0.0.1:9/"
            Assert.False(RESTCheck())
        Finally
            gsWebServicePath = sPath
        End Try
    End Sub

    <Fact>
    Public Sub RESTInsertAndUpdates_AreReadBackThroughRESTBigGet()
        ' Deleting id 7 first lets the insert succeed however often the test is rerun.
        RESTUpdateFromQuery("DELETE FROM users WHERE id = 7")
        Dim values As New Specialized.NameValueCollection From {{"id", "7"}, {"user_name", "o'neil"}, {"last_name", "O'Neil"}}
        Assert.Equal("1", RESTInsert("users", values))
        ' The value holds both quote kinds, so quoting must survive both the update and the
        ' read-back.
        Assert.Equal("1", RESTUpdate("users", 7, New Specialized.NameValueCollection From {{"first_name", "Jo ""JJ"" 'J'"}}))
        Assert.Equal("1", RESTUpdateFromQuery("UPDATE users SET status = 'Inactive' WHERE id = 7"))

        Dim dt As DataTable = RESTBigGet("SELECT user_name, first_name, last_name, status FROM users WHERE id = 7")
        Assert.Equal(1, dt.Rows.Count)
        ' ItemArray follows the SELECT column order, so all four written values are checked in one
        ' assertion.
        Assert.Equal({"o'neil", "Jo ""JJ"" 'J'", "O'Neil", "Inactive"}, dt.Rows(0).ItemArray)
    End Sub

    <Fact>
    Public Sub RESTRequest_PostsJsonWithTheMethodAndReturnsTheReply()
        Dim reply As String = RESTRequest(New Uri(gsWebServicePath & "info.php?uid=1"), Text.Encoding.UTF8.GetBytes("{""uid"":1}"), Method_enum.POST_en)
        Assert.Contains("""user_name"":""admin""", reply)
        ' An empty body with GET must give the same reply as the JSON POST.
        Assert.Contains("""user_name"":""admin""", RESTRequest(New Uri(gsWebServicePath & "info.php?uid=1"), New Byte() {}, Method_enum.GET_en))
    End Sub

    <Fact>
    Public Sub RESTGetToDataTable_ReadsTheUserFromItsURL_WithCommasAndBracesInValues()
        RESTUpdateFromQuery("DELETE FROM users WHERE id = 8")
        ' The last name holds commas, braces and brackets, which also delimit JSON, so the parse
        ' must keep quoted strings whole.
        RESTInsert("users", New Specialized.NameValueCollection From {{"id", "8"}, {"user_name", "anne"}, {"last_name", "Martin, {Jr.} [2]"}})
        Dim dt As DataTable = RESTGetToDataTable(gsWebServicePath & "info.php?uid=8")
        Assert.Equal({"id", "user_name", "first_name", "last_name", "status"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("anne", dt.Rows(0)("user_name"))
        Assert.Equal("Martin, {Jr.} [2]", dt.Rows(0)("last_name"))
    End Sub

    <Fact>
    Public Sub DataTableToText_JoinsEveryColumnAndRow_AndEmptyGivesEmpty()
        Dim dt As New DataTable
        dt.Columns.Add("id")
        dt.Columns.Add("name")
        dt.Columns.Add("number")
        dt.Rows.Add("x", "Chez Marcel", "215")
        dt.Rows.Add("y", "Le Petit Bistro", "102")
        ' Fields are joined by "^%^%" and rows by "^^%^", with no header row: "x", "Chez Marcel"
        ' and "215" become "x^%^%Chez Marcel^%^%215".
        Assert.Equal("x^%^%Chez Marcel^%^%215^^%^y^%^%Le Petit Bistro^%^%102", DataTableToText(dt))
        Assert.Equal("", DataTableToText(New DataTable))
    End Sub

    <Fact>
    Public Sub WriteToErrorLog_AppendsAnEntry()
        Dim sMessage As String = "test " & Guid.NewGuid().ToString()
        Assert.True(WriteToErrorLog("modTest", "TestRoutine", sMessage, 12))
        ' The GUID makes the message unique, so Contains finds this run's entry even when the log
        ' already holds older ones.
        Assert.Contains("Module Name: modTest" & vbCrLf & "Routine: TestRoutine" & vbCrLf & "Line Number: 12" & vbCrLf & "Message: " & sMessage, IO.File.ReadAllText(gsErrorLogFile))
    End Sub

End Class
