' Copies an updates folder beside the executable into a fixed public install folder, refreshing
' the form as it goes. The start button checks that the target program is not running and that the
' install folder exists, resets the shared counter and flags, then calls the recursive copy with
' overwrite on. The copy reports each file to the list box and counter label, pumps messages so
' the form stays live, and stops early if install_active is found false. Any exception sets
' was_error, which the button handler reads to pick the final message.
Imports System.IO
Public Class frmMain
    ''' <summary>
    ''' Shared by every recursive call, so it counts files across the whole tree, not one folder.
    ''' </summary>
    Public files_copied As Integer = 0
    Public install_active As Boolean = False
    Public was_error As Boolean = False
    ''' <summary>
    ''' Each call catches its own exception, so a failure inside one subfolder shows a message box
    ''' and the parent goes on with the next subfolder.
    ''' </summary>
    Sub CopyDirectory(ByVal SourcePath As String, ByVal DestPath As String, Optional ByVal Overwrite As Boolean = False)
        Try
            Dim SourceDir As New DirectoryInfo(SourcePath)
            Dim DestDir As New DirectoryInfo(DestPath)

            If SourceDir.Exists Then
                ' Only the immediate parent must exist, so each call adds at most one folder level
                ' and the recursion builds the deeper ones.
                If Not DestDir.Parent.Exists Then
                    was_error = True
                    Throw New DirectoryNotFoundException("Destination directory does not exist: " + DestDir.Parent.FullName)
                End If
                If Not DestDir.Exists Then
                    DestDir.Create()
                End If

                For Each fi As FileInfo In SourceDir.GetFiles()
                    ' With Overwrite, existing files are replaced; without it, a file already
                    ' present is skipped and not counted.
                    If Overwrite = True Then
                        fi.CopyTo(Path.Combine(DestDir.FullName, fi.Name), True)
                        txt_install_msg.Text = "Scanning " + fi.Name
                        ListBox1.Items.Add(fi.Name)
                        files_copied += 1
                        txt_files_copied.Text = files_copied & " files copied"
                        Application.DoEvents()
                        ' Exit Sub leaves only this call; each caller checks the flag again after
                        ' its recursive call and leaves too.
                        If install_active = False Then Exit Sub
                        Application.DoEvents()
                    Else
                        If Not File.Exists(Path.Combine(DestDir.FullName, fi.Name)) Then
                            fi.CopyTo(Path.Combine(DestDir.FullName, fi.Name), False)
                            txt_install_msg.Text = "Copying " + fi.Name
                            ListBox1.Items.Add(fi.Name)
                            files_copied += 1
                            txt_files_copied.Text = files_copied & " files copied"
                            Application.DoEvents()
                            If install_active = False Then Exit Sub
                            Application.DoEvents()
                        End If
                    End If
                Next

                For Each diSourceSubDir As DirectoryInfo In SourceDir.GetDirectories()
                    ' All files in this folder are copied before any subfolder is entered.
                    CopyDirectory(diSourceSubDir.FullName, Path.Combine(DestDir.FullName, diSourceSubDir.Name), Overwrite)
                    txt_install_msg.Text = "Scanning subdirectory " + diSourceSubDir.Name
                    If install_active = False Then Exit Sub
                    Application.DoEvents()
                Next
            Else
                was_error = True
                Throw New DirectoryNotFoundException("Source directory does not exist: " + SourceDir.FullName)
            End If
        Catch ex As Exception
            was_error = True
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txt_install_msg.Text = ""
        txt_files_copied.Text = "0 files copied"
    End Sub

    Private Sub btn_start_update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_start_update.Click

        ' A click that DoEvents hands on during a copy starts no second copy.
        If install_active Then Exit Sub
        Dim p() As Process
        p = Process.GetProcessesByName("Tarot-SG2014")
        ' The process name is matched without the .exe extension.
        If p.Count > 0 Then
            MsgBox("Tarot-SG2014 is running, please close it before updating the software")
            Exit Sub
        End If

        If Directory.Exists("c:\users\public\Tarot-SG2014") = False Then
            MsgBox("Please install the Tarot-SG2014 software before applying updates")
            End
        End If

        ListBox1.Items.Clear()
        files_copied = 0
        was_error = False
        ' Set before the copy so its flag checks do not exit at once.
        install_active = True

        CopyDirectory(Application.StartupPath & "/updates", "C:/users/public/Tarot-SG2014", True)
        install_active = False
        If was_error Then
            txt_install_msg.Text = "Update failed..."
        Else : txt_install_msg.Text = "Update completed !"

            ' Disabled only after success, so a failed run can be retried.
            btn_start_update.Enabled = False

        End If

    End Sub
End Class
