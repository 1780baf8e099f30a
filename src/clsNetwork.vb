' Supplies network details for the local machine and finds live hosts on a server's subnet, all
' through shared functions that keep no state between calls. GetMachineName and
' GetMachineIPAddress return the local host name and a single address. GetIPAddresses resolves a
' server, pings it, then pings every host on its /24 range and gathers the hosts that answer into
' a one-table DataSet.
Imports System.Net
Imports System.Net.Sockets

Public Class clsNetwork

    'Get local machine name
    Public Shared Function GetMachineName() As String

        Dim strMachineName As String

        ' If the lookup throws, the error is swallowed and the function returns Nothing.
        Try
            strMachineName = System.Net.Dns.GetHostName()
        Catch ex As Exception

        End Try

        Return strMachineName

    End Function

    'Get local machine IP address
    Public Shared Function GetMachineIPAddress() As String

        Dim strHostName As String
        Dim strReturnIPAddress As String = ""
        Dim strResult As String = ""
        Dim intCounter As Integer
        Dim blnIsNumeric As Boolean = False

        Try

            strHostName = System.Net.Dns.GetHostName()

            Dim aryStrIP() As System.Net.IPAddress

            aryStrIP = System.Net.Dns.GetHostAddresses(strHostName)

            Dim intIPSectionCounter As Integer

            For intIPSectionCounter = 0 To aryStrIP.Length - 1 Step 1

                strResult = aryStrIP(intIPSectionCounter).ToString

                strResult = Replace(strResult, ".", "")
                blnIsNumeric = True

                For intCounter = 0 To strResult.Length - 1 Step 1
                    If IsNumeric(Mid(strResult, intCounter + 1, 1)) = False Then
                        blnIsNumeric = False
                        Exit For
                    End If
                Next

                If blnIsNumeric = True Then
                    Exit For
                End If
            Next

            ' Resolves the host again and takes the index the loop stopped at. If nothing matched,
            ' the index equals Length, the lookup throws, and the Catch leaves the result as "".
            strResult = System.Net.Dns.GetHostAddresses(strHostName)(intIPSectionCounter).ToString
            strReturnIPAddress = strResult

        Catch ex As Exception

        End Try

        Return strReturnIPAddress

    End Function

    'Get all IP Addresses with in the same subnet
    Public Shared Function GetIPAddresses(ByVal strServerName As String) As System.Data.DataSet

        Dim strIPAddAry() As String
        Dim strIPAddress As String
        Dim intCounter As Integer

        'Declare the local datatable to store the list of IP Addresses found
        Dim dtbIPList As New DataTable
        Dim dtcIPAddress As DataColumn = New DataColumn
        Dim dtrIPAddress As DataRow
        Dim dstIPAddress As DataSet

        dtcIPAddress.DataType = GetType(String)
        dtcIPAddress.ColumnName = "IP Address"

        dtbIPList.Columns.Add(dtcIPAddress)

        ' Only the first resolved IPv4 address is used, and its first three octets set the range
        ' scanned.
        strIPAddress = Array.Find(System.Net.Dns.GetHostAddresses(strServerName), Function(ipResolved) ipResolved.AddressFamily = AddressFamily.InterNetwork).ToString
        strIPAddAry = Split(strIPAddress, ".")

        ' An unreachable server, given 200 ms to reply, makes the function return Nothing instead
        ' of an empty DataSet.
        If My.Computer.Network.Ping(strIPAddress, 200) Then

            For intCounter = 1 To 255

                strIPAddress = strIPAddAry(0) & "." & strIPAddAry(1) & "." & strIPAddAry(2) & "." & intCounter

                If My.Computer.Network.Ping(strIPAddress, 500) Then
                    dtrIPAddress = dtbIPList.NewRow()

                    dtrIPAddress("IP Address") = strIPAddress

                    dtbIPList.Rows.Add(dtrIPAddress)
                End If
            Next

            dstIPAddress = New DataSet
            dstIPAddress.Tables.Add(dtbIPList)

        Else
            dstIPAddress = Nothing

        End If

        Return dstIPAddress

    End Function

End Class
