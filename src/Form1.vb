Imports System.IO

Public Class Form1
    Dim isComplete As Boolean = False
    Dim updatePath As String = ""
    Dim driveLetter As String = "D"
    Public WithEvents downloader As Net.WebClient
    Dim filename As String = ""
    Dim updateType As String = ""
    ''' <summary>
    ''' Reads the install folder and update type, backs up any existing inventory.exe as
    ''' inventory.exe1, then starts an asynchronous download into the install folder; the completion
    ''' handler decides whether the backup is kept.
    ''' </summary>
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        GetInit()
        If Not String.IsNullOrWhiteSpace(updatePath) Then
            Dim downloadUrl As String = My.Settings.UpdateServer & "inventory.exe"
            ' A blank or "inventory" type downloads from the server root; any other type is used
            ' as a subfolder, e.g. "beta" gives UpdateServer & "beta/inventory.exe".
            If updateType.ToLower = "inventory" Or updateType.ToLower = "" Then
                downloadUrl = My.Settings.UpdateServer & "inventory.exe"
            Else
                downloadUrl = My.Settings.UpdateServer & updateType & "/inventory.exe"
            End If

            ' Every branch ends the URL with "inventory.exe", so the file name is always that
            ' name.
            filename = My.Computer.FileSystem.GetName(downloadUrl)

            Try
                ' An older backup is deleted first because RenameFile throws when the target name
                ' already exists.
                If My.Computer.FileSystem.FileExists(updatePath & "\" & filename) Then
                    If My.Computer.FileSystem.FileExists(updatePath & "\" & filename & "1") Then
                        System.IO.File.Delete(updatePath & "\" & filename & "1")
                    End If
                    My.Computer.FileSystem.RenameFile(updatePath & "\" & filename, filename & "1")
                End If
                downloader = New Net.WebClient
                downloader.DownloadFileAsync(New Uri(downloadUrl), updatePath & "\" & filename)
            Catch ex As Exception
                ' If starting the download fails, the backup is restored so the old executable
                ' remains in place.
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
    End Sub
    Private Sub downloader_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles downloader.DownloadFileCompleted
        ' On success the backup is no longer needed and the process ends, so the user must start
        ' the new executable.
        If e.Error Is Nothing Then
            isComplete = True
            System.IO.File.Delete(updatePath & "\" & filename & "1")
            MsgBox("Download Success,Please Relaunch Software", vbInformation)

            Process.GetCurrentProcess.Kill()
            Application.Exit()
        Else
            ' On error or cancellation, the partial download is deleted and the backup is renamed
            ' back to inventory.exe.
            If My.Computer.FileSystem.FileExists(updatePath & "\" & filename & "1") Then
                System.IO.File.Delete(updatePath & "\" & filename)
                My.Computer.FileSystem.RenameFile(updatePath & "\" & filename & "1", filename)
            End If
            ' Cancellation comes from FormClosing, so no error message is shown in that case.
            If Not e.Cancelled Then MsgBox(e.Error.Message)
            Application.Exit()
        End If
    End Sub
    Public Sub GetInit()

        ' The config drive falls back to C when D is missing or not writable.
        If Not IO.Directory.Exists(IO.Path.GetFullPath(driveLetter & ":\")) Then
            driveLetter = "C"
        End If
        If checkPermission(IO.Path.GetFullPath(driveLetter & ":\")) = False Then
            driveLetter = "C"
        End If

        ' checkFile creates an empty path.txt if it is missing; that leaves updatePath blank, and
        ' Form1_Shown then reports "Path Not Filled".
        Dim myPath As String = IO.Path.GetFullPath(driveLetter & ":\norritec\path.txt")
        checkFile(myPath)
        Dim reader1 As New StreamReader(myPath)
        Dim path As String = reader1.ReadToEnd()
        reader1.Close()
        updatePath = path.Trim()

        Dim myPathtype As String = IO.Path.GetFullPath(driveLetter & ":\norritec\inventorytype.txt")
        checkFile(myPathtype)
        Dim reader2 As New StreamReader(myPathtype)
        Dim type As String = reader2.ReadToEnd()
        reader2.Close()
        updateType = type.Trim()

    End Sub
    ''' <summary>
    ''' Makes sure the file and its folder exist; if they cannot be created, the whole process is
    ''' killed.
    ''' </summary>
    Sub checkFile(filename As String)
        Try
            If File.Exists(filename) Then
            Else
                Directory.CreateDirectory(Path.GetDirectoryName(filename))
                File.Create(filename).Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Process.GetCurrentProcess.Kill()
        End Try


    End Sub
    Function checkPermission(ByVal folder As String) As Boolean


        Try
            ' Writability probe: a randomly named file with a one-byte buffer is removed on
            ' Dispose through DeleteOnClose; any exception counts as no permission.
            File.Create(Path.Combine(folder, Path.GetRandomFileName()), 1, FileOptions.DeleteOnClose).Dispose()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' While a download is running, closing is refused and the download is cancelled; the
        ' completion handler then restores the backup and exits.
        If isComplete = False Then
            If downloader IsNot Nothing AndAlso downloader.IsBusy Then
                downloader.CancelAsync()
                e.Cancel = True
            ElseIf My.Computer.FileSystem.FileExists(updatePath & "\" & filename & "1") Then
                System.IO.File.Delete(updatePath & "\" & filename)
                My.Computer.FileSystem.RenameFile(updatePath & "\" & filename & "1", filename)
            End If
        End If
    End Sub

End Class
