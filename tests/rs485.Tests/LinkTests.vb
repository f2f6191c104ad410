''' <summary>
''' Jobs 6, 7, 8 and 12: the framed command, the USB HID link, error reports and the port check,
''' with the serial port's branches under them.
''' </summary>
Public Class LinkTests

    <Fact>
    Public Sub Receive1SendsTheFramedCommandToTheSensor()
        Dim dev = Device()
        Pick(2)
        ReadDevice(6)
        OnForm(Sub()
                   Sensor = 5
                   Receive1()
                   Sensor = 0
                   Assert.Equal(10, CInt(CheckData))
                   Assert.True(Window.Timer1.Enabled)
               End Sub)
        Assert.Equal(New Byte() {&HAA, 5, 101, 0, 0, &H55}, ReadDevice(6))
    End Sub

    <Fact>
    Public Sub ReadTakesOnlyTheBytesThatHaveArrived()
        Dim dev = Device()
        Pick(2)
        ReadDevice(6)
        OnForm(Sub() Assert.Equal(0, SerComm.Read(1)))
        dev.Write(New Byte() {&H5A, &H3C}, 0, 2)
        Thread.Sleep(200)
        OnForm(Sub()
                   Assert.Equal(1, SerComm.Read(1))
                   Assert.Equal(&H5A, CInt(SerData))
                   Assert.Equal(1, SerComm.Read(1))
                   Assert.Equal(&H3C, CInt(SerData))
                   Assert.Equal(0, SerComm.Read(1))
               End Sub)
    End Sub

    <Fact>
    Public Sub WriteDataFindsTheHidDeviceThenWritesItsReport()
        Dim hid As String = Path.GetTempFileName()
        OnForm(Sub()
                   USB = 0
                   myDeviceDetected = False
                   Global.rs485.My.MySettings.Default("HidDevice") = ""
                   UsbM.WriteData(1, 2, 3, 4)
                   Assert.Equal("USB Not Found ", Window.TB_CommInfo.Text)
                   Assert.False(myDeviceDetected)

                   Global.rs485.My.MySettings.Default("HidDevice") = hid
                   UsbM.WriteData(1, 2, 3, 4)
                   Assert.True(myDeviceDetected)
                   Assert.Equal(0, New FileInfo(hid).Length)
                   UsbM.WriteData(1, 2, 3, 4)
                   Assert.Equal("USB OK ", Window.TB_CommInfo.Text)
                   Global.rs485.My.MySettings.Default("HidDevice") = ""
               End Sub)
        Assert.Equal(New Byte() {0, 6, &HAA, 1, 2, 3, 4, &H55, 0}, File.ReadAllBytes(hid))
    End Sub

    <Fact>
    Public Sub DisplayExceptionFromAWorkerThreadListsItsText()
        Dim w As Form1 = Window
        OnForm(Sub() w.LB_Errors.Items.Clear())
        Dim worker As New Thread(Sub()
                                     Try
                                         Throw New InvalidOperationException("line down")
                                     Catch ex As Exception
                                         DisplayException("LinkTests.Worker", ex)
                                     End Try
                                 End Sub)
        worker.Start()
        worker.Join()
        OnForm(Sub()
                   Assert.Equal(1, w.LB_Errors.Items.Count)
                   Assert.StartsWith("Exception: line down" & vbCrLf & "Module: LinkTests.Worker" & vbCrLf & "Method: ", CStr(w.LB_Errors.Items(0)))
               End Sub)
    End Sub

    <Fact>
    Public Sub CommCheckMarksThePortsThatOpen()
        Dim w As Form1 = Window
        OnForm(Sub()
                   CommCheck()
                   Assert.Equal({1, 1, 0, 0, 0, 0, 0, 0}, CommOnline.Skip(1).Take(8).ToArray())
               End Sub)
    End Sub
End Class
