Imports System.Diagnostics
Imports System.IO.Ports
Imports System.Net
Imports System.Net.Sockets

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Set up once for all tests, in the working folder: the pty lines COM1 (pymodbus.server answers
''' unit 1 at DEV1) and COM2 (the tests play the device at DEV2), then the main window on a
''' thread of its own, as the program starts it.
''' </summary>
Public Module Rig
    Private ReadOnly helpers As New List(Of Process)
    Private mForm As Form1
    Private mDevice As SerialPort

    Public ReadOnly Property Window() As Form1
        Get
            SyncLock helpers
                If mForm Is Nothing Then Start()
            End SyncLock
            Return mForm
        End Get
    End Property

    Private Sub Start()
        ' The window is made first, on its own thread, while nothing else is under way: Mono's
        ' connection to the display failed now and then while the helpers were starting. It is
        ' shown once the lines and the sensor are up.
        Dim made As New ManualResetEvent(False)
        Dim linesUp As New ManualResetEvent(False)
        Dim shown As New ManualResetEvent(False)
        Dim ui As New Thread(Sub()
                                 mForm = Form1.DefInstance
                                 made.Set()
                                 linesUp.WaitOne()
                                 AddHandler mForm.Shown, Sub() shown.Set()
                                 Application.Run(mForm)
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        If Not made.WaitOne(60000) Then Throw New TimeoutException("The window was not made.")

        Line("COM1", "DEV1")
        Line("COM2", "DEV2")
        Dim webPort As Integer = FreePort()
        Helper("/usr/bin/pymodbus.server --no-repl --web-port " & webPort & " run -s serial -f rtu -p DEV1 -u 1")
        ' The sensor listens on its web port once it is serving DEV1.
        Dim started As Date = Now
        Do
            Try
                Using client As New TcpClient("127.0.0.1", webPort)
                End Using
                Exit Do
            Catch ex As SocketException
                If (Now - started).TotalSeconds > 30 Then Throw
                Thread.Sleep(200)
            End Try
        Loop
        mDevice = New SerialPort("DEV2", 2400)
        mDevice.ReadTimeout = 2000
        mDevice.Open()

        linesUp.Set()
        If Not shown.WaitOne(60000) Then Throw New TimeoutException("The window did not show.")
    End Sub

    Private Sub Helper(ByVal command As String)
        ' The helper's shell waits on a pipe from the tests and stops the helper when the tests
        ' end and the pipe closes.
        Dim info As New ProcessStartInfo("/bin/sh", "-c '" & command & " >/dev/null 2>&1 & read x; kill $!'")
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        helpers.Add(Process.Start(info))
    End Sub

    Private Sub Line(ByVal port As String, ByVal device As String)
        File.Delete(port)
        File.Delete(device)
        Helper("socat pty,raw,echo=0,link=" & port & " pty,raw,echo=0,link=" & device)
        While Not (File.Exists(port) And File.Exists(device))
            Thread.Sleep(50)
        End While
    End Sub

    Private Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>
    ''' Runs action on the window's thread, as a click would, and passes on what it throws.
    ''' </summary>
    Public Sub OnForm(ByVal action As Action)
        Window.Invoke(action)
    End Sub

    ''' <summary>
    ''' Picks COM<n> in the window's port list (again, when it is already picked).
    ''' </summary>
    Public Sub Pick(ByVal n As Integer)
        OnForm(Sub()
                   If Window.CB_Commport.Text = "COM" & n Then
                       USB = n
                       commport = n - 1
                       FINDCOMM()
                   Else
                       Window.CB_Commport.SelectedItem = "COM" & n
                   End If
               End Sub)
    End Sub

    ''' <summary>
    ''' Fills the request fields and presses Send.
    ''' </summary>
    Public Sub Send(ByVal sensor As String, ByVal func As String, ByVal address As String, ByVal count As String)
        OnForm(Sub()
                   Fill(sensor, func, address, count)
                   Window.B_Send.PerformClick()
               End Sub)
    End Sub

    ''' <summary>
    ''' Fills the request fields; call it on the window's thread.
    ''' </summary>
    Public Sub Fill(ByVal sensor As String, ByVal func As String, ByVal address As String, ByVal count As String)
        Window.TB_Sennum.Text = sensor
        Window.TB_Command_R.Text = func
        Window.TB_Address_R.Text = address
        Window.TB_NumReg.Text = count
    End Sub

    ''' <summary>
    ''' The device's end of COM2, after what came before is dropped.
    ''' </summary>
    Public Function Device() As SerialPort
        Dim w As Form1 = Window
        Thread.Sleep(100)
        mDevice.DiscardInBuffer()
        Return mDevice
    End Function

    Public Function ReadDevice(ByVal count As Integer) As Byte()
        Dim bytes(count - 1) As Byte
        Dim n As Integer = 0
        While n < count
            n += mDevice.Read(bytes, n, count - n)
        End While
        Return bytes
    End Function

    Public Function LastLine(ByVal box As RichTextBox) As String
        ' The last line that is not empty.
        Return OnFormText(Function() box.Lines.Last(Function(l) l <> ""))
    End Function

    Public Function OnFormText(ByVal read As Func(Of String)) As String
        Dim text As String = ""
        OnForm(Sub() text = read())
        Return text
    End Function
End Module
