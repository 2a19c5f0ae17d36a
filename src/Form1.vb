Imports System.IO
Imports System.Security.Permissions

Public Class Form1
    Dim isComplete As Boolean = False
    Dim updatePath As String = ""
    Dim driveLetter As String = "D"
    Public WithEvents downloader As Net.WebClient
    Dim filename As String = ""
    Dim tipeupdate As String = ""
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        GetInit()
        If Not String.IsNullOrWhiteSpace(updatePath) Then
            Dim downloadUrl As String = My.Settings.UpdateServer & "inventory.exe"
            If tipeupdate.ToLower = "inventory" Or tipeupdate.ToLower = "" Then
                downloadUrl = My.Settings.UpdateServer & "inventory.exe"
            Else
                downloadUrl = My.Settings.UpdateServer & tipeupdate & "/inventory.exe"
            End If

            filename = My.Computer.FileSystem.GetName(downloadUrl)
            Dim appPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            Dim desktopFilePath As String = appPath & "\" & filename

            Try
                If My.Computer.FileSystem.FileExists(updatePath & "\" & filename) Then
                    If My.Computer.FileSystem.FileExists(updatePath & "\" & filename & "1") Then
                        System.IO.File.Delete(updatePath & "\" & filename & "1")
                    End If
                    My.Computer.FileSystem.RenameFile(updatePath & "\" & filename, filename & "1")
                End If
                downloader = New Net.WebClient
                downloader.DownloadFileAsync(New Uri(downloadUrl), updatePath & "\" & filename)
            Catch ex As Exception
                If My.Computer.FileSystem.FileExists(updatePath & "\" & filename & "1") Then
                    My.Computer.FileSystem.RenameFile(updatePath & "\" & filename & "1", filename)
                End If
                MsgBox(ex.Message)
                Application.Exit()

            End Try
        Else
            MsgBox("Path Not Filled", vbInformation)
        End If
    End Sub
    Private Sub downloader_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles downloader.DownloadProgressChanged
        pbDownload.Value = e.ProgressPercentage
        If e.ProgressPercentage = 100 Then
            isComplete = True
            System.IO.File.Delete(updatePath & "\" & filename & "1")
            MsgBox("Download Success,Please Relaunch Software", vbInformation)

            Process.GetCurrentProcess.Kill()
            Application.Exit()
        End If
    End Sub
    Public Sub GetInit()

        If Not IO.Directory.Exists(IO.Path.GetFullPath(driveLetter & ":\")) Then
            driveLetter = "C"
        End If
        If checkPermission(IO.Path.GetFullPath(driveLetter & ":\")) = False Then
            driveLetter = "C"
        End If

        Dim myPath As String = IO.Path.GetFullPath(driveLetter & ":\norritec\path.txt")
        checkFile(myPath)
        Dim reader1 As New StreamReader(myPath)
        Dim path As String = reader1.ReadToEnd()
        reader1.Close()
        updatePath = path

        Dim myPathtype As String = IO.Path.GetFullPath(driveLetter & ":\norritec\inventorytype.txt")
        checkFile(myPathtype)
        Dim reader2 As New StreamReader(myPathtype)
        Dim type As String = reader2.ReadToEnd()
        reader2.Close()
        tipeupdate = type

    End Sub
    Sub checkFile(filename As String)
        Try
            If File.Exists(filename) Then
            Else
                File.Create(filename).Dispose()
            End If
        Catch ex As Exception

        End Try


    End Sub
    Function checkPermission(ByVal fileName As String) As Boolean


        Dim testPermission As FileIOPermission = New FileIOPermission(FileIOPermissionAccess.Write, fileName)
        Return System.Security.SecurityManager.IsGranted(testPermission)
    End Function
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If isComplete = False Then
            If My.Computer.FileSystem.FileExists(updatePath & "\" & filename & "1") Then
                System.IO.File.Delete(updatePath & "\" & filename)
                My.Computer.FileSystem.RenameFile(updatePath & "\" & filename & "1", filename)
            End If
        End If
    End Sub

End Class
