' Sends and receives short command frames over the link that the shared USB value selects: a
' serial port, a TCP client stream, or a HID file handle. WriteData wraps four payload bytes
' between 0xAA and 0x55 markers, while WriteModbusData passes a caller-built buffer through
' unchanged. ReadData adds incoming bytes to the shared CommData buffer and then hands off to
' CommMess, and ReadData1 calls it over and over. Exceptions go to HandleException, which shows
' them in a message box and then calls FINDCOMM.
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Microsoft.Win32.SafeHandles

Public Class USB_code

    Dim Count As Integer
    Dim DeviceFound As Boolean
    Dim DevicePathName(127) As String
    Dim GUIDString As String
    Dim HidGuid As System.Guid
    Dim LastDevice As Boolean
    Dim MemberIndex As Integer
    ''' <summary>
    ''' Friend, so other code in the assembly can read or replace these IDs.
    ''' </summary>
    Friend MyProductID As Integer = &H5500
    Friend MyVendorID As Integer = &H4B4
    Dim Result As Integer
    Dim Security As SECURITY_ATTRIBUTES
    Dim MyDebugging As New Debugging
    Dim MyDeviceManagement1 As New DeviceManagement
    Dim MyDevicePathName As String
    Dim DeviceNotificationHandle As IntPtr
    Dim MyDeviceManagement As New DeviceManagement


    Friend hidHandle As Microsoft.Win32.SafeHandles.SafeFileHandle
    Private hidUsage As String
    Private readHandle As Microsoft.Win32.SafeHandles.SafeFileHandle
    Private writeHandle As Microsoft.Win32.SafeHandles.SafeFileHandle
    Private exclusiveAccess As Boolean

 
    Public Sub WriteData(ByVal b1 As Byte, ByVal b2 As Byte, ByVal b3 As Byte, ByVal b4 As Byte)
        Dim Buffer(8) As Byte

        Try


            ' The serial branch returns here, so a write never falls through to the HID path
            ' below; if SerielH is False, nothing is sent at all.
            If (USB > 0) And (USB < 9) Then
                If SerielH = False Then Exit Sub
                SendByte(0) = &HAA
                SendByte(1) = b1
                SendByte(2) = b2
                SendByte(3) = b3
                SendByte(4) = b4
                SendByte(5) = &H55

                SerComm.Write(SendByte)
                Exit Sub
            End If

            If USB = 3 Then
                Dim nwStream As NetworkStream = myclient(ProductCurrentIndex).GetStream()
                If nwStream.CanWrite And nwStream.CanRead Then

                    SendByte(0) = &HAA
                    SendByte(1) = b1
                    SendByte(2) = b2
                    SendByte(3) = b3
                    SendByte(4) = b4
                    SendByte(5) = &H55

                    nwStream.Write(SendByte, 0, SendByte.Length)
                End If
                Exit Sub

            Else
                ' A HID write happens only when a device is already detected; otherwise FindTheHid
                ' runs and this call sends nothing.
                If myDeviceDetected Then
                    Form1.DefInstance.TB_CommInfo.Text = "USB OK "
                Else
                    Form1.FindTheHid()
                    Form1.DefInstance.TB_CommInfo.Text = "USB Not Found "
                    Exit Sub
                End If

            End If

            Dim Written As Integer = 0
            Dim Success As Long
            ' Byte 0 is the HID report ID (0). Bytes 2 to 7 hold the same six-byte frame that the
            ' serial branch sends, so UBound+1 gives nine bytes to write.
            Buffer(0) = 0
            Buffer(1) = 6
            Buffer(2) = &HAA
            Buffer(3) = b1
            Buffer(4) = b2
            Buffer(5) = b3
            Buffer(6) = b4
            Buffer(7) = &H55
            Buffer(8) = &H0
            Success = WriteFile(hidHandle, Buffer, UBound(Buffer) + 1, Written, 0)

        Catch ex As Exception
            HandleException("USB_code.WriteData", ex)
        End Try

    End Sub

    Public Sub WriteModbusData(ByVal buffer As Byte())

        Dim localBuffer(8) As Byte

        Try


            ' There is no HID branch here, so for any USB value outside these branches the buffer
            ' is dropped silently.
            If (USB > 0) And (USB < 9) Then
                If SerielH = False Then Exit Sub
                SerComm.Write(buffer)
                Exit Sub
            End If

            If USB = 3 Then
                Dim nwStream As NetworkStream = myclient(ProductCurrentIndex).GetStream()
                If nwStream.CanWrite And nwStream.CanRead Then
                    nwStream.Write(buffer, 0, buffer.Length)
                    Exit Sub
                End If

            End If

        Catch ex As Exception
            HandleException("USB_code.WriteModbusData", ex)
        End Try

    End Sub

    Public Sub ReadData()
        Dim InputReport(255) As Byte
        ' The call returns right away if the serial port is closed, even when the network branch
        ' would otherwise apply.
        If SerComm.IsOpen = False Then Exit Sub

        Try

            If (USB > 0) And (USB < 9) Then
                If SerielH = False Then
                    CommMess()
                    Exit Sub
                End If

                While SerComm.Read(1) > 0
                    CommData(CommPoint) = SerData
                    CommPoint += 1
                    ' Masking with 255 makes CommData a 256-byte ring: after index 255, CommPoint
                    ' + 1 = 256, and 256 And 255 = 0, so writing starts again at the front.
                    CommPoint = CommPoint And 255
                End While

                CommMess()
                Exit Sub
            End If

            If USB = 3 Then
                Dim nwStream As NetworkStream = myclient(ProductCurrentIndex).GetStream()
                nwStream.Read(CommData, 0, myclient(ProductCurrentIndex).ReceiveBufferSize)
                CommMess()
            End If

        Catch ex As Exception
            HandleException("USB_code.Readdata " & USB & ".", ex)
        End Try

    End Sub

    Public Sub ReadData1()
        Dim readata As Byte = 0
        ' readata is never changed inside the loop, so this keeps polling ReadData until the
        ' thread stops or an exception escapes.
        Do
            ReadData()
        Loop While readata = 0
    End Sub


    Public Shared Sub HandleException(ByVal moduleName As String, ByVal e As Exception)
        Dim errorMessage As String

        ' This is a last-ditch effort to catch otherwise
        ' uncaught exceptions. In general, we want to catch
        ' a meaningful exception closer to the point of failure,
        ' than this.

        errorMessage = ("Exception: " & e.Message & ControlChars.CrLf & _
                            "Module: " & moduleName & ControlChars.CrLf & _
                            "Method: " & e.TargetSite.Name _
                       )

        Dim caption As String = "Unexpected Exception"

        MessageBox.Show(errorMessage, caption, MessageBoxButtons.OK)
        ' MessageBox.Show is modal, so FINDCOMM runs only after the user dismisses the box.
        FINDCOMM()
    End Sub

End Class
