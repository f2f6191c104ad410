Imports System.IO

''' <summary>
''' The main window. The communication controls sit on P_Communication; Module1 and USB_code read
''' and write them through Form1.DefInstance.
''' </summary>
Public Class Form1

    Private MyDeviceManagement As New DeviceManagement

    ''' <summary>
    ''' The form's default instance, the same one My.Forms.Form1 gives.
    ''' </summary>
    Public Shared ReadOnly Property DefInstance() As Form1
        Get
            Return My.Forms.Form1
        End Get
    End Property

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        frmMy = Me
        Me.Text = formheading
        ParamFile = My.Application.Info.DirectoryPath & Path.DirectorySeparatorChar
        UsbM = New USB_code
        numofcommport()
        For i As Integer = 0 To 50
            CB_ParmSelect.Items.Add(CStr(i))
        Next
        CB_ParmSelect.SelectedIndex = 0
        ' Saving a set writes every set, so the ones already in the file are read first.
        Try
            ReadParm()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Shutdown()
    End Sub

    Private Sub CB_Commport_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CB_Commport.SelectedIndexChanged
        ' The list holds only the ports that opened, so the port number comes from the item's
        ' text ("COM3"), not from its index.
        USB = CInt(Mid(CB_Commport.Text, 4))
        commport = USB - 1
        FINDCOMM()
    End Sub

    Private Sub B_Send_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Send.Click
        ' Builds the request in mods: address, function, register high and low byte, register
        ' count (the value for function 6) high and low byte, then the CRC low and high byte.
        Dim request(7) As Byte
        Dim tx As String = ""
        Dim i, register, count As Integer
        Try
            mods(0) = CByte(TB_Sennum.Text)
            mods(1) = CByte(TB_Command_R.Text)
            register = CInt(TB_Address_R.Text)
            count = CInt(TB_NumReg.Text)
            mods(2) = CByte(register \ 256)
            mods(3) = CByte(register And 255)
            mods(4) = CByte(count \ 256)
            mods(5) = CByte(count And 255)
        Catch ex As Exception
            DisplayException("Form1.B_Send_Click", ex)
            Exit Sub
        End Try
        Dim crc As Integer = ModbusCRC(mods, 6)
        mods(6) = CByte(crc And 255)
        mods(7) = CByte(crc \ 256)
        Array.Copy(mods, request, 8)

        clearbuff()
        CommPoint = 0
        ' A write comes back as an 8-byte echo; a read reply has 5 bytes around 2 per register.
        If mods(1) = 6 Then
            modrv = 8
        Else
            modrv = mods(5) * 2 + 5
        End If
        TxRXNum += 1
        For i = 0 To 7
            tx = tx & " " & StringToHex(Hex(request(i)))
        Next
        RTB_TXRX.AppendText(vbCrLf & CStr(TxRXNum) & " TX:" & tx)
        UsbM.WriteModbusData(request)
        DelayMilSec(BaudRatedelay(BDRate))
        GetModData()
    End Sub

    ''' <summary>
    ''' Modbus CRC-16 (polynomial &HA001, start &HFFFF) of the first count bytes of frame.
    ''' </summary>
    Private Function ModbusCRC(ByVal frame() As Byte, ByVal count As Integer) As Integer
        Dim crc As Integer = &HFFFF
        Dim i, bit As Integer
        For i = 0 To count - 1
            crc = crc Xor frame(i)
            For bit = 1 To 8
                If (crc And 1) = 1 Then
                    crc = (crc >> 1) Xor &HA001
                Else
                    crc = crc >> 1
                End If
            Next
        Next
        Return crc
    End Function

    Private Sub CB_ParmSelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CB_ParmSelect.SelectedIndexChanged
        ' The list holds the sets 0 to 50 in order, so the index is the set number.
        ParmSelect = CB_ParmSelect.SelectedIndex
    End Sub

    Private Sub B_SaveSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_SaveSetup.Click
        SaveParmSetup(ParmSelect)
        WriteParm()
    End Sub

    Private Sub B_SaveDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_SaveDefault.Click
        SaveParmDefault(ParmSelect)
        WriteParm()
    End Sub

    Private Sub B_LoadSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_LoadSetup.Click
        Try
            ReadParm()
            loadparmSetup(ParmSelect)
        Catch ex As Exception
            DisplayException("Form1.B_LoadSetup_Click", ex)
        End Try
    End Sub

    Private Sub B_LoadDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_LoadDefault.Click
        Try
            ReadParm()
            loadparmDefault(ParmSelect)
        Catch ex As Exception
            DisplayException("Form1.B_LoadDefault_Click", ex)
        End Try
    End Sub

    Private Sub B_ClearForm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_ClearForm.Click
        ClearForm()
    End Sub

    Public Sub FindTheHid()
        ' Looks for the HID device that UsbM talks to, opens it and hands it to UsbM.
        Dim devicePathName As String = ""
        If MyDeviceManagement.FindDevice(UsbM.MyVendorID, UsbM.MyProductID, devicePathName) Then
            UsbM.hidHandle = CreateFile(devicePathName)
            myDeviceDetected = True
        End If
    End Sub

    ''' <summary>
    ''' Runs action on the form's thread, whichever thread calls. "AddItemToListBox" adds
    ''' textToDisplay to LB_Errors.
    ''' </summary>
    Public Shared Sub MyMarshalToForm(ByVal action As String, ByVal textToDisplay As String)
        frmMy.Invoke(New Action(Of String, String)(AddressOf frmMy.AccessForm), action, textToDisplay)
    End Sub

    Private Sub AccessForm(ByVal action As String, ByVal formText As String)
        Select Case action
            Case "AddItemToListBox"
                LB_Errors.Items.Add(formText)
                LB_Errors.SelectedIndex = LB_Errors.Items.Count - 1
        End Select
    End Sub
End Class
