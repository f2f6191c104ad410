' Stand-in for the Windows HID, device set-up and kernel32 file API (hid.dll, setupapi.dll,
' kernel32.dll) that USB_code and Form1.FindTheHid call. No HID device can be had here: the
' device is the file that the setting HidDevice names, and it answers to vendor &H4B4, product
' &H5500, the device USB_code talks to. What WriteFile sends lands in that file.
Imports System.Collections.Generic
Imports System.IO
Imports Microsoft.Win32.SafeHandles

Public Structure SECURITY_ATTRIBUTES
    Public nLength As Integer
End Structure

Public Class Debugging
End Class

Public Class DeviceManagement
    Private Const DeviceVendorID As Integer = &H4B4
    Private Const DeviceProductID As Integer = &H5500

    ''' <summary>
    ''' True, with the device's path name, when the device with these IDs is attached.
    ''' </summary>
    Public Function FindDevice(ByVal vendorID As Integer, ByVal productID As Integer, ByRef devicePathName As String) As Boolean
        devicePathName = My.Settings.HidDevice
        Return vendorID = DeviceVendorID And productID = DeviceProductID And File.Exists(devicePathName)
    End Function
End Class

Public Module FileIODeclarations
    ' The streams behind the handles that CreateFile gave out, kept open as long as the program runs.
    Private devices As New List(Of FileStream)

    Public Function CreateFile(ByVal lpFileName As String) As SafeFileHandle
        Dim device As New FileStream(lpFileName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
        devices.Add(device)
        Return device.SafeFileHandle
    End Function

    Public Function WriteFile(ByVal hFile As SafeFileHandle, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As Integer) As Boolean
        Dim device As FileStream = devices.Find(Function(d) d.SafeFileHandle Is hFile)
        device.Write(lpBuffer, 0, nNumberOfBytesToWrite)
        device.Flush()
        lpNumberOfBytesWritten = nNumberOfBytesToWrite
        Return True
    End Function
End Module
