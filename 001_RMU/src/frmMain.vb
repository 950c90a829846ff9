Imports System.Net
Imports System.Net.Sockets

Public Class frmMain

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            Dim ipAddress As String
            ipAddress = GetIPv4Addresses()
            If NetworkIP.Text = "0.0.0.0" Then
                MsgBox("Pas trouvé le RMU / Could not find RMU" & vbNewLine & "Net: " & ipAddress)
            Else
                Dim rmuurl As String
                rmuurl = NetworkIP.Text.Substring(0, InStrRev(NetworkIP.Text, ".")) & "81"
                Process.Start("http://" & rmuurl)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Runs on every path, errors included.
            Me.Close()
            End
        End Try
    End Sub
    ''' <summary>
    ''' Resolves this machine's own host name and builds a comma-separated list of its IPv4
    ''' addresses. It stops at the first address beginning "10.", which it also writes into
    ''' NetworkIP.Text; the load handler reads that field.
    ''' </summary>
    Public Function GetIPv4Addresses() As String
        Dim IPs As String = ""
        Dim counter As Integer
        Try
            counter = 0
            Dim strHostName As String = System.Net.Dns.GetHostName()
            Dim iphe As IPHostEntry = System.Net.Dns.GetHostEntry(strHostName)

            ' Loop through the AddressList to obtain the ipv4 IP address  
            For Each ipheal As IPAddress In iphe.AddressList
                If ipheal.AddressFamily = AddressFamily.InterNetwork Then
                    ' The counter counts only IPv4 entries, so ", " goes between entries and never
                    ' before the first.
                    If counter = 0 Then
                        IPs = ipheal.ToString()
                    Else
                        IPs = IPs & ", " & ipheal.ToString()
                    End If
                    ' InStr is 1-based, so the cut keeps the first dot; 110.x yields "110." and
                    ' does not match.
                    Dim firstOctet As String = ipheal.ToString().Substring(0, InStr(ipheal.ToString(), ".")).Trim()
                    If firstOctet = "10." Then
                        NetworkIP.Text = ipheal.ToString()
                        Exit For
                    End If
                    counter = counter + 1
                End If
            Next

        Catch ex As Exception

        End Try
        ' Any exception from the lookup is swallowed, so the caller gets whatever was collected,
        ' possibly an empty string.
        GetIPv4Addresses = IPs

    End Function
End Class
