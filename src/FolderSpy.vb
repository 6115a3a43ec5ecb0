''' <summary>
''' Watches a chosen folder for created, deleted, renamed and attribute-changed files and
''' directories, and appends one timestamped line per event to the txt_folderakt text box. Both
''' start buttons go through watchit and differ only in a flag that also hides the form to the tray,
''' where change events are repeated as balloon tips. The stop button turns event raising off on the
''' shared watchfolder, so it must come after a start. The watched path is stored under the current
''' user's registry key when browsing and restored on load, and the collected text can be appended
''' to a log file named after the path.
''' </summary>
Public Class FolderSpy
    ''' <summary>
    ''' Stays Nothing until the first start; btn_stop is disabled on load and after browsing, which
    ''' keeps btn_stop_Click from using it before that.
    ''' </summary>
    Public watchfolder As IO.FileSystemWatcher

    Private Sub btn_beobachten_Click(ByVal sender As System.Object, ByVal evnt As System.EventArgs) Handles btn_beobachten.Click
        Dim hidden As Integer = 0
        watchit(hidden)
    End Sub

    Private Sub btn_hwatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_hwatch.Click
        ' A value of 1 makes watchit call hideit after the watcher is running; the other button
        ' passes 0 and leaves the form visible.
        Dim hidden As Integer = 1
        watchit(hidden)
    End Sub

    Sub watchit(ByVal hidden As Integer)
        'beobachten-buttons setzen
        Label1.Text = "Zu überprüfender Ordner: -->Der Ordner wird derzeit überwacht<--"
        watchfolder = New IO.FileSystemWatcher
        watchfolder.Path = txt_watchpath.Text
        ' With only name and attribute filters, Changed events come from attribute changes, not
        ' from content writes.
        watchfolder.NotifyFilter = IO.NotifyFilters.DirectoryName
        watchfolder.NotifyFilter = watchfolder.NotifyFilter Or IO.NotifyFilters.FileName
        watchfolder.NotifyFilter = watchfolder.NotifyFilter Or IO.NotifyFilters.Attributes
        ' Raises the handlers on the form's UI thread, so logchange and logrename can write to
        ' controls directly.
        watchfolder.SynchronizingObject = Me
        AddHandler watchfolder.Changed, AddressOf logchange
        AddHandler watchfolder.Created, AddressOf logchange
        AddHandler watchfolder.Deleted, AddressOf logchange
        AddHandler watchfolder.Renamed, AddressOf logrename
        watchfolder.EnableRaisingEvents = True
        ' Read once at start; chk_recurse is disabled right after so it cannot change while
        ' watching.
        If chk_recurse.CheckState = CheckState.Checked Then
            watchfolder.IncludeSubdirectories = True
        End If
        chk_recurse.Enabled = False
        btn_beobachten.Enabled = False
        btn_hwatch.Enabled = False
        btn_stop.Enabled = True
        btn_browse.Enabled = False
        If hidden = 1 Then
            hideit()
        End If
    End Sub

    Sub hideit()
        With NotifyIcon1
            .Text = "BriteTro-Tool: calbeLia"
            .Visible = True
        End With
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Each branch matches one ChangeType, so each event adds exactly one line. The balloon only
    ''' shows while the tray icon is visible, which is after hideit and before the icon is clicked.
    ''' </summary>
    Private Sub logchange(ByVal source As System.Object, ByVal evnt As System.IO.FileSystemEventArgs)
        If evnt.ChangeType = IO.WatcherChangeTypes.Changed Then
            With txt_folderakt
                .Text &= "Das Objekt '" & evnt.FullPath & "' wurde verändert am " & Now & vbCrLf
            End With
            If NotifyIcon1.Visible = True Then
                NotifyIcon1.BalloonTipText = "Das Objekt '" & evnt.FullPath & "' wurde verändert am " & Now
                NotifyIcon1.ShowBalloonTip(5)
            End If
        End If
        If evnt.ChangeType = IO.WatcherChangeTypes.Created Then
            With txt_folderakt
                .Text &= "Das Objekt '" & evnt.FullPath & "' wurde erstellt am " & Now & vbCrLf
            End With
            If NotifyIcon1.Visible = True Then
                NotifyIcon1.BalloonTipText = "Das Objekt '" & evnt.FullPath & "' wurde erstellt am " & Now
                NotifyIcon1.ShowBalloonTip(5)
            End If
        End If
        If evnt.ChangeType = IO.WatcherChangeTypes.Deleted Then
            With txt_folderakt
                .Text &= "Das Objekt '" & evnt.FullPath & "' wurde gelöscht am " & Now & vbCrLf
            End With
            If NotifyIcon1.Visible = True Then
                NotifyIcon1.BalloonTipText = "Das Objekt '" & evnt.FullPath & "' wurde gelöscht am " & Now
                NotifyIcon1.ShowBalloonTip(5)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the old full path but only the new relative name. Renames get no balloon tip, even
    ''' while hidden.
    ''' </summary>
    Sub logrename(ByVal source As System.Object, ByVal evnt As System.IO.RenamedEventArgs)
        With txt_folderakt
            .Text &= "Das Objekt '" & evnt.OldFullPath & "' wurde in '" & evnt.Name & "' umbenannt am " & Now & vbCrLf
        End With
    End Sub

    Private Sub btn_stop_Click(ByVal sender As System.Object, ByVal evnt As System.EventArgs) Handles btn_stop.Click
        Label1.Text = "Zu überprüfender Ordner:"
        watchfolder.EnableRaisingEvents = False
        btn_beobachten.Enabled = True
        btn_hwatch.Enabled = True
        btn_stop.Enabled = False
        btn_browse.Enabled = True
        chk_recurse.Enabled = True
    End Sub

    Private Sub btn_browse_Click(ByVal sender As System.Object, ByVal evnt As System.EventArgs) Handles btn_browse.Click
        Dim dialog As New Windows.Forms.FolderBrowserDialog
        dialog.ShowDialog()
        ' A cancelled dialog leaves an empty path, and Directory.Exists is False for it, so the
        ' previous path and log are kept.
        If IO.Directory.Exists(dialog.SelectedPath) Then
            txt_watchpath.Text = dialog.SelectedPath
            ' Storing the path here lets FolderSpy_Load put it back on the next start.
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\BRITETRO\calbeLia", "Quelle", dialog.SelectedPath)
            btn_beobachten.Enabled = True
            btn_hwatch.Enabled = True
            btn_stop.Enabled = False
            txt_folderakt.Text = ""
        End If
        dialog.Dispose()
    End Sub

    Private Sub FolderSpy_Load(ByVal sender As System.Object, ByVal evnt As System.EventArgs) Handles MyBase.Load
        Dim folder As String = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\BRITETRO\calbeLia", "Quelle", "")
        ' A missing value gives the "" default, and a missing key gives Nothing. Either fails
        ' Exists, so only browsing is enabled and recursion starts checked.
        If Not IO.Directory.Exists(folder) Then
            btn_beobachten.Enabled = False
            btn_hwatch.Enabled = False
            btn_stop.Enabled = False
            btn_browse.Enabled = True
            chk_recurse.Enabled = True
            chk_recurse.Checked = True
        Else
            txt_watchpath.Text = folder
            btn_stop.Enabled = False
        End If
    End Sub

    Private Sub btn_logsave_Click(ByVal sender As System.Object, ByVal evnt As System.EventArgs) Handles btn_logsave.Click
        ' An empty log writes no file.
        If txt_folderakt.Text <> "" Then
            Dim current As String = IO.Directory.GetCurrentDirectory()
            Dim folder As String = txt_watchpath.Text
            Dim foldlen As Long = txt_watchpath.Text.Length
            ' The log name comes from the path with separators turned into dashes:
            ' "C:\Daten\Bilder" gives "Daten-Bilder", "\\srv\share" gives "srv-share", a drive
            ' root "D:\" gives "D", and "/srv/data/watch" gives "srv-data-watch".
            folder = Replace(Replace(folder, "\", "-"), "/", "-")
            ' A UNC path starts with two dashes after replacement, and a rooted slash path starts
            ' with one. The final branch drops a drive prefix such as "C:-".
            If Mid(folder, 1, 2) = "--" Then
                folder = Mid(folder, 3, foldlen)
            ElseIf Mid(folder, 1, 1) = "-" Then
                folder = Mid(folder, 2, foldlen)
            ElseIf Len(folder) = 3 Then
                folder = Mid(folder, 1, 1)
            Else
                folder = Mid(folder, 4, foldlen)
            End If
            ' Appends to an existing file, so saving twice duplicates text still in the box.
            IO.File.AppendAllText(current & "\" & folder & ".log", txt_folderakt.Text)
            MsgBox("Die Ausgabe wurde in die Datei" & vbCrLf & current & "\" & folder & ".log" & vbCrLf & "geschrieben", MsgBoxStyle.Information, "Log-Datei gesichert")
        End If
    End Sub

    ''' <summary>
    ''' Hiding the icon again also stops balloon tips, because logchange checks NotifyIcon1.Visible.
    ''' </summary>
    Private Sub NotifyIcon1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon1.Click
        Me.Show()
        WindowState = FormWindowState.Normal
        NotifyIcon1.Visible = False
    End Sub
End Class
