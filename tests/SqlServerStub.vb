' Starts stubs/sqlserver.py on a free loopback port for a test class; login sa/secret, database Sales.
Public Class SqlServerStub
    Implements IDisposable

    ''' <summary>
    ''' The python3 child process that runs the stub; Dispose ends it.
    ''' </summary>
    Private ReadOnly _process As Process
    Public ReadOnly Port As Integer

    Public Sub New()
        ' Binding to port 0 lets the OS choose a free loopback port. The listener is stopped
        ' straight away so the stub can bind that port.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        ' The script is looked up four directories above the test binary's folder, under stubs.
        Dim script As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "sqlserver.py")
        Dim info As New ProcessStartInfo("python3", String.Format("""{0}"" {1} sa secret Sales", script, Port))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        _process = Process.Start(info)
        ' Blocks until the stub writes its first line of output, before any test uses the port.
        _process.StandardOutput.ReadLine()
    End Sub

    Public ReadOnly Property Server As String
        Get
            ' Uses the host,port form that a SQL Server Data Source value accepts.
            Return "127.0.0.1," & Port
        End Get
    End Property

    ' Runs work while a timer closes every form (message box) it opens; gives their captions.
    Public Shared Function ClosingMessageBoxes(work As Action) As List(Of String)
        Dim closed As New List(Of String)
        Dim before = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList()
        Using timer As New Windows.Forms.Timer()
            ' A Windows Forms timer ticks on the UI thread, so the ticks still run while work
            ' waits in a modal box's message loop. Each tick closes only forms that were not open
            ' before work started.
            timer.Interval = 300
            AddHandler timer.Tick, Sub()
                                       For Each box As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Except(before).ToList()
                                           closed.Add(box.Text)
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            work()
        End Using
        Return closed
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _process.Kill()
        ' Waits for the process to exit so it is gone before Dispose returns.
        _process.WaitForExit()
    End Sub
End Class
