' The jobs of FolderSpy, used as a user does. The test run has its own HOME (see README), and
' each test starts with an empty calbeLia key and its own folder as working directory.
Public Class FolderSpyTests
    Implements IDisposable

    ''' <summary>
    ''' Registry.SetValue with this full path creates the key again after the constructor removed
    ''' it, and the form keeps the saved folder in the value "Quelle".
    ''' </summary>
    Const Key As String = "HKEY_CURRENT_USER\Software\BRITETRO\calbeLia"
    ''' <summary>
    ''' A random name under the temp path gives each test instance its own working folder, which
    ''' Dispose deletes with everything in it.
    ''' </summary>
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Only this subfolder is ever stored as the folder to watch, while the saved *.log files are
    ''' looked for in work itself.
    ''' </summary>
    Private ReadOnly watched As String = Path.Combine(work, "watch")
    ''' <summary>
    ''' Holds the form opened last; Open replaces it and Close disposes it.
    ''' </summary>
    Private spy As FolderSpy

    ' Creates the main form the way the program's start does.
    Private Class Start
        Inherits Global.calbeLia.My.MyApplication
        ''' <summary>
        ''' OnCreateMainForm is the application framework's hook that sets MainForm, so calling it
        ''' directly builds the form without running the application's message loop, and the tests
        ''' pump messages themselves.
        ''' </summary>
        Function Form() As FolderSpy
            OnCreateMainForm()
            Return MainForm
        End Function
    End Class

    Public Sub New()
        ' False means no exception when the tree does not exist yet, as on the first test of a
        ' run.
        Registry.CurrentUser.DeleteSubKeyTree("Software\BRITETRO", False)
        Directory.CreateDirectory(watched)
        ' The log-save tests expect .log files to appear in work, so relative paths must resolve
        ' there.
        Directory.SetCurrentDirectory(work)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
        ' The current directory is moved out of work first, because Windows cannot delete a
        ' directory that is some process's current directory.
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(work, True)
    End Sub

    Private Sub Close()
        If spy Is Nothing Then Return
        ' watchfolder is disposed separately before the form and is checked for Nothing, since a
        ' test may never start watching.
        If spy.watchfolder IsNot Nothing Then spy.watchfolder.Dispose()
        spy.Dispose()
    End Sub

    Private Sub Open()
        ' Closing first lets a test reopen the form, as when a later run is simulated, without
        ' leaving the previous form alive.
        Close()
        spy = New Start().Form()
        spy.Show()
    End Sub

    Private Sub OpenWatched()
        ' The folder is stored before the form is built, so the form finds it at creation the way
        ' it would on a later run.
        Registry.SetValue(Key, "Quelle", watched)
        Open()
    End Sub

    Private Function WaitFor(done As Func(Of Boolean), Optional seconds As Integer = 10) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        ' DoEvents lets the form's handlers and queued UI messages run while the test thread
        ' waits, and Sleep keeps the loop from spinning. With a condition that is always False, as
        ' in the recursive watching test, it just pumps messages for the given seconds.
        Do Until done() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        ' done is checked once more after the deadline, so a condition met on the last pass still
        ' counts as True.
        Return done()
    End Function

    Private Sub AssertLogged(text As String)
        ' The wait result is ignored; Assert.Contains then fails with the actual log text in its
        ' message.
        WaitFor(Function() spy.txt_folderakt.Text.Contains(text))
        Assert.Contains(text, spy.txt_folderakt.Text)
    End Sub

    ' Answers the next modal dialog from inside its message loop; dispose the timer when done.
    Private Function Answer(reply As Action(Of Form)) As Timer
        ' A Windows Forms timer ticks on the UI thread, and a modal dialog's own message loop
        ' keeps dispatching it, so the tick runs while PerformClick is still blocked showing the
        ' dialog.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ' Copied to an array because reply may close the dialog and change OpenForms
                ' during the loop; any open form other than spy counts as the dialog.
                For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If dialog IsNot spy Then
                        ' Stopped before reply so a later tick cannot answer the same dialog a
                        ' second time.
                        timer.Stop()
                        reply(dialog)
                    End If
                Next
            End Sub
        timer.Start()
        Return timer
    End Function

    Private Shared Function Find(Of T As Control)(parent As Control, Optional text As String = Nothing) As T
        For Each child As Control In parent.Controls
            ' Depth-first: a child's descendants are searched before its later siblings, text
            ' Nothing matches any caption, and Nothing is returned when no control matches.
            If TypeOf child Is T AndAlso (text Is Nothing OrElse child.Text = text) Then Return child
            Dim inner As T = Find(Of T)(child, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    <Fact>
    Sub FirstRunOnlyAllowsChoosingAFolder()
        ' No folder is saved, so only browsing is offered and subfolders start included.
        Open()
        Assert.Equal("BriteTro: Ordner-Spion 1.1", spy.Text)
        Assert.True(spy.btn_browse.Enabled)
        Assert.False(spy.btn_beobachten.Enabled)
        Assert.False(spy.btn_hwatch.Enabled)
        Assert.False(spy.btn_stop.Enabled)
        Assert.True(spy.chk_recurse.Checked)
    End Sub

    <Fact>
    Sub LaterRunShowsTheSavedFolderWhileItExists()
        OpenWatched()
        Assert.Equal(watched, spy.txt_watchpath.Text)
        Assert.True(spy.btn_beobachten.Enabled)
        Assert.False(spy.btn_stop.Enabled)

        ' With the saved folder gone, the next start shows no path even though the registry value
        ' remains.
        Directory.Delete(watched)
        Open()
        Assert.Equal("", spy.txt_watchpath.Text)
        Assert.False(spy.btn_beobachten.Enabled)
        Assert.False(spy.btn_hwatch.Enabled)
    End Sub

    <Fact>
    Sub ChoosingAFolderShowsAndStoresItWhileCancelChangesNothing()
        Open()
        ' Seeded text shows that Cancel leaves the log alone while choosing a folder clears it.
        spy.txt_folderakt.Text = "alt"
        Using Answer(Sub(dialog) Find(Of Button)(dialog, "Cancel").PerformClick())
            spy.btn_browse.PerformClick()
        End Using
        Assert.Equal("", spy.txt_watchpath.Text)
        Assert.Null(Registry.GetValue(Key, "Quelle", Nothing))
        Assert.False(spy.btn_beobachten.Enabled)
        Assert.Equal("alt", spy.txt_folderakt.Text)

        Dim home As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Using Answer(Sub(dialog)
                         Dim tree As TreeView = Find(Of TreeView)(dialog)
                         ' The dialog's tree root is expected to hold a child node labelled
                         ' "Personal" that stands for the Personal special folder.
                         tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Personal")
                         Find(Of Button)(dialog, "OK").PerformClick()
                     End Sub)
            spy.btn_browse.PerformClick()
        End Using
        Assert.Equal(home, spy.txt_watchpath.Text)
        Assert.Equal(home, Registry.GetValue(Key, "Quelle", Nothing))
        Assert.True(spy.btn_beobachten.Enabled)
        Assert.True(spy.btn_hwatch.Enabled)
        Assert.Equal("", spy.txt_folderakt.Text)
    End Sub

    <Fact>
    Sub WatchingLogsEachChangeInTheFolderAndItsSubfolders()
        OpenWatched()
        spy.btn_beobachten.PerformClick()
        Assert.Contains("Der Ordner wird derzeit überwacht", spy.Label1.Text)
        Dim file As String = Path.Combine(watched, "a.txt")
        IO.File.WriteAllText(file, "a")
        AssertLogged("Das Objekt '" & file & "' wurde erstellt am ")
        IO.File.SetAttributes(file, FileAttributes.ReadOnly)
        AssertLogged("Das Objekt '" & file & "' wurde verändert am ")
        IO.File.Delete(file)
        AssertLogged("Das Objekt '" & file & "' wurde gelöscht am ")
        Dim subfolder As String = Directory.CreateDirectory(Path.Combine(watched, "sub")).FullName
        AssertLogged("Das Objekt '" & subfolder & "' wurde erstellt am ")
        ' Pauses one second, still pumping messages, between creating the subfolder and writing
        ' into it.
        WaitFor(Function() False, 1)
        IO.File.WriteAllText(Path.Combine(subfolder, "c.txt"), "c")
        AssertLogged("Das Objekt '" & Path.Combine(subfolder, "c.txt") & "' wurde erstellt am ")
        Directory.Move(subfolder, Path.Combine(watched, "renamed"))
        ' A rename is logged with the old full path but only the new name.
        AssertLogged("Das Objekt '" & subfolder & "' wurde in 'renamed' umbenannt am ")
    End Sub

    <Fact>
    Sub WatchingWithoutSubfoldersLeavesThemOut()
        Dim subfolder As String = Directory.CreateDirectory(Path.Combine(watched, "sub")).FullName
        OpenWatched()
        ' Unchecked before watching starts, so the watch is set up without subfolders.
        spy.chk_recurse.Checked = False
        spy.btn_beobachten.PerformClick()
        IO.File.WriteAllText(Path.Combine(subfolder, "c.txt"), "c")
        IO.File.WriteAllText(Path.Combine(watched, "d.txt"), "d")
        ' d.txt is written after c.txt, so waiting for it gives any event for c.txt time to appear
        ' before the negative check.
        AssertLogged("d.txt' wurde erstellt am ")
        Assert.DoesNotContain("c.txt", spy.txt_folderakt.Text)
    End Sub

    <Fact>
    Sub StopEndsTheLogUntilWatchingStartsAnew()
        OpenWatched()
        spy.btn_beobachten.PerformClick()
        spy.btn_hwatch.PerformClick()
        spy.btn_stop.PerformClick()
        Assert.Equal("Zu überprüfender Ordner:", spy.Label1.Text)
        Assert.True(spy.btn_browse.Enabled)
        Assert.True(spy.btn_beobachten.Enabled)
        Assert.True(spy.btn_hwatch.Enabled)
        Assert.True(spy.chk_recurse.Enabled)
        Assert.False(spy.btn_stop.Enabled)
        IO.File.WriteAllText(Path.Combine(watched, "a.txt"), "a")
        ' One second with an empty log is taken to mean that nothing is watched after Stop.
        Assert.False(WaitFor(Function() spy.txt_folderakt.Text <> "", 1))

        spy.btn_beobachten.PerformClick()
        IO.File.WriteAllText(Path.Combine(watched, "b.txt"), "b")
        AssertLogged("b.txt' wurde erstellt am ")
        ' Watching again does not bring back the change made while stopped.
        Assert.DoesNotContain("a.txt", spy.txt_folderakt.Text)
    End Sub

    <Fact>
    Sub HiddenWatchingMovesToTheTrayUntilTheIconIsClicked()
        OpenWatched()
        spy.btn_hwatch.PerformClick()
        Assert.False(spy.Visible)
        Assert.True(spy.NotifyIcon1.Visible)
        Dim file As String = Path.Combine(watched, "a.txt")
        IO.File.WriteAllText(file, "a")
        AssertLogged("' wurde erstellt am ")
        Assert.StartsWith("Das Objekt '" & file & "' wurde erstellt am ", spy.NotifyIcon1.BalloonTipText)

        ' NotifyIcon has no public way to raise Click, so its protected OnClick is invoked by
        ' reflection.
        GetType(NotifyIcon).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(spy.NotifyIcon1, {EventArgs.Empty})
        Assert.True(spy.Visible)
        Assert.False(spy.NotifyIcon1.Visible)
    End Sub

    <Fact>
    Sub SavingTheLogAppendsItToAFileNamedAfterTheFolder()
        OpenWatched()
        Dim caption As String = Nothing
        Using Answer(Sub(box)
                         caption = box.Text
                         box.Close()
                     End Sub)
            spy.btn_logsave.PerformClick()
            ' An empty log shows no message box and writes no file.
            Assert.Null(caption)
            Assert.Empty(Directory.GetFiles(work, "*.log"))

            ' The text ends with CRLF, so two appended saves read back as the text written twice.
            spy.txt_folderakt.Text = "Das Objekt 'a.txt' wurde erstellt am 15.12.2026" & vbCrLf
            spy.btn_logsave.PerformClick()
        End Using
        Assert.Equal("Log-Datei gesichert", caption)
        Dim saved As String = Assert.Single(Directory.GetFiles(work, "*.log"))
        Assert.EndsWith("-watch.log", saved)
        Assert.Equal(spy.txt_folderakt.Text, IO.File.ReadAllText(saved))

        Using Answer(Sub(box) box.Close())
            spy.btn_logsave.PerformClick()
        End Using
        ' A second save appends to the same file instead of replacing it.
        Assert.Equal(spy.txt_folderakt.Text & spy.txt_folderakt.Text, IO.File.ReadAllText(saved))
    End Sub

    <Fact>
    Sub TheLogIsNamedAfterThePathWithoutDriveOrLeadingSeparators()
        Open()
        spy.txt_folderakt.Text = "x"
        ' Each pair is a watched path and the expected log name. The drive letter's colon and any
        ' leading separators are dropped, and the remaining separators of either kind become "-",
        ' so "\\srv\share" gives "srv-share" and "D:\" gives "D".
        For Each named As String() In {New String() {"C:\Daten\Bilder", "Daten-Bilder"}, New String() {"\\srv\share", "srv-share"},
                                      New String() {"D:\", "D"}, New String() {"/srv/data/watch", "srv-data-watch"}}
            spy.txt_watchpath.Text = named(0)
            Using Answer(Sub(box) box.Close())
                spy.btn_logsave.PerformClick()
            End Using
            ' named(0) is the failure message, so a failing case names its path.
            Assert.True(IO.File.Exists(Path.Combine(work, named(1) & ".log")), named(0))
        Next
    End Sub
End Class
