''' <summary>
''' Sends SQL text and JSON requests to a web service whose base address comes from the application
''' settings, and turns the replies into DataTables. The SQL methods post their statement in a form
''' field named "sSelect" to a PHP endpoint on that base path. Replies from bigget.php arrive in a
''' delimited text format that TextToDataTable reads, and JSON replies are parsed by
''' ConvertJSONToDataTable through a regex-based splitter. Before each request, every method sets
''' process-wide ServicePointManager options. Failures are written to WriteToErrorLog and the caller
''' gets an empty string or an empty DataTable, while RESTCheck keeps a retry counter in module
''' state that lasts across calls.
''' </summary>
Module modREST
    ''' <summary>
    ''' Passed as the first argument to WriteToErrorLog in every catch block of this module.
    ''' </summary>
    Private msModuleName As String = "modREST"
    ''' <summary>
    ''' Retry budget for RESTCheck, shared by all calls: it starts at 10, is reset to 5 after a
    ''' success or after the budget runs out, and is never reset to 10 again.
    ''' </summary>
    Private iCheck As Integer = 10

    ''' <summary>
    ''' Read once when the module is first used; endpoint URLs are built by appending a file name to
    ''' it, so it must end with a path separator.
    ''' </summary>
    Public gsWebServicePath As String = My.Settings.WebServicePath

    Public Enum RestModule_enum
        Version
    End Enum

    Public Enum Method_enum
        GET_en
        POST_en
        PUT_e
        PATCH_e
        DELETE_e
        HEAD_e
        OPTION_e
    End Enum

    ''' <summary>
    ''' Returns "" for any value not listed in the Select Case.
    ''' </summary>
    Private Function ModuleFileName(ByVal MyModule As RestModule_enum) As String

        Dim sFileName As String = ""

        Try

            Select Case MyModule
                Case RestModule_enum.Version
                    sFileName = "get.php"

            End Select

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SqlStatementForMyModule", ex.Message)
        End Try

        Return sFileName

    End Function


    ''' <summary>
    ''' Writes the values of each row with "^%^%" between columns and "^^%^" between rows, and no
    ''' header row; for example, rows (1,"a") and (2,"b") give "1^%^%a^^%^2^%^%b". A table with no
    ''' rows returns "".
    ''' </summary>
    Public Function DataTableToText(ByRef dt As DataTable) As String

        Dim sResults As String = ""

        Try
            If dt.Rows.Count > 0 Then

                ' Declared outside the row loop so that it collects every row into one string.
                Dim myLine As String = ""
                For iRows As Integer = 0 To dt.Rows.Count - 1

                    Dim iCol As Integer
                    For iCol = 0 To dt.Columns.Count - 1
                        myLine = myLine & dt.Rows(iRows)(iCol).ToString & "^%^%"
                    Next

                    ' Drops the trailing column separator; with zero columns the length goes
                    ' negative, the exception is logged and "" is returned.
                    myLine = myLine.Substring(0, Len(myLine) - 4)

                    myLine = myLine & "^^%^"

                Next

                ' Drops the row separator after the last row.
                myLine = myLine.Substring(0, Len(myLine) - 4)
                sResults = myLine

            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DataTableToText", ex.Message)
        End Try

        Return sResults

    End Function


    ''' <summary>
    ''' Posts the statement to bigget.php and parses the reply, whose first segment must hold the
    ''' column names; on any failure the table comes back with no columns.
    ''' </summary>
    Public Function RESTBigGet(sSQL As String) As DataTable

        Dim sResponse As String = ""
        Dim dt As New DataTable

        Try

            Dim URI As String = gsWebServicePath & "bigget.php"

            Using wc As New System.Net.WebClient
                ' These ServicePointManager settings apply to the whole process, so they also
                ' affect requests made elsewhere after this call.
                System.Net.ServicePointManager.Expect100Continue = True
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12 Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls
                System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
                Dim data As New System.Collections.Specialized.NameValueCollection()
                data.Add("sSelect", sSQL)
                ' UploadValues sends the collection as a form-encoded POST body and returns the
                ' raw reply bytes, which are decoded as UTF-8.
                Dim response As Byte() = wc.UploadValues(URI, "POST", data)
                sResponse = System.Text.Encoding.UTF8.GetString(response)
                dt = TextToDataTable(sResponse)
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTBigGet", ex.Message)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Accepts a server certificate only when the platform reports no SSL policy errors.
    ''' </summary>
    Public Function ValidateRemoteCertificate(sender As Object, certificate As Security.Cryptography.X509Certificates.X509Certificate, chain As Security.Cryptography.X509Certificates.X509Chain, sslPolicyErrors As Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Returns True only when check.php replies with exactly "2". Any other reply or exception uses
    ''' up one unit of iCheck and calls the method again. From the starting value of 10, a server
    ''' that keeps failing gets 10 requests before False comes back; later calls get 5.
    ''' </summary>
    Public Function RESTCheck() As Boolean

        RESTCheck = False

        Try

            Dim URI As String = gsWebServicePath & "check.php"

            Using wc As New System.Net.WebClient
                System.Net.ServicePointManager.Expect100Continue = True
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12 Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls
                System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
                Dim sResult As String = wc.DownloadString(URI)
                If sResult = "2" Then
                    iCheck = 5
                    RESTCheck = True
                Else
                    iCheck = iCheck - 1
                    ' In a single-line If, both statements after Then run only when the condition
                    ' holds, so the reset and the exit happen together, leaving the False result.
                    If iCheck <= 0 Then iCheck = 5 : Exit Function
                    RESTCheck = RESTCheck()
                End If
            End Using

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTCheck", ex.Message)
            ' An exception uses up an attempt in the same way as a wrong reply.
            iCheck = iCheck - 1
            If iCheck <= 0 Then iCheck = 5 : Exit Function
            RESTCheck = RESTCheck()
        End Try

    End Function


    ''' <summary>
    ''' Builds an INSERT in which each value is single-quoted with embedded single quotes doubled,
    ''' while table and column names are used as given. For example, Name=O'Neil and Qty=3 give
    ''' INSERT INTO T (Name, Qty) VALUES ('O''Neil', '3'). The reply text is returned unchanged.
    ''' </summary>
    Public Function RESTInsert(sTableName As String, NamesAndValues As Specialized.NameValueCollection) As String

        Dim sResponse As String = ""

        Dim sql As String
        Dim sColumns As String = ""
        Dim sValues As String = ""


        Try

            Dim URI As String = gsWebServicePath & "insert.php"

            Using wc As New System.Net.WebClient
                System.Net.ServicePointManager.Expect100Continue = True
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12 Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls
                System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate


                sColumns = ""
                sValues = ""

                For Each item In NamesAndValues.Keys
                    sColumns = sColumns & item & ", "
                    ' A key whose value is Nothing throws here, so no request is sent and "" is
                    ' returned.
                    sValues = sValues & "'" & NamesAndValues.Item(item).ToString.Replace("'", "''") & "', "
                Next

                ' Removes the final ", "; an empty collection makes this throw, and the error is
                ' logged.
                sColumns = sColumns.Substring(0, Len(sColumns) - 2)
                sValues = sValues.Substring(0, Len(sValues) - 2)

                sql = ""

                sql = sql & " INSERT INTO " & sTableName & " "
                sql = sql & " (" & sColumns & ")  "
                sql = sql & " VALUES (" & sValues & ") "


                Dim data As New System.Collections.Specialized.NameValueCollection()
                data.Add("sSelect", sql)
                Dim response As Byte() = wc.UploadValues(URI, "POST", data)
                sResponse = System.Text.Encoding.UTF8.GetString(response)

            End Using

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTPost", ex.Message)
        End Try

        Return sResponse

    End Function


    ''' <summary>
    ''' Builds an UPDATE that sets each column to a double-quoted value, with embedded double quotes
    ''' doubled, so that A"B becomes "A""B". The row is selected by WHERE ID = the given number.
    ''' </summary>
    Public Function RESTUpdate(sTableName As String, ID As Long, NamesAndValues As Specialized.NameValueCollection) As String

        Dim sResponse As String = ""

        Dim sql As String
        Dim sColumnsAndValues As String = ""


        Try

            Dim URI As String = gsWebServicePath & "update.php"

            Using wc As New System.Net.WebClient
                System.Net.ServicePointManager.Expect100Continue = True
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12 Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls
                System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate

                sColumnsAndValues = ""

                For Each item In NamesAndValues.Keys
                    sColumnsAndValues = sColumnsAndValues & item & " = " & """" & NamesAndValues.Item(item).ToString.Replace("""", """""") & """, "
                Next

                ' Removes the final ", "; an empty collection throws here, and the method returns
                ' "".
                sColumnsAndValues = sColumnsAndValues.Substring(0, Len(sColumnsAndValues) - 2)

                sql = ""
                sql = sql & " UPDATE " & sTableName & " SET "
                sql = sql & " " & sColumnsAndValues & " "
                sql = sql & " WHERE ID = " & ID

                Dim data As New System.Collections.Specialized.NameValueCollection()
                data.Add("sSelect", sql)
                Dim response As Byte() = wc.UploadValues(URI, "POST", data)
                sResponse = System.Text.Encoding.UTF8.GetString(response)

            End Using

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTPost", ex.Message)
        End Try

        Return sResponse

    End Function


    ''' <summary>
    ''' Sends the caller's statement to update.php exactly as it is, with no quoting added.
    ''' </summary>
    Public Function RESTUpdateFromQuery(sQuery As String) As String

        Dim sResponse As String = ""

        Try

            Dim URI As String = gsWebServicePath & "update.php"
            Using wc As New System.Net.WebClient
                System.Net.ServicePointManager.Expect100Continue = True
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12 Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls
                System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate

                Dim data As New System.Collections.Specialized.NameValueCollection()
                data.Add("sSelect", sQuery)
                Dim response As Byte() = wc.UploadValues(URI, "POST", data)
                sResponse = System.Text.Encoding.UTF8.GetString(response)
            End Using

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTPost", ex.Message)
        End Try

        Return sResponse

    End Function


    ''' <summary>
    ''' Reads the format that bigget.php returns. The first "^^%^" segment gives the column names
    ''' and each later segment becomes a row of strings. Empty text still splits into one segment,
    ''' so it yields one column and no rows. A row with more values than columns throws, and rows
    ''' after it are not added.
    ''' </summary>
    Private Function TextToDataTable(sText As String) As DataTable

        Dim dt As New DataTable

        Try

            Dim rows As String() = sText.Split(New String() {"^^%^"}, StringSplitOptions.None)

            If rows.Length > 0 Then

                For i As Integer = 0 To rows.Length - 1
                    Dim columnValues As String() = rows(i).Split(New String() {"^%^%"}, StringSplitOptions.None)

                    ' Add Columns From First Row
                    If i = 0 Then
                        For k As Integer = 0 To columnValues.Length - 1
                            dt.Columns.Add(columnValues(k))
                        Next
                    Else
                        dt.Rows.Add(columnValues)
                    End If
                Next

            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "TextToDataTable", ex.Message, Erl)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Maps the enum to the HTTP verb text; OPTION_e becomes "OPTIONS", and an unlisted value gives
    ''' "".
    ''' </summary>
    Public Function MethodName(MyMethod As Method_enum) As String

        Dim sMethodName As String = ""

        Try

            Select Case MyMethod
                Case Method_enum.DELETE_e
                    sMethodName = "DELETE"
                Case Method_enum.GET_en
                    sMethodName = "GET"
                Case Method_enum.HEAD_e
                    sMethodName = "HEAD"
                Case Method_enum.OPTION_e
                    sMethodName = "OPTIONS"
                Case Method_enum.PATCH_e
                    sMethodName = "PATCH"
                Case Method_enum.POST_en
                    sMethodName = "POST"
                Case Method_enum.PUT_e
                    sMethodName = "PUT"


            End Select

            Return sMethodName

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "MethodName", ex.Message)
        End Try

        Return sMethodName

    End Function

    ''' <summary>
    ''' Sends jsonDataBytes as a JSON body for every verb except GET and HEAD, then reads the whole
    ''' reply as text. A non-success HTTP status makes GetResponse throw, so the caller gets ""
    ''' after the error is logged.
    ''' </summary>
    Public Function RESTRequest(uri As Uri, jsonDataBytes As Byte(), MyMethod As Method_enum) As String

        Dim sResponse As String = ""

        Try

            Dim contentType As String = "application/json"
            System.Net.ServicePointManager.Expect100Continue = True
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12 Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate

            Dim request = Net.WebRequest.Create(uri)
            request.ContentType = contentType
            request.Method = MethodName(MyMethod)
            ' GET and HEAD carry no body
            If MyMethod <> Method_enum.GET_en AndAlso MyMethod <> Method_enum.HEAD_e Then
                ' ContentLength has to be set before GetRequestStream is opened; if the array is
                ' Nothing, the call fails and is logged.
                request.ContentLength = jsonDataBytes.Length
                Dim stream = request.GetRequestStream()
                stream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
                stream.Close()
            End If
            Dim responseStream = request.GetResponse().GetResponseStream()
            Dim reader = New IO.StreamReader(responseStream)
            Dim outText = reader.ReadToEnd()
            reader.Close()
            responseStream.Close()

            sResponse = outText

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SendRequest", ex.Message)
        End Try

        Return sResponse

    End Function


    ''' <summary>
    ''' Downloads JSON from the full URL given and returns it as a table with string columns; a
    ''' parse or network error leaves an empty table.
    ''' </summary>
    Public Function RESTGetToDataTable(sURL As String) As DataTable

        Dim dt As New DataTable

        Try

            Using wc As New System.Net.WebClient
                System.Net.ServicePointManager.Expect100Continue = True
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12 Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls
                System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
                Dim json As String = wc.DownloadString(sURL)

                dt = ConvertJSONToDataTable(json)
            End Using


        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RESTGetToDataTable", ex.Message)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Parses a flat array of flat objects. Brackets outside strings are removed, the text is split
    ''' into objects at "}", and each object is split into "key":value items. Tracing
    ''' [{"a":1,"b":"x"},{"a":2,"b":"y"}] gives columns a and b and the rows (1,x) and (2,y).
    ''' </summary>
    Private Function ConvertJSONToDataTable(ByVal jsonString As String) As DataTable

        Dim dt As New DataTable

        ' Joining the pieces drops every "[" and "]" that is outside a quoted string; the brackets
        ' are escaped because they go into a regex character class.
        Dim json As String = String.Join("", SplitOutsideStrings(jsonString, "\[\]"))

        Dim curlyBracket() = SplitOutsideStrings(json, "}")
        Dim colNames As New List(Of String)

        For Each cBrack As String In curlyBracket
            Dim items() = SplitOutsideStrings(cBrack, ",{}")
            For Each item As String In items
                Try
                    Dim iPos As Integer = item.IndexOf(":")

                    ' iPos - 1 cuts off the closing quote of the key, so "a":1 gives "a before the
                    ' quotes are removed. An item with no colon throws, and the rethrown exception
                    ' reaches the catch in RESTGetToDataTable.
                    Dim columnName As String = item.Substring(0, iPos - 1)
                    If Not colNames.Contains(columnName) Then
                        colNames.Add(columnName.Replace("\""", """").Replace("""", ""))
                    End If
                Catch ex As Exception
                    Throw New Exception(String.Format("Error Parsing Column Name : {0}", item))
                End Try
            Next

            ' Only the first object supplies column names, so a key that appears only in later
            ' objects fails at row.Item and is logged and skipped.
            Exit For

        Next

        For Each colName As String In colNames

            dt.Columns.Add(colName)

        Next


        For Each curBrack As String In curlyBracket
            Dim items() = SplitOutsideStrings(curBrack, ",{}")

            Dim row As DataRow
            row = dt.NewRow()
            For Each item As String In items
                Try
                    Dim iPos As Integer = item.IndexOf(":")

                    Dim columnName As String = item.Substring(0, iPos - 1).Replace("\""", """").Replace("""", "")
                    ' Everything after the first colon is the value, so "t":"10:30" keeps 10:30.
                    ' Quotes are removed and \/ becomes /, but other escapes stay as they are.
                    Dim colVal As String = item.Substring(iPos + 1).Replace("\""", """").Replace("""", "").Replace("\/", "/")

                    row.Item(columnName) = colVal

                Catch ex As Exception
                    WriteToErrorLog(msModuleName, "ConvertJSONToDataTable", ex.Message)
                End Try

            Next

            ' A piece made only of separators, such as a lone comma between objects, has no items
            ' and adds no row.
            If items.Length > 0 Then
                dt.Rows.Add(row)
            End If

        Next

        Return dt

    End Function

    ''' <summary>
    ''' The separators are placed inside a regex character class next to the quote character, so
    ''' characters with special meaning there must be escaped by the caller. A quote that is never
    ''' closed matches neither alternative and is skipped.
    ''' </summary>
    Private Function SplitOutsideStrings(sText As String, sSeparators As String) As String()
        ' The non-empty pieces between the separators; a quoted string stays whole, whatever it holds
        Return Text.RegularExpressions.Regex.Matches(sText, "(?:""(?:[^""\\]|\\.)*""|[^""" & sSeparators & "])+").Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Value).ToArray()
    End Function

End Module
