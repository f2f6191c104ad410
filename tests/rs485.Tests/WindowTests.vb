''' <summary>
''' Jobs 1 to 5, run from the main window as a user runs them.
''' </summary>
Public Class WindowTests

    ''' <summary>
    ''' The window is expected to be shown once and reachable through `frmMy` and
    ''' `Form1.DefInstance`, and the port list is expected to contain at least COM1 and COM2.
    ''' </summary>
    <Fact>
    Public Sub StartOpensTheWindowAndListsThePorts()
        Dim w As Form1 = Window
        OnForm(Sub()
                   ' Both global handles must point at the same instance as `Window`, so code that
                   ' goes through either one acts on the visible form.
                   Assert.Same(w, frmMy)
                   Assert.Same(w, Form1.DefInstance)
                   Assert.Equal(formheading, w.Text)
                   Assert.NotNull(UsbM)
                   Assert.Contains("COM1", w.CB_Commport.Items.Cast(Of String)())
                   Assert.Contains("COM2", w.CB_Commport.Items.Cast(Of String)())
               End Sub)
    End Sub

    <Fact>
    Public Sub PickingAPortOpensItAndSendsCommand101()
        ' The device end is opened before `Pick`, so the bytes written when the port opens can be
        ' read back at the end of the test.
        Dim dev = Device()
        Pick(2)
        OnForm(Sub()
                   Assert.Equal(2, USB)
                   ' `commport` stays one below `USB`: picking port 2 stores 2 and 1, just as 7
                   ' and 6 are set for the missing port below.
                   Assert.Equal(1, commport)
                   Assert.Equal("Comm Port 2,2400,8,0,1 OK" & vbCrLf, Window.TB_CommInfo.Text)
                   Assert.True(Window.Timer1.Enabled)
               End Sub)
        ' Opening the port sends a six-byte frame from 0xAA to 0x55, with 101 (0x65) in the third
        ' byte.
        Assert.Equal(New Byte() {&HAA, 0, 101, 0, 0, &H55}, ReadDevice(6))
    End Sub

    <Fact>
    Public Sub APortThatIsNotThereShowsNotFound()
        OnForm(Sub()
                   ' No port 7 exists, so `FINDCOMM` clears `SerielH` and reports "Not Found"
                   ' rather than throwing.
                   USB = 7
                   commport = 6
                   FINDCOMM()
                   Assert.False(SerielH)
                   Assert.Equal("Comm Port 7 Not Found" & vbCrLf, Window.TB_CommInfo.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub SendReadsWritesAndShowsTheSensorsReplies()
        Pick(1)
        Send("1", "3", "0", "2")
        ' The TX entry is read from the second-last line because the RX reply is written after it.
        Assert.EndsWith(" TX: 01 03 00 00 00 02 C4 0B", OnFormText(Function() Window.RTB_TXRX.Lines(Window.RTB_TXRX.Lines.Length - 2)))
        Assert.EndsWith(" RX:  01 03 04 00 00 00 00 FA 33", LastLine(Window.RTB_TXRX))
        Assert.Equal(2, CommNoRec)
        ' The same request again, with the reply landing while GetModData itself waits for it.
        OnForm(Sub()
                   ' The buffer and `CommPoint` are reset by hand, then the first eight bytes of
                   ' `mods` are resent. The reply can then arrive while `GetModData` is already
                   ' waiting.
                   clearbuff()
                   CommPoint = 0
                   UsbM.WriteModbusData(mods.Take(8).ToArray())
                   GetModData()
               End Sub)
        ' The count matches the first send, so the result does not depend on when the reply lands.
        Assert.Equal(2, CommNoRec)

        Send("1", "6", "5", "1234")
        Assert.Equal(1, CommNoRec)
        Assert.EndsWith(" RX:  01 06 00 05 04 D2 1B 56", LastLine(Window.RTB_TXRX))
        Send("1", "3", "5", "1")
        Assert.EndsWith(" RX:  01 03 02 04 D2 3A D9 00", LastLine(Window.RTB_TXRX))

        ' Register 200 draws an exception reply, function 3 with its high bit set as 0x83. The log
        ' shows it as an ERROR entry and `CommNoRec` becomes 4.
        Send("1", "3", "200", "2")
        Assert.Equal(4, CommNoRec)
        Assert.Contains("ERROR:  1 83 2", LastLine(Window.RTB_TXRX))

        ' No device answers at sensor 9, so the log reports no data and the count drops to 0.
        Send("9", "3", "0", "1")
        Assert.Equal(0, CommNoRec)
        Assert.EndsWith(" RX: NO DATA RECEIVED", LastLine(Window.RTB_TXRX))
    End Sub

    <Fact>
    Public Sub ANonNumberInAFieldIsReportedNotSent()
        Pick(1)
        OnForm(Sub() Window.LB_Errors.Items.Clear())
        ' The address field holds "zero", which is not a number; the error is logged under the
        ' send handler's name.
        Send("1", "3", "zero", "1")
        OnForm(Sub() Assert.Contains("Module: Form1.B_Send_Click", CStr(Window.LB_Errors.Items(0))))
    End Sub

    <Fact>
    Public Sub MonitorDumpsAFrameAheadOfTheReply()
        Dim dev = Device()
        Pick(2)
        ReadDevice(6)
        ' A 13-byte monitored frame is queued ahead of the 7-byte reply, so the monitor must log
        ' it before the reply is read.
        Dim monitored() As Byte = {1, 4, 8, 0, 1, 0, 2, 0, 3, 0, 4, &H12, &H34}
        dev.Write(monitored, 0, 13)
        dev.Write(New Byte() {1, 3, 2, 0, 7, &HF9, &H86}, 0, 7)
        OnForm(Sub() Window.CBX_monitor.Checked = True)
        Send("1", "3", "0", "1")
        OnForm(Sub() Window.CBX_monitor.Checked = False)
        Assert.Equal(2, CommNoRec)
        Assert.Contains("RX:  01 04 08 00 01 00 02 00 03 00 04 12 34", OnFormText(Function() Window.RTB_TXRX.Text))
        Assert.EndsWith(" 01 03 02 00 07 F9 86", LastLine(Window.RTB_TXRX))
        ' After monitoring, the first 13 entries of `CommData` are expected to be zero.
        For i = 0 To 12
            Assert.Equal(0, CInt(CommData(i)))
        Next
    End Sub

    <Fact>
    Public Sub ParameterSetsAreSavedLoadedAndCleared()
        OnForm(Sub()
                   ' Deleting the file first makes the first load hit the missing-file path every
                   ' time.
                   File.Delete(ParamFile & "IruPARM.TXT")
                   Array.Clear(Parm, 0, Parm.Length)
                   Window.LB_Errors.Items.Clear()
                   ' Loading before any file exists is reported, not fatal.
                   Window.B_LoadSetup.PerformClick()
                   Assert.Equal(1, Window.LB_Errors.Items.Count)

                   Window.CB_ParmSelect.SelectedIndex = 3
                   Fill("1", "3", "17", "4")
                   Window.B_SaveSetup.PerformClick()
                   Fill("2", "4", "33", "6")
                   ' The default slot gets different values from set 3, so a load that mixed them
                   ' up would fail the checks.
                   Window.B_SaveDefault.PerformClick()
                   Window.CB_ParmSelect.SelectedIndex = 5
                   Fill("7", "6", "9", "99")
                   Window.B_SaveSetup.PerformClick()

                   ' `Parm` and the fields are cleared so the later matches cannot come from
                   ' values left in memory.
                   Array.Clear(Parm, 0, Parm.Length)
                   Window.B_ClearForm.PerformClick()
                   ' Clearing the form puts "0" in the register-count field.
                   Assert.Equal("0", Window.TB_NumReg.Text)
                   Window.CB_ParmSelect.SelectedIndex = 3
                   Window.B_LoadSetup.PerformClick()
                   Assert.Equal({"1", "3", "17", "4"}, Fields())
                   Window.B_LoadDefault.PerformClick()
                   Assert.Equal({"2", "4", "33", "6"}, Fields())
                   Window.CB_ParmSelect.SelectedIndex = 5
                   Window.B_LoadSetup.PerformClick()
                   Assert.Equal({"7", "6", "9", "99"}, Fields())
               End Sub)
    End Sub

    ''' <summary>
    ''' The fields are returned in the same order that `Fill` takes them: sensor, command, address,
    ''' register count.
    ''' </summary>
    Private Function Fields() As String()
        Return {Window.TB_Sennum.Text, Window.TB_Command_R.Text, Window.TB_Address_R.Text, Window.TB_NumReg.Text}
    End Function
End Class
