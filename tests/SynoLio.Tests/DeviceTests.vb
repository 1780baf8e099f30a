''' <summary>
''' The project's serial device classes against the device stand-ins.
''' </summary>
Public Class DeviceTests

    <Fact>
    Public Sub Adam4050ReadsInputsSetsOutputsAndFailsWithoutAReply()
        LoadSettings()
        Dim objAdam As New ADAM4050.clsADAM4050
        objAdam.InitialiseAdam4050()
        ' With this input pattern the device must report input 0 off and input 1 on.
        SetAdamInputs("7E")
        Assert.False(objAdam.ReadIO(0))
        Assert.True(objAdam.ReadIO(1))
        objAdam.SendIO(3, True)
        ' Output 3 has bit value 8 (2 to the 3rd), so masking with 8 isolates it from the other
        ' outputs.
        Assert.Equal(8, AdamOutputs() And 8)
        objAdam.SendIO(3, False)
        Assert.Equal(0, AdamOutputs() And 8)
        objAdam.ClosePort()
        Assert.True(objAdam.isDispose)
        SetAdamInputs("7F")

        ' The scale's line has nothing at its far end that answers.
        Dim strSaved As String = g_strAdamPortName
        g_strAdamPortName = "COM6"
        Try
            Dim objSilent As New ADAM4050.clsADAM4050
            objSilent.InitialiseAdam4050()
            ' With no reply on the line, ReadIO must throw TimeoutException rather than return a
            ' value; Finally puts the shared port name back for other tests.
            Assert.Throws(Of TimeoutException)(Function() objSilent.ReadIO(0))
            objSilent.ClosePort()
        Finally
            g_strAdamPortName = strSaved
        End Try
    End Sub

    <Fact>
    Public Sub RelayBoardSwitchesRelaysReadsInputsAndTellsItsType()
        ' initialisePort opens the relay board's port with these globals, so they are set before
        ' the UI thread call.
        g_strSerialPortName = "COM5"
        g_strSerialBaudRate = "19200"
        g_strSerialDatabit = "8"
        g_strSerialStopBit = "1"
        g_strSerialHandshake = "None"
        g_strParity = "None"
        ' The 01 written here is what ReadInputChannel must report as 1 for channel 1.
        IO.File.WriteAllText("relay-inputs", "01" & vbLf)
        UiThread.Run(Sub()
                         clsRobotGearUSBBoard.initialisePort()
                         Try
                             Assert.Equal(12, clsRobotGearUSBBoard.GetBoardType())
                             ' Relays returns -1 on success; switching on channel 3 alone must
                             ' show as mask 04, bit value 4 for the third channel counting from 1.
                             Assert.Equal(-1, clsRobotGearUSBBoard.Relays(clsRobotGearUSBBoard.Channels._3, clsRobotGearUSBBoard.Status._On))
                             ' The pause lets the board's write reach relay-outputs before the
                             ' file is read.
                             Threading.Thread.Sleep(300)
                             Assert.Equal("04", IO.File.ReadAllText("relay-outputs").Trim())
                             ' This overload sends a whole mask, which must appear as written.
                             clsRobotGearUSBBoard.Relays(&H81)
                             Threading.Thread.Sleep(300)
                             Assert.Equal("81", IO.File.ReadAllText("relay-outputs").Trim())
                             clsRobotGearUSBBoard.Relays(clsRobotGearUSBBoard.Channels._All, clsRobotGearUSBBoard.Status._Off)
                             Threading.Thread.Sleep(300)
                             Assert.Equal("00", IO.File.ReadAllText("relay-outputs").Trim())
                             Dim bytInput As Byte
                             Assert.True(clsRobotGearUSBBoard.ReadInputChannel(clsRobotGearUSBBoard.Channels._1, bytInput))
                             Assert.Equal(1, bytInput)
                             Assert.Equal(1, clsRobotGearUSBBoard.CheckPower())
                         Finally
                             ' Disposing in Finally frees the port even when an assertion fails,
                             ' before the missing-board part reuses the class.
                             clsRobotGearUSBBoard.Dispose()
                         End Try

                         ' A board that is not there: nothing is sent or read, and each call says so.
                         g_strSerialPortName = "COM99"
                         ' Only initialisePort throws; after it, each call returns 0 or False
                         ' instead of throwing.
                         Assert.ThrowsAny(Of Exception)(Sub() clsRobotGearUSBBoard.initialisePort())
                         Assert.Equal(0, clsRobotGearUSBBoard.Relays(clsRobotGearUSBBoard.Channels._3, clsRobotGearUSBBoard.Status._On))
                         Assert.Equal(0, clsRobotGearUSBBoard.Relays(&H81))
                         Dim bytMissing As Byte
                         Assert.False(clsRobotGearUSBBoard.ReadInputChannel(clsRobotGearUSBBoard.Channels._1, bytMissing))
                         clsRobotGearUSBBoard.Dispose()
                     End Sub)
    End Sub

    <Fact>
    Public Sub ScaleDecodesHeaderAndTerminatorAndOpensItsPort()
        ' Header and terminator are comma-separated character codes that Initialise replaces with
        ' the characters themselves, so 2,13 must become ChrW(2) followed by ChrW(13).
        g_strSerialScaleHeader = "2,13"
        ' The x is not a number and must be dropped, leaving only ChrW(3).
        g_strSerialScaleTerminator = "3,x"
        g_strSerialPortName = "COM6"
        g_strSerialBaud = "9600"
        g_strSerialDatabits = "8"
        g_strSerialParity = "None"
        g_strSerialStopBits = "1"
        g_strSerialTimeOut = "500"
        Dim objScale As New clsScaleSerial("Scale")
        objScale.Initialise()
        Assert.Equal(ChrW(2) & ChrW(13), g_strSerialScaleHeader)
        Assert.Equal(ChrW(3), g_strSerialScaleTerminator)
        Assert.True(objScale.Open())
        objScale.ClearBuffer()
        objScale.Close()
        ' Open must succeed again after Close on the same object.
        Assert.True(objScale.Open())
        objScale.Dispose()

        g_strSerialPortName = "COM99"
        ' No header: the terminator is still decoded.
        g_strSerialScaleHeader = ""
        g_strSerialScaleTerminator = "3"
        Dim objMissing As New clsScaleSerial("Scale")
        objMissing.Initialise()
        Assert.Equal(ChrW(3), g_strSerialScaleTerminator)
        ' On a port that is not there, Open returns False rather than throwing.
        Assert.False(objMissing.Open())
    End Sub

End Class
