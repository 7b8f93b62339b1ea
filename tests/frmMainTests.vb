''' <summary>
''' Tests the form that copies the tree under the "updates" folder beside the application into the
''' install folder, driving it through its INSTALL button or calling CopyDirectory directly. xUnit
''' makes a new instance for each test, so the constructor's setup runs once per test. It makes a
''' random temporary folder current, creates the install folder under it, clears any leftover
''' updates folder and shows the form, and Dispose undoes each of these steps. MessagesShownBy
''' closes message boxes on a timer, so a test can count them without blocking. The tests check file
''' contents, the listed names, the counter and message texts, and whether the button is enabled
''' again.
''' </summary>
Public Class frmMainTests
    Implements IDisposable

    Private ReadOnly oldFolder As String = Environment.CurrentDirectory
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly updates As String = Path.Combine(Application.StartupPath, "updates")
    Private ReadOnly install As String
    Private ReadOnly form As New frmMain

    Public Sub New()
        Directory.CreateDirectory(work)
        Environment.CurrentDirectory = work
        ' On Linux the code's two spellings of the install folder are names under the working folder.
        Directory.CreateDirectory("c:\users\public\Tarot-SG2014")
        ' FullName makes install an absolute path, so later Path.Combine calls don't depend on the
        ' current directory.
        install = Directory.CreateDirectory("C:/users/public/Tarot-SG2014").FullName
        ' The updates folder lies outside the temporary folder, so it is cleared here and in
        ' Dispose to keep one test's files from reaching another.
        If Directory.Exists(updates) Then Directory.Delete(updates, True)
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Environment.CurrentDirectory = oldFolder
        Directory.Delete(work, True)
        If Directory.Exists(updates) Then Directory.Delete(updates, True)
    End Sub

    ' Runs the action, closing each message box that it opens, and tells how many it opened.
    Private Function MessagesShownBy(action As Action) As Integer
        Dim shown = 0
        ' The Tick handler runs on the UI thread, so it can close a box only while a modal box or
        ' DoEvents pumps messages during the action. Every open form other than the main one
        ' counts as one message.
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                        dialog.Close()
                                        shown += 1
                                    Next
                                End Sub
        closer.Start()
        action()
        ' Disposing stops the timer, so it can't close forms in later steps.
        closer.Dispose()
        Return shown
    End Function

    Private Sub Write(name As String, text As String)
        ' Creates the missing parent folders, so a nested path such as updates/sub/b.txt can be
        ' written in one call.
        Directory.CreateDirectory(Path.GetDirectoryName(name))
        File.WriteAllText(name, text)
    End Sub

    <Fact>
    Public Sub StartShowsAnEmptyMessageAndNoFilesCopied()
        Assert.Equal("", form.txt_install_msg.Text)
        Assert.Equal("0 files copied", form.txt_files_copied.Text)
    End Sub

    <Fact>
    Public Sub InstallCopiesNestedFilesOverOlderCopies()
        Write(Path.Combine(updates, "a.txt"), "new")
        Write(Path.Combine(updates, "sub", "b.txt"), "b")
        Write(Path.Combine(updates, "sub", "c.txt"), "c")
        Write(Path.Combine(install, "a.txt"), "old")

        ' PerformClick runs the whole update before returning. Zero messages means the copy
        ' reported no error.
        Assert.Equal(0, MessagesShownBy(AddressOf form.btn_start_update.PerformClick))

        Assert.Equal("new", File.ReadAllText(Path.Combine(install, "a.txt")))
        Assert.Equal("b", File.ReadAllText(Path.Combine(install, "sub", "b.txt")))
        Assert.Equal("c", File.ReadAllText(Path.Combine(install, "sub", "c.txt")))
        ' The names are sorted because the list follows copy order. Names appear without folders,
        ' so sub/b.txt shows as b.txt.
        Assert.Equal({"a.txt", "b.txt", "c.txt"}, form.ListBox1.Items.Cast(Of String)().OrderBy(Function(n) n))
        Assert.Equal("3 files copied", form.txt_files_copied.Text)
        Assert.Equal("Update completed !", form.txt_install_msg.Text)
        Assert.False(form.btn_start_update.Enabled)
    End Sub

    <Fact>
    Public Sub InstallIsRefusedWhileTheMainProgramRuns()
        Write(Path.Combine(updates, "a.txt"), "new")
        Dim standIn = Path.Combine(work, "Tarot-SG2014")
        File.Copy("/bin/sleep", standIn)
        ' The copy runs under the name Tarot-SG2014. The argument 30 keeps it alive for thirty
        ' seconds, long enough for the click.
        Using running = Process.Start(New ProcessStartInfo(standIn, "30") With {.UseShellExecute = False})
            Try
                Assert.Equal(1, MessagesShownBy(AddressOf form.btn_start_update.PerformClick))
            Finally
                ' Killing the process in Finally keeps a failed assertion from leaving it running.
                running.Kill()
            End Try
        End Using

        Assert.False(File.Exists(Path.Combine(install, "a.txt")))
        Assert.Empty(form.ListBox1.Items)
        Assert.True(form.btn_start_update.Enabled)
    End Sub

    <Fact>
    Public Sub FailedUpdateCanBeRunAgain()
        ' The constructor removed the updates folder, so this first click fails and shows one
        ' message.
        Assert.Equal(1, MessagesShownBy(AddressOf form.btn_start_update.PerformClick))
        Assert.Equal("Update failed...", form.txt_install_msg.Text)
        Assert.True(form.btn_start_update.Enabled)

        ' A second failure after one file, as the folder "sub" can't be made over a file of that name.
        Write(Path.Combine(updates, "a.txt"), "new")
        Write(Path.Combine(updates, "sub", "b.txt"), "b")
        Write(Path.Combine(install, "sub"), "in the way")
        Assert.Equal(1, MessagesShownBy(AddressOf form.btn_start_update.PerformClick))
        ' a.txt is copied before the subfolder is reached, so the counter reads 1 when the copy
        ' fails.
        Assert.Equal("1 files copied", form.txt_files_copied.Text)

        File.Delete(Path.Combine(install, "sub"))
        Assert.Equal(0, MessagesShownBy(AddressOf form.btn_start_update.PerformClick))
        Assert.Equal("new", File.ReadAllText(Path.Combine(install, "a.txt")))
        ' The counter reads 2 (a.txt and sub/b.txt), not 1 + 2 = 3, so it starts from zero on each
        ' run.
        Assert.Equal("2 files copied", form.txt_files_copied.Text)
        Assert.Equal("Update completed !", form.txt_install_msg.Text)
        Assert.False(form.btn_start_update.Enabled)
    End Sub

    <Fact>
    Public Sub ClickDuringAFailedCopyLeavesItFailed()
        Write(Path.Combine(updates, "a.txt"), "a")
        Write(Path.Combine(updates, "sub", "b.txt"), "b")
        Write(Path.Combine(install, "sub"), "in the way")
        ' Once "sub" has failed, the file in the way goes and INSTALL is clicked again, as DoEvents
        ' hands on a click during the copy.
        Dim clicked = False
        AddHandler form.txt_install_msg.TextChanged, Sub()
                                                         ' The clicked flag limits this to the first time the
                                                         ' text reads "Scanning subdirectory sub". Without
                                                         ' it, the nested click's own text changes would run
                                                         ' the handler again.
                                                         If clicked OrElse form.txt_install_msg.Text <> "Scanning subdirectory sub" Then Exit Sub
                                                         clicked = True
                                                         File.Delete(Path.Combine(install, "sub"))
                                                         form.btn_start_update.PerformClick()
                                                     End Sub

        ' One message in total, so the nested click must neither complete the copy nor show a
        ' second box.
        Assert.Equal(1, MessagesShownBy(AddressOf form.btn_start_update.PerformClick))

        Assert.True(clicked)
        Assert.Equal("Update failed...", form.txt_install_msg.Text)
        Assert.True(form.btn_start_update.Enabled)
    End Sub

    <Fact>
    Public Sub CopyWithoutOverwriteSkipsFilesAlreadyThere()
        Write(Path.Combine(updates, "a.txt"), "new")
        Write(Path.Combine(updates, "b.txt"), "b")
        Write(Path.Combine(install, "a.txt"), "old")
        ' CopyDirectory is called directly here, without the button, with install_active set
        ' beforehand.
        form.install_active = True

        ' With no third argument, existing files are kept: a.txt stays "old" and only b.txt is
        ' copied, so files_copied is 1.
        Assert.Equal(0, MessagesShownBy(Sub() form.CopyDirectory(updates, install)))

        Assert.Equal("old", File.ReadAllText(Path.Combine(install, "a.txt")))
        Assert.Equal("b", File.ReadAllText(Path.Combine(install, "b.txt")))
        Assert.Equal(1, form.files_copied)
        Assert.Equal({"b.txt"}, form.ListBox1.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub CopyToAFolderWhoseParentIsMissingIsAnError()
        Write(Path.Combine(updates, "a.txt"), "new")
        form.install_active = True

        ' The destination's parent "missing" does not exist. The test expects one error message,
        ' was_error set and no folders created.
        Assert.Equal(1, MessagesShownBy(Sub() form.CopyDirectory(updates, Path.Combine(work, "missing", "dest"), True)))

        Assert.True(form.was_error)
        Assert.False(Directory.Exists(Path.Combine(work, "missing")))
    End Sub
End Class
