''' <summary>
''' How GetModData reads the receive ring: the branches under job 3 that a live sensor does not
''' show. Each test lays the bytes in the ring as ReadData leaves them and decodes them on the
''' window's thread.
''' </summary>
Public Class ReplyTests

    Private Sub Decode(ByVal request() As Byte, ByVal ring() As Byte, ByVal start As Integer)
        OnForm(Sub()
                   Array.Copy(request, mods, request.Length)
                   clearbuff()
                   For i = 0 To ring.Length - 1
                       CommData((start + i) And 255) = ring(i)
                   Next
                   CommPoint = 0
                   modrv = 0
                   GetModData()
               End Sub)
    End Sub

    <Fact>
    Public Sub AFrameThatFitsNoReplyGoesToErrorData()
        Decode({1, 3, 0, 5, 0, 2}, {1, 3, 7, &H11, &H22, &H33, &H44, &H55}, 0)
        Assert.Equal(3, CommNoRec)
        OnForm(Sub() Assert.Equal(" 01 03 07 11 22 33 44 55", Window.RTB_Error_Data.Text))
    End Sub

    <Fact>
    Public Sub NoReplyShowsTheRingOnlyWhenAsked()
        OnForm(Sub() Window.CBX_RX_Error_data.Checked = True)
        Decode({1, 3, 0, 0, 0, 1}, {2, 3, 2, 0, 7}, 0)
        OnForm(Sub() Window.CBX_RX_Error_data.Checked = False)
        Assert.Equal(0, CommNoRec)
        Assert.Matches("^\d+ RX_R:RX:  02 03 02 00 07 00", LastLine(Window.RTB_TXRX))
        OnForm(Sub() Assert.StartsWith("RXR:RX:  02 03 02 00 07 00", Window.TB_RX_USB.Text))
    End Sub

    <Fact>
    Public Sub AReplyThatWrapsRoundTheRingIsJoinedUp()
        Dim reply() As Byte = {1, 4, 4, 0, &HA, 0, &HB, &H5A, &H35}
        Decode({1, 4, 0, 0, 0, 2}, reply, 250)
        Assert.Equal(2, CommNoRec)
        Assert.Equal(reply, modre.Take(9))
        Assert.EndsWith(" RX:  01 04 04 00 0A 00 0B 5A 35", LastLine(Window.RTB_TXRX))
    End Sub
End Class
