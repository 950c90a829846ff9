' Writes error records from catch blocks to a text log beside the executable. WriteToErrorLog
' builds one multi-line record, echoes it to the debug output, then appends it to the file at
' gsErrorLogFile, creating the file on first use.
Imports System.IO

Module modErrorHandling

    Public gsErrorLogFile As String = My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & "_ErrorLog.txt"

    Public Function WriteToErrorLog(ByVal sModuleName As String, ByVal sRoutine As String, ByVal sText As String, Optional ByVal ERL As Long = 0) As Boolean

        Dim bErrCode As Boolean = False

        Try

            Dim InfoWrite As String
            Dim txtStream As StreamWriter
            Dim File As System.IO.FileInfo

            InfoWrite = ""
            InfoWrite = InfoWrite & "Date/Time: " & Format(Now, "yyyy-MM-dd HH:mm:ss") & vbCrLf
            InfoWrite = InfoWrite & "Module Name: " & sModuleName & vbCrLf
            InfoWrite = InfoWrite & "Routine: " & sRoutine & vbCrLf
            ' Callers pass Erl, which reports 0 when the code has no numbered line labels.
            InfoWrite = InfoWrite & "Line Number: " & ERL & vbCrLf
            InfoWrite = InfoWrite & "Message: " & sText & vbCrLf
            InfoWrite = InfoWrite & "----------------------------------------------" & vbCrLf & vbCrLf

            Debug.Print(InfoWrite)


            File = New System.IO.FileInfo(gsErrorLogFile)

            If File.Exists Then
                'If File is there then append some new lines
                'Append info to the existing file
                txtStream = System.IO.File.AppendText(gsErrorLogFile)
            Else
                'Else create the File
                txtStream = System.IO.File.CreateText(gsErrorLogFile)
            End If

            ' This extra line break, after the two that end the separator, leaves two blank lines
            ' between records.
            txtStream.Write(InfoWrite & vbCrLf)
            txtStream.Flush()

            txtStream.Close()
            txtStream = Nothing

            bErrCode = True

        Catch ex As Exception
            bErrCode = False
        End Try

        Return bErrCode

    End Function

End Module
