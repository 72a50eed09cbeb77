Imports System.Net.Sockets
Imports System.Reflection

' Tests share the process's environment ({LocalApplicationData}, PATH) and the stand-in's state.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Helpers
    ' Where stubs/portal.py keeps what the program sent (its default --state).
    Public ReadOnly StubState As String = "/tmp/dortanex-stub"
    Private dataHome As String

    ''' <summary>
    ''' Points {LocalApplicationData} at a scratch folder once, and returns the game folder in it
    ''' that the stand-in's catalogue names.
    ''' </summary>
    Public Function GameFolder() As String
        If dataHome Is Nothing Then
            dataHome = NewFolder()
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", dataHome)
        End If
        Return Path.Combine(dataHome, "Activision", "CoDWaW")
    End Function

    Public Function NewFolder() As String
        Dim f As String = Path.Combine(Path.GetTempPath(), "dortanex-tests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(f)
        Return f
    End Function

    Public Function MakeFolder(ByVal folder As String, ByVal ParamArray files() As String) As String
        Directory.CreateDirectory(folder)
        For Each f As String In files
            File.WriteAllText(Path.Combine(folder, f), "content of " & f)
        Next
        Return folder
    End Function

    ''' <summary>An executable shell script that records its folder and arguments in name.log.</summary>
    Public Function Recorder(ByVal folder As String, ByVal name As String) As String
        Dim exe As String = Path.Combine(folder, name)
        File.WriteAllText(exe, "#!/bin/sh" & vbLf & "echo ""$(pwd) $*"" >> """ & exe & ".log""" & vbLf)
        Process.Start("chmod", "+x """ & exe & """").WaitForExit()
        Return exe
    End Function

    Public Function WaitForFile(ByVal file As String) As String
        For i As Integer = 1 To 100
            If IO.File.Exists(file) Then Return IO.File.ReadAllText(file)
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    ''' <summary>Raises a control's or component's event through its protected On... method.</summary>
    Public Sub Raise(ByVal target As Object, ByVal onMethod As String, ByVal e As EventArgs)
        target.GetType().GetMethod(onMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, New Object() {e})
    End Sub

    ''' <summary>A Private WithEvents member of a module (compiled as a property).</summary>
    Public Function ModuleMember(ByVal owner As Type, ByVal name As String) As Object
        Return owner.GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
    End Function

    Public Function Forms() As Global.DortaNex.My.MyProject.MyForms
        Return Global.DortaNex.My.MyProject.Forms
    End Function

    ''' <summary>A new main window (the default instance), its tree's handle made as on screen.</summary>
    Public Function MainWindow() As frmInt
        Forms.frmInt = Nothing
        Assert.NotEqual(IntPtr.Zero, Forms.frmInt.TV.Handle)
        Return Forms.frmInt
    End Function

    ''' <summary>Answers the message boxes that action opens by clicking their OK or Yes button.</summary>
    Public Sub AnswerMessageBoxes(ByVal action As Action)
        Dim finished As Boolean = False
        Dim answer As New Threading.Thread(Sub()
                                               Do Until finished
                                                   Threading.Thread.Sleep(700)
                                                   If Not finished Then Process.Start("xdotool", "search --onlyvisible --name ^(OK|Yes)$ mousemove --window %1 10 10 click 1").WaitForExit()
                                               Loop
                                           End Sub)
        answer.Start()
        Try
            action()
        Finally
            finished = True
            answer.Join()
        End Try
    End Sub

    ''' <summary>
    ''' A server on this machine, to be used as the proxy: it answers each request with the next of
    ''' bodies, adds each request's first line to requests, and returns its address.
    ''' </summary>
    Public Function FakeServer(ByVal requests As List(Of String), ByVal ParamArray bodies() As String) As String
        Dim server As New TcpListener(Net.IPAddress.Loopback, 0)
        server.Start()
        Dim answer As New Threading.Thread(Sub()
                                               For Each body As String In bodies
                                                   Using c As TcpClient = server.AcceptTcpClient(), s As NetworkStream = c.GetStream()
                                                       Dim request(65535) As Byte
                                                       Dim n As Integer = s.Read(request, 0, request.Length)
                                                       SyncLock requests
                                                           requests.Add(Text.Encoding.ASCII.GetString(request, 0, n).Split(vbCr)(0))
                                                       End SyncLock
                                                       Dim reply As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & body)
                                                       s.Write(reply, 0, reply.Length)
                                                   End Using
                                               Next
                                               server.Stop()
                                           End Sub)
        answer.IsBackground = True
        answer.Start()
        Return "http://127.0.0.1:" & CType(server.LocalEndpoint, Net.IPEndPoint).Port & "/"
    End Function

    Public Function StubRecords() As String
        Dim f As String = Path.Combine(StubState, "state.json")
        Return If(File.Exists(f), File.ReadAllText(f), "")
    End Function
End Module
