''' <summary>
''' The network and serial port helpers, the user input form and CleanString.
''' </summary>
Public Class HelperTests

    <Fact>
    Public Sub NetworkHelpersFindThisMachineAndTheHostsThatAnswer()
        ' The expected values come from the running machine rather than fixed text, except the
        ' loopback address, so the test holds whatever the host is named.
        Assert.Equal(Net.Dns.GetHostName(), clsNetwork.GetMachineName())
        ' Inside the loopback-only namespace of the test command the host name resolves to loopback.
        Assert.Equal("127.0.0.1", clsNetwork.GetMachineIPAddress())
        Dim dsHosts As DataSet = clsNetwork.GetIPAddresses("localhost")
        ' GetIPAddresses returns a DataSet whose first table has an "IP Address" column; each
        ' row's value is gathered into a list of strings.
        Dim lstHosts As List(Of String) = dsHosts.Tables(0).Rows.Cast(Of DataRow).Select(Function(dr) CStr(dr("IP Address"))).ToList()
        Assert.Contains("127.0.0.1", lstHosts)
        ' Every host found for "localhost" must lie in 127.0.0.x, so a row from any other network
        ' fails the test.
        Assert.All(lstHosts, Sub(strHost) Assert.StartsWith("127.0.0.", strHost))
    End Sub

    <Fact>
    Public Sub SerialPortNamesAreListed()
        Dim astrNames() As String = clsSerialPortConfigure.GetSerialPortNames()
        ' The helper's list must match the framework's own list of port names, in the same order.
        Assert.Equal(My.Computer.Ports.SerialPortNames.ToArray(), astrNames)
    End Sub

    <Fact>
    Public Sub UserInputFormOpensWithItsCaption()
        UiThread.Run(Sub()
                         Using frm As New frmUserInput
                             frm.Show()
                             Assert.True(frm.Visible)
                             Assert.Equal("User Input", frm.Text)
                         End Using
                     End Sub)
    End Sub

    <Fact>
    Public Sub CleanStringDropsSpacesControlAndNonAsciiCharacters()
        ' Worked example: from "A B&nbsp;", a tab, "c~", ChrW(200) and "1", the space, the whole
        ' "&nbsp;" entity, the tab and ChrW(200) go, leaving "ABc~1"; "~" stays because it is
        ' printable ASCII.
        Assert.Equal("ABc~1", frmKnockingBoxAuto_SerialNet.CleanString("A B&nbsp;" & ChrW(9) & "c~" & ChrW(200) & "1"))
        ' The inner space and the trailing carriage return that ends a reader line are both
        ' stripped.
        Assert.Equal("AU0000123456789", frmKnockingBoxAuto_SerialNet.CleanString("AU 0000123456789" & vbCr))
    End Sub

End Class
