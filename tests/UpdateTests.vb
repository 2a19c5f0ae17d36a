Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

' The tests run the built GetUpdateFile.exe under Mono, as the README starts it, in a fresh working folder whose
' C:/norritec/ stands for drive C:; it stops at its message box, where the test reads the files and ends it.
' The last one shows Form1 in this process, whose config names its never-answering server.
Public Class UpdateTests
    Private Shared ReadOnly program As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GetUpdateFile.exe")

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ' Writes the settings files as typed, with a line break (none when updatePath is Nothing), sets the program's server,
    ' runs it until done holds (30 s at most) and a second more; returns its working folder. Without settings, drive D:
    ' is writable and has no norritec folder; else D: is /sys, which can't be written, so C: is read.
    Private Shared Function Run(server As String, updatePath As String, type As String, done As Func(Of String, Boolean)) As String
        Dim work = NewFolder()
        Dim settings = Directory.CreateDirectory(Path.Combine(work, "C:", "norritec")).FullName
        If updatePath IsNot Nothing Then
            File.WriteAllText(Path.Combine(settings, "path.txt"), updatePath & vbCrLf)
            File.WriteAllText(Path.Combine(settings, "inventorytype.txt"), type & vbCrLf)
            Process.Start("ln", "-s /sys """ & Path.Combine(work, "D:") & """").WaitForExit()
        Else
            Directory.CreateDirectory(Path.Combine(work, "D:"))
        End If
        File.WriteAllText(program & ".config", Regex.Replace(File.ReadAllText(program & ".config"), "<value>.*</value>", "<value>" & server & "</value>"))
        Using running = Process.Start(New ProcessStartInfo("mono", """" & program & """") With {.WorkingDirectory = work, .UseShellExecute = False})
            Dim deadline = DateTime.Now.AddSeconds(30)
            Do Until done(work) OrElse DateTime.Now > deadline
                Threading.Thread.Sleep(100)
            Loop
            Threading.Thread.Sleep(1000)
            If Not running.HasExited Then running.Kill()
        End Using
        Return work
    End Function

    ' Updates a folder holding an old inventory.exe and a stale inventory.exe1 until the backup is gone; returns the folder.
    Private Shared Function Update(server As String, type As String) As String
        Dim app = NewFolder()
        File.WriteAllText(Path.Combine(app, "inventory.exe"), "old")
        File.WriteAllText(Path.Combine(app, "inventory.exe1"), "stale")
        Run(server, app, type, Function(work) Not File.Exists(Path.Combine(app, "inventory.exe1")))
        Return app
    End Function

    <Fact>
    Public Sub EmptyPathCreatesTheSettingsFilesAndDownloadsNothing()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim work = Run("http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port & "/", Nothing, Nothing,
                       Function(folder) File.Exists(Path.Combine(folder, "D:", "norritec", "inventorytype.txt")))
        Assert.Equal("", File.ReadAllText(Path.Combine(work, "D:", "norritec", "path.txt")))
        Assert.Equal("", File.ReadAllText(Path.Combine(work, "D:", "norritec", "inventorytype.txt")))
        Assert.False(listener.Pending())
        listener.Stop()
    End Sub

    <Fact>
    Public Sub TheTypePicksTheServedVersionThatReplacesTheOldOne()
        Dim served = NewFolder()
        Directory.CreateDirectory(Path.Combine(served, "download", "beta"))
        File.WriteAllText(Path.Combine(served, "download", "inventory.exe"), "new")
        File.WriteAllText(Path.Combine(served, "download", "beta", "inventory.exe"), "beta")
        Dim stub = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/update-server")
        Using server = Process.Start(New ProcessStartInfo("sh", stub & " " & served & " 0") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim url = "http://127.0.0.1:" & Regex.Match(server.StandardOutput.ReadLine(), "port (\d+)").Groups(1).Value & "/download/"
            Try
                Dim app = Update(url, "")
                Assert.Equal("new", File.ReadAllText(Path.Combine(app, "inventory.exe")))
                Assert.False(File.Exists(Path.Combine(app, "inventory.exe1")))
                Assert.Equal("beta", File.ReadAllText(Path.Combine(Update(url, "beta"), "inventory.exe")))
                Assert.Equal("old", File.ReadAllText(Path.Combine(Update(url, "missing"), "inventory.exe")))
            Finally
                server.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ServerThatIsNoUrlLeavesTheOldVersion()
        Dim app = Update("no url/", "")
        Assert.Equal("old", File.ReadAllText(Path.Combine(app, "inventory.exe")))
        Assert.False(File.Exists(Path.Combine(app, "inventory.exe1")))
    End Sub

    <Fact>
    Public Sub ClosingBeforeTheDownloadEndsPutsTheOldVersionBack()
        Dim neverAnswers As New TcpListener(IPAddress.Loopback, 50617)
        neverAnswers.Start()
        Dim app = NewFolder()
        File.WriteAllText(Path.Combine(app, "inventory.exe"), "old")
        Environment.CurrentDirectory = NewFolder()
        File.WriteAllText(Directory.CreateDirectory("C:/norritec").FullName & "/path.txt", app)
        Using form As New GetUpdateFile.Form1
            form.Show()
            Assert.True(File.Exists(Path.Combine(app, "inventory.exe1")))
            form.Close()
            Do While form.Visible
                Windows.Forms.Application.DoEvents()
            Loop
        End Using
        neverAnswers.Stop()
        Assert.Equal("old", File.ReadAllText(Path.Combine(app, "inventory.exe")))
        Assert.False(File.Exists(Path.Combine(app, "inventory.exe1")))
    End Sub
End Class
