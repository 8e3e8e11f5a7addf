Imports Clipanizer.Update.Main
Imports System.Globalization.CultureInfo
Imports System.Runtime.InteropServices
Imports System.Net

Public Class frmUpdate
    ''' <summary>
    ''' URL of the update archive; it must be set before the form is shown, because the Shown
    ''' handler starts the download right away.
    ''' </summary>
    Public ZipUrl As String
    ''' <summary>
    ''' Working folder under the user's temp directory; the archive is saved here and the whole
    ''' folder is deleted after a successful replacement.
    ''' </summary>
    Dim strTempdir As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\Clipanizer Update"
    Dim strZipPath As String = IO.Path.Combine(strTempdir, "update.zip")
    ''' <summary>
    ''' Program directory whose contents are backed up, replaced from the archive and restored on
    ''' failure; it must be set before the form is shown.
    ''' </summary>
    Public pathExeDir As String
    ''' <summary>
    ''' WithEvents lets DownloadFinished and WebClient_Changed receive this client's completion and
    ''' progress events.
    ''' </summary>
    WithEvents WebClient As New WebClient
    ''' <summary>
    ''' Set by ReplaceProgramFiles to a "backup_rollback" subfolder of pathExeDir; DoRollback copies
    ''' from whatever path it holds.
    ''' </summary>
    Dim _rollbackdir As String = Nothing

#Region "DLL imports"
    ''' <summary>
    ''' ANSI profile API used by INI_Read; the caller supplies the output string as the buffer that
    ''' the function fills.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" _
        (ByVal lpApplicationName As String, _
         ByVal lpKeyName As String, ByVal lpDefault As String, _
         ByVal lpReturnedString As String, ByVal nSize As Integer, _
         ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" _
        (ByVal lpApplicationName As String, ByVal lpKeyName As String, _
         ByVal lpString As String, ByVal lpFileName As String) As Integer
    Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)
#End Region

    ''' <summary>
    ''' Only starts the download, so True means the transfer began, not that it finished. The result
    ''' and any transfer errors arrive later through DownloadFinished.
    ''' </summary>
    Private Function DownloadFiles() As Boolean
        Try
            ' The target folder must exist before WebClient can create update.zip inside it.
            If IO.Directory.Exists(strTempdir) = False Then IO.Directory.CreateDirectory(strTempdir)
            ' Returns at once; a bad or missing ZipUrl throws here and falls into the Catch
            ' blocks, while network failures show up later as e.Error in DownloadFinished.
            WebClient.DownloadFileAsync(New Uri(ZipUrl), strZipPath)
        Catch webEx As WebException
            lblTitle.Text = GetString("Update failed", "Update fehlgeschlagen")
            lblStatus.Text = GetString("An error occured. Please try again later.", "Ein Fehler ist aufgetreten. Bitte versuchen Sie es später erneut.")
            Return False
        Catch ioEx As IO.IOException
            lblTitle.Text = GetString("Update failed", "Update fehlgeschlagen")
            lblStatus.Text = GetString("An error occured.", "Ein Fehler ist aufgetreten.")
            Return False
        Catch ex As Exception
            lblTitle.Text = GetString("Update failed", "Update fehlgeschlagen")
            lblStatus.Text = GetString("An error occured.", "Ein Fehler ist aufgetreten.")
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Backs up the top-level files and subfolders of pathExeDir, unpacks the archive over the
    ''' program directory, then removes the temp and backup folders. Failures after the backup
    ''' starts call DoRollback; checks before that only set the labels and return False.
    ''' </summary>
    Private Function ReplaceProgramFiles() As Boolean
        _rollbackdir = IO.Path.Combine(pathExeDir, "backup_rollback")

        ' These checks run before any file is touched, so failing them needs no rollback.
        If IO.Directory.Exists(pathExeDir) = False Then
            lblTitle.Text = GetString("Update failed", "Update fehlgeschlagen")
            lblStatus.Text = GetString("An error occured replacing the program files (c01).", "Ein Fehler ist beim Ersetzen der Programmdateien aufgetreten (c01).")
            Return False
        End If

        If IO.File.Exists(strZipPath) = False Then
            lblTitle.Text = GetString("Update failed", "Update fehlgeschlagen")
            lblStatus.Text = GetString("An error occured replacing the program files (c02).", "Ein Fehler ist beim Ersetzen der Programmdateien aufgetreten (c02).")
            Return False
        End If
        Dim dirApp As New IO.DirectoryInfo(pathExeDir)

        ' Deleting an older backup first means the CopyTo calls below never hit an existing file,
        ' because CopyTo without overwrite throws IOException on a name clash.
        If IO.Directory.Exists(_rollbackdir) Then
            Try
                IO.Directory.Delete(_rollbackdir, True)
            Catch ioex As IO.IOException
                MsgBox(GetString("An error occured replacing the program files." & vbNewLine & _
                                 "Close all programs which access directory """ & _rollbackdir & _
                                 """ and run the update again.", _
                                 "Fehler beim Ersetzen von Programmdateien." & vbNewLine & _
                                 "Schließen Sie alle Programme, die auf das Verzeichnis """ & _rollbackdir & _
                                 """ zugreifen, und führen Sie das Update erneut aus.") & _
                                 vbNewLine & ioex.GetType.ToString & ": " & ioex.Message.ToString, _
                                 MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Clipanizer Update")
                Return False
            Catch ex As Exception
                MsgBox(GetString("An error occured replacing the program files." & vbNewLine & ex.GetType.ToString & ": " & ex.Message.ToString & vbNewLine & _rollbackdir, _
                                 "Fehler beim Ersetzen von Programmdateien." & vbNewLine & ex.GetType.ToString & ": " & ex.Message.ToString & vbNewLine & _rollbackdir), _
                       MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Clipanizer Update")
                Return False
            End Try
        End If
        IO.Directory.CreateDirectory(_rollbackdir)

        ' Only files directly in pathExeDir are copied here; subfolders are handled by the next
        ' loop.
        For Each zf As IO.FileInfo In dirApp.GetFiles
            Try
                zf.CopyTo(IO.Path.Combine(_rollbackdir, zf.Name))
            Catch ioex As IO.IOException
                MsgBox(GetString("An error occured replacing the program files." & vbNewLine & _
                                 "Close all programs which access file """ & zf.FullName & _
                                 """ and run the update again.", _
                                 "Fehler beim Ersetzen von Programmdateien." & vbNewLine & _
                                 "Schließen Sie alle Programme, die auf die Datei """ & zf.FullName & _
                                 """ zugreifen, und führen Sie das Update erneut aus.") & _
                                 vbNewLine & ioex.GetType.ToString & ": " & ioex.Message.ToString, _
                                 MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Clipanizer Update")
                ' Any files already copied to the backup are restored before returning, so a
                ' partial backup is still used.
                DoRollback()
                Return False
            Catch ex As Exception
                MsgBox(GetString("An error occured replacing the program files." & vbNewLine & ex.GetType.ToString & ": " & ex.Message.ToString & vbNewLine & _rollbackdir, _
                                 "Fehler beim Ersetzen von Programmdateien." & vbNewLine & ex.GetType.ToString & ": " & ex.Message.ToString & vbNewLine & _rollbackdir), _
                       MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Clipanizer Update")
                DoRollback()
                Return False
            End Try
        Next

        For Each zfolder As IO.DirectoryInfo In dirApp.GetDirectories
            ' The backup folder lives inside pathExeDir and appears in this list, so it is skipped
            ' to keep it from being copied into itself.
            If zfolder.FullName <> _rollbackdir Then
                Try
                    My.Computer.FileSystem.CopyDirectory(zfolder.FullName, IO.Path.Combine(_rollbackdir, zfolder.Name))
                Catch ioex As IO.IOException
                    MsgBox(GetString("An error occured replacing the program files." & vbNewLine & _
                                     "Close all programs which access directory """ & zfolder.FullName & _
                                     """ and run the update again.", _
                                     "Fehler beim Ersetzen von Programmdateien." & vbNewLine & _
                                     "Schließen Sie alle Programme, die auf das Verzeichnis """ & zfolder.FullName & _
                                     """ zugreifen, und führen Sie das Update erneut aus.") & _
                                     vbNewLine & ioex.GetType.ToString & ": " & ioex.Message.ToString, _
                                     MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Clipanizer Update")
                    DoRollback()
                    Return False
                Catch ex As Exception
                    MsgBox(GetString("An error occured replacing the program files." & vbNewLine & ex.GetType.ToString & ": " & ex.Message.ToString & vbNewLine & _rollbackdir, _
                                     "Fehler beim Ersetzen von Programmdateien." & vbNewLine & ex.GetType.ToString & ": " & ex.Message.ToString & vbNewLine & _rollbackdir), _
                           MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Clipanizer Update")
                    DoRollback()
                    Return False
                End Try
            End If
        Next
        Try
            ' Receives the program directory and the downloaded archive; any exception it throws
            ' triggers a restore from the complete backup.
            clsUnzip.UnpackData(pathExeDir, strZipPath)
        Catch ex As Exception
            MsgBox(GetString("An error occured replacing the program files." & vbNewLine & ex.GetType.ToString & ": " & ex.Message.ToString & vbNewLine & _rollbackdir, _
                             "Fehler beim Ersetzen von Programmdateien." & vbNewLine & ex.GetType.ToString & ": " & ex.Message.ToString & vbNewLine & _rollbackdir), _
                   MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Clipanizer Update")
            DoRollback()
            Return False
        End Try

        ' Cleanup failures are ignored, so the update still counts as successful even if the temp
        ' or backup folder is left behind.
        Try
            IO.Directory.Delete(strTempdir, True)
            IO.Directory.Delete(_rollbackdir, True)
        Catch ex As Exception
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Copies every file and subfolder in _rollbackdir back into pathExeDir, with overwrite turned
    ''' on. Returns True and deletes the backup on success. On failure it keeps the backup so it can
    ''' still be used, and returns False.
    ''' </summary>
    Private Function DoRollback() As Boolean
        lblTitle.Text = GetString("Executing rollback ...", "Roll-back wird durchgeführt ...")
        lblStatus.Text = GetString("Clipanizer tries to roll back update changes ...", "Clipanizer versucht die Änderungen rückgängig zu machen ...")

        Try
            Dim dirApp As New IO.DirectoryInfo(_rollbackdir)

            For Each zf As IO.FileInfo In dirApp.GetFiles
                ' The True argument overwrites files the update has already replaced. Without it,
                ' CopyTo would throw on every file that still exists.
                zf.CopyTo(IO.Path.Combine(pathExeDir, zf.Name), True)
            Next

            For Each zfolder As IO.DirectoryInfo In dirApp.GetDirectories
                My.Computer.FileSystem.CopyDirectory(zfolder.FullName, IO.Path.Combine(pathExeDir, zfolder.Name), True)
            Next

            lblTitle.Text = GetString("Update failed", "Update fehlgeschlagen")
            lblStatus.Text = GetString("An error occured replacing the program files (c04). Rollback of program data was successful.", "Ein Fehler ist aufgetreten während dem Ersetzen von Programmdateien (c04). Roll-back der Anwendungsdaten war erfolgreich.")

        Catch ex As Exception
            MsgBox("Rollback failed." & vbNewLine & ex.GetType.ToString & ": " & ex.Message.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Clipanizer Update")

            lblTitle.Text = GetString("Update failed", "Update fehlgeschlagen")
            lblStatus.Text = GetString("An error occured replacing the program files (c05). Rollback of program data failed.", "Ein Fehler ist aufgetreten während dem Ersetzen von Programmdateien (c05). Roll-back der Anwendungsdaten nicht erfolgreich.")
            Return False
        End Try

        ' Reached only after a full restore; the backup is no longer needed, and a failed delete
        ' is ignored.
        Try
            IO.Directory.Delete(_rollbackdir, True)
        Catch ex As Exception
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Activate, DoEvents and Update make the form paint before the download starts, so it does not
    ''' show up blank.
    ''' </summary>
    Private Sub frmUpdate_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Activate()
        Application.DoEvents()
        Me.Update()

        btnCancel.Text = GetString("Cancel", "Abbrechen")

        lblStatus.Visible = True
        lblTitle.Text = GetString("Updating Clipanizer ...", "Update wird durchgeführt ...")
        lblStatus.Text = GetString("Downloading files ...", "Dateien werden heruntergeladen ...")

        ' Continuous style lets barProgress show the percentages set in WebClient_Changed, which
        ' run from 0 to 100.
        barProgress.Style = ProgressBarStyle.Continuous
        Application.DoEvents()

        ' Pauses one second while still handling UI messages, through the Wait helper.
        Wait(1)

        DownloadFiles()
    End Sub

    ''' <summary>
    ''' Runs once the asynchronous download ends. A cancelled transfer and a transfer error take the
    ''' same failure path. Otherwise the file replacement runs here, on the thread that handles the
    ''' event.
    ''' </summary>
    Private Sub DownloadFinished(sender As System.Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles WebClient.DownloadFileCompleted
        ' the download process terminated.  Cleanup and inform the user

        If e.Cancelled = True Or e.Error IsNot Nothing Then ' There was some sort of error:
            barProgress.Visible = False
            lblStatus.Visible = False
            lblStatus.Visible = True

            lblTitle.Text = GetString("Update failed", "Update fehlgeschlagen")
            lblStatus.Text = GetString("An error occured while downloading the update files.", "Während dem Download des Updates ist ein Fehler aufgetreten.")

        Else ' Ok. File downloaded.
            ' Marquee style is used because ReplaceProgramFiles reports no progress; DoEvents
            ' below lets the style change and the new status text paint before the blocking work
            ' begins.
            Wait(1)
            barProgress.Style = ProgressBarStyle.Marquee

            lblStatus.Text = GetString("Extracting files ...", "Extrahiere Dateien ...")
            Application.DoEvents()
            Wait(1)
            ' On failure ReplaceProgramFiles or DoRollback has already set the title and status
            ' text, so this branch only adjusts what is visible.
            If ReplaceProgramFiles() Then
                barProgress.Visible = False
                lblStatus.Visible = False
                lblStatus.Visible = True

                lblTitle.Text = GetString("Update completed!", "Update abgeschlossen!")
                lblStatus.Text = GetString("Clipanizer has updated successfully." & vbNewLine & "Please restart Clipanizer.", "Clipanizer wurde erfolgreich upgedatet." & vbNewLine & "Bitte starten Sie Clipanizer neu.")

                ' After success the same button closes the program, because its handler calls
                ' Application.Exit.
                btnCancel.Text = "OK"
            Else
                lblStatus.Visible = False
                barProgress.Visible = False
                lblStatus.Visible = True
            End If
        End If
    End Sub

    Private Sub WebClient_Changed(ByVal sender As Object, ByVal Fortschritt As System.Net.DownloadProgressChangedEventArgs) Handles WebClient.DownloadProgressChanged
        ' Example: at 45 percent the label reads "Downloading files (45%)" in the English variant,
        ' and the bar value is set to 45.
        lblStatus.Text = GetString("Downloading files (", "Dateien werden heruntergeladen (") & Fortschritt.ProgressPercentage & "%)"
        barProgress.Value = Fortschritt.ProgressPercentage
    End Sub


    ''' <summary>
    ''' Reads one key from an INI file through a 1024-character buffer filled by the API. The return
    ''' value is the number of characters copied, so Substring trims the unused padding. Example:
    ''' for a stored value "abc" the call returns 3 and the result is "abc"; a missing key yields
    ''' strDefault, trimmed the same way.
    ''' </summary>
    Public Shared Function INI_Read(ByVal strSection As String, _
        ByVal strKey As String, ByVal strDefault As String, _
        ByVal strFile As String) As String
        Dim strText As String = Space(1024)
        Dim intCount As Integer = GetPrivateProfileString(strSection, strKey, strDefault, strText, strText.Length, strFile)

        Return strText.Substring(0, intCount)
    End Function


    Public Shared Function INI_Write(ByVal strSection As String, _
        ByVal strKey As String, ByVal strValue As String, _
        ByVal strFile As String) As Boolean
        ' WritePrivateProfileString returns zero on failure, so any non-zero result maps to True.
        Return Not (WritePrivateProfileString(strSection, strKey, strValue, strFile) = 0)
    End Function

    ''' <summary>
    ''' Flag and delay shared between Wait and Warten; Warten sets the flag, and the loop in Wait
    ''' keeps going until it does.
    ''' </summary>
    Dim WeiterGehts As Boolean = False
    Dim ms As Integer
    ''' <summary>
    ''' Pausiert die Anwendung für x Sekunden und verhindert weiterhin das Einfrieren der Anwendung
    ''' </summary>
    ''' <param name="Sekunden"></param>
    ''' <remarks></remarks>
    Public Sub Wait(ByVal Sekunden As Integer)
        ' Seconds become milliseconds for Thread.Sleep: Wait(1) gives ms = 1000.
        ms = Sekunden * 1000
        ' The flag is reset before the worker thread starts, so a True left over from an earlier
        ' wait cannot end this loop early.
        WeiterGehts = False
        Dim t1 As New System.Threading.Thread(AddressOf Warten)
        t1.Start()

        ' Spins on DoEvents instead of sleeping, so the form keeps repainting and handling clicks
        ' while the worker thread sleeps.
        Do
            Application.DoEvents()
        Loop Until WeiterGehts = True
    End Sub


    ''' <summary>
    ''' Runs on the background thread started by Wait; it sleeps for ms and then releases the
    ''' waiting loop.
    ''' </summary>
    Private Sub Warten()
        System.Threading.Thread.Sleep(ms)
        WeiterGehts = True
    End Sub

    Private Sub frmUpdate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing the window ends the whole application. The CloseReason check stops a repeat
        ' call, because Application.Exit closes this form again with ApplicationExitCall as the
        ' reason.
        If e.CloseReason <> CloseReason.ApplicationExitCall Then Application.Exit()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Application.Exit()
    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        ' Draws a light gray separator along the top edge of Panel1, as wide as the form.
        Using borderPen As New Pen(Color.FromArgb(223, 223, 223))
            e.Graphics.DrawLine(borderPen, New Point(0, 0), New Point(Me.Width, 0))
        End Using
    End Sub

End Class
