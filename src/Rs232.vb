Imports System.IO.Ports

''' <summary>
''' The serial port behind Module1's SerComm, on System.IO.Ports.SerialPort. Open records whether
''' the port opened in SerielH, and Read hands each byte on through SerData.
''' </summary>
Public Class Rs232

    ''' <summary>
    ''' Same values as System.IO.Ports.Parity.
    ''' </summary>
    Public Enum DataParity
        Parity_None = 0
        Parity_Odd
        Parity_Even
        Parity_Mark
        Parity_Space
    End Enum

    ''' <summary>
    ''' Same values as System.IO.Ports.StopBits.
    ''' </summary>
    Public Enum DataStopBit
        StopBit_1 = 1
        StopBit_2 = 2
    End Enum

    Private mPort As SerialPort
    Private mPortNum As Integer
    Private mBaudRate As Integer
    Private mDataBit As Integer
    Private mParity As DataParity
    Private mStopBit As DataStopBit

    Public Sub Open(ByVal Port As Integer, ByVal BaudRate As Integer, ByVal DataBit As Integer, ByVal Parity As DataParity, ByVal StopBit As DataStopBit, ByVal BufferSize As Integer)
        ' Opens COM<Port>. A port that will not open leaves SerielH False instead of throwing.
        mPortNum = Port
        mBaudRate = BaudRate
        mDataBit = DataBit
        mParity = Parity
        mStopBit = StopBit
        Try
            mPort = New SerialPort("COM" & Port, BaudRate, CType(Parity, System.IO.Ports.Parity), DataBit, CType(StopBit, StopBits))
            mPort.ReadBufferSize = BufferSize
            mPort.WriteBufferSize = BufferSize
            mPort.Open()
            SerielH = True
        Catch
            SerielH = False
        End Try
    End Sub

    Public Sub Close()
        If IsOpen Then mPort.Close()
    End Sub

    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return mPort IsNot Nothing AndAlso mPort.IsOpen
        End Get
    End Property

    Public Sub Write(ByVal Buffer As Byte())
        mPort.Write(Buffer, 0, Buffer.Length)
    End Sub

    Public Function Read(ByVal Bytes2Read As Integer) As Integer
        ' Takes up to Bytes2Read bytes that have already arrived, without waiting, and returns how
        ' many it took; the last of them lands in SerData.
        Dim n As Integer = Math.Min(Bytes2Read, mPort.BytesToRead)
        If n = 0 Then Return 0
        Dim Buffer(n - 1) As Byte
        n = mPort.Read(Buffer, 0, n)
        SerData = Buffer(n - 1)
        Return n
    End Function

    Public ReadOnly Property Port() As Integer
        Get
            Return mPortNum
        End Get
    End Property

    Public ReadOnly Property BaudRate() As Integer
        Get
            Return mBaudRate
        End Get
    End Property

    Public ReadOnly Property DataBit() As Integer
        Get
            Return mDataBit
        End Get
    End Property

    Public ReadOnly Property Parity() As DataParity
        Get
            Return mParity
        End Get
    End Property

    Public ReadOnly Property StopBit() As DataStopBit
        Get
            Return mStopBit
        End Get
    End Property
End Class
