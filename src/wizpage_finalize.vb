''' <summary>
''' Final wizard page that can launch the installed program and then always ends the whole
''' application. DoNextPage joins the global target directory with the configured executable name.
''' It passes that path and the configured parameters to ExecuteCommandLine, then calls
''' Application.Exit whether or not the launch worked. PreparePage relabels Next as the finishing
''' button and disables Prev, so the user cannot go back. The two link labels open help pages.
''' </summary>
Public Class wizpage_finalize
    Implements IWizardpage

    Public Function DoNextPage() As Boolean Implements IWizardpage.DoNextPage
        If chkstart.Checked Then
            Dim p = G_TARGETDIR & "\" & G_APP_CONFIG_R4.ExeName
            ExecuteCommandLine(p, G_APP_CONFIG_R4.ExeParams)
        End If
        Application.Exit()
    End Function

    ''' <summary>
    ''' Starts the file directly rather than through the shell. A start failure is logged and
    ''' returned as False instead of being thrown.
    ''' </summary>
    Private Function ExecuteCommandLine(ByVal cmd As String, Optional ByVal params As String = "") As Boolean
        Try
            Dim psi = New System.Diagnostics.ProcessStartInfo(cmd)
            If params <> "" Then psi.Arguments = params
            psi.UseShellExecute = False
            psi.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(psi)
            Return True
        Catch ex As Exception
            Log(ex.Message)
        End Try
        Return False
    End Function

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Public Event EnableNextButton(ByVal text As String, ByVal enable As Boolean) Implements IWizardpage.EnableNextButton
    Public Event EnablePrevButton(ByVal text As String, ByVal enable As Boolean) Implements IWizardpage.EnablePrevButton
    Public Sub PreparePage() Implements IWizardpage.PreparePage
        RaiseEvent EnableNextButton("Fertig", True)
        RaiseEvent EnablePrevButton("", False)
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim p = "http://dokumentation.talmeria.de"
        Process.Start(p)
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Dim p = "http://www.talmeria.de/kontor-r4/erste-schritte"
        Process.Start(p)
    End Sub
End Class
