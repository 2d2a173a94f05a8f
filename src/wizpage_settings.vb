Imports Ionic.Zip
Imports System.IO

''' <summary>
''' Installs the package into a directory the user picks. The page refuses a directory that already
''' holds a "config" subfolder, grants access rights with cacls, extracts G_ZIPFILE there with a
''' progress display, and then creates desktop and/or start-menu shortcuts. DoNextPage sets the
''' order of these steps. It must set G_TARGETDIR before CreateShortcuts, because shortcut targets
''' are built from it. The fields for extraction state are shared by DoUnzip, the ExtractProgress
''' handler and the cancel button. The EnableNextButton and EnablePrevButton events tell the host
''' wizard which buttons to enable.
''' </summary>
Public Class wizpage_settings
    Implements IWizardpage
    ''' <summary>
    ''' Filepath is relative to G_TARGETDIR. FileParams defaults to an empty string, so an entry
    ''' that sets no parameters gets empty shortcut arguments.
    ''' </summary>
    Private Class ShortcutInfo
        Public Name As String
        Public Filepath As String
        Public FileParams As String = ""
        Public Description As String
    End Class
    ''' <summary>
    ''' The page moves on only through G_WIZARD.InitNextPage after a successful extraction, and Prev
    ''' is disabled at that point. Prev is re-enabled after a failed or cancelled extraction or an
    ''' exception, and the Finally block re-enables Next on every path.
    ''' </summary>
    Public Function DoNextPage() As Boolean Implements IWizardpage.DoNextPage
        Try
            Dim TargetPath As String = Me.txtpath.Text
            'Installationsverzeichnis vorhanden?
            If Not Directory.Exists(TargetPath) Then
                Directory.CreateDirectory(TargetPath)
            Else
                'prüfen ob leer!
                Dim configPath As String = Path.Combine(TargetPath, "config")
                ' Only this subfolder counts as a sign of an earlier installation, so other files
                ' in the directory do not block installing there.
                If Directory.Exists(configPath) Then
                    MsgBox($"Das Verzeichnis [{TargetPath}] ist nicht leer, bitte wählen Sie ein anderes Installationsverzeichnis.", vbOKOnly + vbInformation, "Achtung")
                    Return False
                End If
            End If

            'Allen Nutzern volle Zugriffsrechte geben
            Dim cmd As String = """{0}"" /T /E /G Jeder:F"
            ' For TargetPath C:\Apps\Kontor_R4 this gives "C:\Apps\Kontor_R4" /T /E /G Jeder:F.
            ' The quotes keep paths with spaces as one argument, /T recurses, /E edits the
            ' existing ACL instead of replacing it, and /G grants F (full control) to the account
            ' named Jeder.
            cmd = String.Format(cmd, TargetPath)
            ' The result is ignored, so installation continues even if cacls produced no output.
            SetPermissions(cmd)


            If Me.DoUnzip Then
                ' CreateShortcuts builds every shortcut target from G_TARGETDIR, so it has to be
                ' set first.
                G_TARGETDIR = Me.txtpath.Text
                If Me.chkdesktop.Checked Then
                    CreateShortcuts(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
                End If
                If Me.chkstartmenu.Checked Then
                    ' CreateShortcuts creates this nested start-menu folder if it does not exist.
                    CreateShortcuts(Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\talmeria software\Kontor R4")
                End If
                G_WIZARD.InitNextPage()
                RaiseEvent EnablePrevButton("", False)
            Else
                RaiseEvent EnablePrevButton("", True)
            End If
        Catch ex As Exception
            Log(ex.Message)
            MsgBox(ex.Message, vbExclamation + vbOKOnly, "Fehler")
            RaiseEvent EnablePrevButton("", True)
        Finally
            RaiseEvent EnableNextButton("", True)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only if cacls wrote something to standard output; the exit code is not checked.
    ''' Standard output is read to the end before WaitForExit, so a full redirected pipe cannot
    ''' block the child process.
    ''' </summary>
    Private Function SetPermissions(cmd As String) As Boolean
        Try
            Dim p As New Process
            p.StartInfo.FileName = "cacls.exe"
            p.StartInfo.Arguments = cmd
            p.StartInfo.RedirectStandardOutput = True
            p.StartInfo.UseShellExecute = False
            p.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
            p.StartInfo.CreateNoWindow = True
            p.Start()
            Dim output As String = p.StandardOutput.ReadToEnd
            p.WaitForExit()
            p.Dispose()
            If output Is Nothing OrElse output = "" Then Return False
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation + vbOKOnly, "Fehler")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Writes two shortcuts into the folder: the main program from G_APP_CONFIG_R4 and the backup
    ''' utility. A .lnk file with the same name is deleted first, so a rerun replaces it.
    ''' </summary>
    Private Sub CreateShortcuts(folder As String)
        Try
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            Dim shortcuts As New List(Of ShortcutInfo)
            Dim item As New ShortcutInfo
            item.Name = G_APP_CONFIG_R4.ShortcutName
            item.Description = ""
            item.Filepath = G_APP_CONFIG_R4.ExeName
            item.FileParams = G_APP_CONFIG_R4.ExeParams
            shortcuts.Add(item)
            item = New ShortcutInfo
            item.Name = "Kontor R4 Backup-Utility"
            item.Description = "Datenbanksicherungen erstellen"
            item.Filepath = "prog20\kontor_backup.exe"
            shortcuts.Add(item)
            For Each entry In shortcuts
                Dim shell As New IWshRuntimeLibrary.WshShellClass
                Dim shortcut As IWshRuntimeLibrary.IWshShortcut
                Dim linkname As String = entry.Name
                Dim target As String = G_TARGETDIR & "\" & entry.Filepath
                Dim linkpath As String = folder & "\" & linkname & ".lnk"
                If File.Exists(linkpath) Then File.Delete(linkpath)
                shortcut = CType(shell.CreateShortcut(linkpath), IWshRuntimeLibrary.IWshShortcut)
                shortcut.TargetPath = target
                shortcut.Arguments = entry.FileParams
                Dim filename As String = IO.Path.GetFileName(target)
                ' Strips the file name and its preceding backslash. For example,
                ' C:\Apps\prog20\kontor_backup.exe minus 17 characters plus 1 gives
                ' C:\Apps\prog20.
                shortcut.WorkingDirectory = target.Substring(0, target.Length - filename.Length - 1)
                shortcut.Description = entry.Description
                shortcut.Save()
            Next
        Catch ex As Exception
            Log(ex.Message)
            MsgBox(ex.Message, vbExclamation + vbOKOnly, "Fehler beim Erstellen der Verknüpfungen.")
        End Try
    End Sub

    Public Event EnableNextButton As IWizardpage.EnableNextButtonEventHandler Implements IWizardpage.EnableNextButton
    Public Event EnablePrevButton As IWizardpage.EnablePrevButtonEventHandler Implements IWizardpage.EnablePrevButton

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to each new ZipFile that DoUnzip
    ''' assigns.
    ''' </summary>
    Private WithEvents zipfile As Ionic.Zip.ZipFile
    ''' <summary>
    ''' Holds the sum of uncompressed entry sizes, computed in DoUnzip; the progress bar uses entry
    ''' counts from the event arguments instead.
    ''' </summary>
    Private totalbytes As Int64 = 0
    Private currentbytes As Int64 = 0
    Private current_zipdescription As String = ""
    ''' <summary>
    ''' Set by btcancel_Click and read in the progress handler. DoUnzip resets it so that an earlier
    ''' cancel does not abort a new run.
    ''' </summary>
    Private m_cancelzip As Boolean = False

    ''' <summary>
    ''' Proposes Program Files\Kontor_R4 and hides the progress controls until extraction starts.
    ''' </summary>
    Public Sub PreparePage() Implements IWizardpage.PreparePage
        Me.txtpath.Text = GetProgramPath() & "\Kontor_R4"
        ShowPGElements(False)
    End Sub

    Private Function DoUnzip() As Boolean
        Try
            current_zipdescription = "Kontor R4 Dateien"
            m_cancelzip = False
            zipfile = New Ionic.Zip.ZipFile(G_ZIPFILE)
            totalbytes = 0
            currentbytes = 0
            For Each e As ZipEntry In zipfile.Entries
                totalbytes += e.UncompressedSize
            Next e
            Dim targetpath As String = Me.txtpath.Text
            If Not Directory.Exists(targetpath) Then
                Directory.CreateDirectory(targetpath)
            End If
            ' ExtractAll blocks the UI thread, so the Application.DoEvents call in the progress
            ' handler is what lets a click on cancel be handled mid-extraction.
            zipfile.ExtractAll(targetpath, ExtractExistingFileAction.OverwriteSilently)

            ' A cancel sets e.Cancel in the progress handler; returning False here makes
            ' DoNextPage re-enable Prev.
            If m_cancelzip Then
                ShowPGElements(False)
                Return False
            End If
            ShowPGElements(False)
            If m_cancelzip Then
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox("Das Installationspaket konnte nicht erfolgreich extrahiert werden: [" & ex.Message & "]. " & vbCrLf & vbCrLf & "Bitte kehren Sie zum vorherigen Installationsschritt zurück und laden das Installationspaket erneut herunter.", vbCritical + vbOKOnly, "Fehler")
        Finally
            ' Runs on success, failure and cancel alike, releasing the archive each time.
            If zipfile IsNot Nothing Then zipfile.Dispose()
        End Try
        Return False
    End Function


    ''' <summary>
    ''' The event fires for several stages, but only AfterExtractEntry updates the UI. For example,
    ''' with 40 of 200 entries done, the bar shows 20%.
    ''' </summary>
    Private Sub zipfile_ExtractProgress(sender As Object, e As ExtractProgressEventArgs) Handles zipfile.ExtractProgress
        Try
            If m_cancelzip Then
                e.Cancel = True
                ShowPGElements(False)
                Exit Sub
            End If
            If e.EventType = ZipProgressEventType.Extracting_AfterExtractEntry Then
                Me.pb1.Maximum = e.EntriesTotal
                Me.pb1.Value = e.EntriesExtracted
                Me.lbprog.Text = "Extrahiere: " & current_zipdescription
                ShowPGElements(True)
                Application.DoEvents()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub zipfile_ZipError(sender As Object, e As ZipErrorEventArgs) Handles zipfile.ZipError
        MsgBox(e.Exception.ToString)
    End Sub
    Private Function GetProgramPath() As String
        If Environment.Is64BitOperatingSystem Then
            Return Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        End If
        Return Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)
    End Function

    Private Sub btpath_Click(sender As Object, e As EventArgs) Handles btpath.Click
        Dim fbd As New FolderBrowserDialog()
        If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.txtpath.Text = fbd.SelectedPath
        End If
    End Sub


    ''' <summary>
    ''' Shows or hides the bar, label and cancel button together.
    ''' </summary>
    Private Sub ShowPGElements(mode As Boolean)
        Me.pb1.Visible = mode
        Me.lbprog.Visible = mode
        Me.btcancel.Visible = mode
    End Sub

    ''' <summary>
    ''' This only sets the flag; extraction actually stops at the next progress event, which the
    ''' DoEvents calls give a chance to run.
    ''' </summary>
    Private Sub btcancel_Click(sender As Object, e As EventArgs) Handles btcancel.Click
        m_cancelzip = True
        Application.DoEvents()
        RaiseEvent EnableNextButton("", True)
        RaiseEvent EnablePrevButton("", True)
        Application.DoEvents()
    End Sub
End Class
