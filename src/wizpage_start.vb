' First page of the wizard, where the user picks an install type with option buttons. DoNextPage
' passes the matching key to G_WIZARD.SetupPagelist and then moves on with InitNextPage.
' PreparePage resets the page to the standard option and hides the extra panel. Showing that panel
' checks the SQL option. Link labels open web pages, and a button starts a SQL Server Express
' installer from the user's Downloads folder.
Imports System.IO
Imports IWshRuntimeLibrary
Imports System.Data.Sql

Public Class wizpage_start
    Implements IWizardpage

    ''' <summary>
    ''' Command-line arguments handed to the SQL Server Express installer that Button1_Click starts.
    ''' </summary>
    Private setupoptions As String = "/ACTION=Install /SECURITYMODE=SQL /SAPWD=<SA_PASSWORD> /INSTANCENAME=kontor_net_r4 "

    ''' <summary>
    ''' The key "sap" is used whenever none of optstandard, optsql or opt_runtime is checked. The
    ''' page list must be set before InitNextPage is called.
    ''' </summary>
    Public Function DoNextPage() As Boolean Implements IWizardpage.DoNextPage
        If optstandard.Checked Then
            G_WIZARD.SetupPagelist("standard")
        ElseIf optsql.Checked Then
            G_WIZARD.SetupPagelist("sql")
        ElseIf opt_runtime.Checked Then
            G_WIZARD.SetupPagelist("runtime")
        Else
            G_WIZARD.SetupPagelist("sap")
        End If
        G_WIZARD.InitNextPage()
    End Function

    Public Event EnableNextButton(buttontext As String, mode As Boolean) Implements IWizardpage.EnableNextButton
    Public Sub PreparePage() Implements IWizardpage.PreparePage
        optstandard.Checked = True
        panopt.Visible = False
    End Sub

    Public Event EnablePrevButton(buttontext As String, mode As Boolean) Implements IWizardpage.EnablePrevButton

    ''' <summary>
    ''' Handles both optstandard and opttools, so the panel is visible exactly while opttools is
    ''' checked.
    ''' </summary>
    Private Sub optstandard_CheckedChanged(sender As Object, e As EventArgs) Handles optstandard.CheckedChanged, opttools.CheckedChanged
        panopt.Visible = opttools.Checked
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim instances As SqlDataSourceEnumerator = SqlDataSourceEnumerator.Instance
        Dim sqlServerNames As DataTable = instances.GetDataSources()

        Dim shell As New WshShellClass()
        ' The installer path is fixed to the Downloads folder under the user profile.
        ' Process.Start raises an exception if the file is not there.
        Dim sqlsetupDir As String = Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads")
        Dim sInfo As New ProcessStartInfo With {
             .FileName = Path.Combine(sqlsetupDir, "sqlexpress_2014_x64.exe"),
             .Arguments = setupoptions,
             .WindowStyle = ProcessWindowStyle.Normal
        }
        Process.Start(sInfo)
    End Sub

    ''' <summary>
    ''' Showing the panel checks optsql, and hiding it unchecks optsql.
    ''' </summary>
    Private Sub panopt_VisibleChanged(sender As Object, e As EventArgs) Handles panopt.VisibleChanged
        optsql.Checked = panopt.Visible
    End Sub

    Private Sub lblink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblink.LinkClicked
        Dim webAddress As String = "https://www.microsoft.com/de-de/download/details.aspx?id=42299"
        Process.Start(webAddress)
    End Sub

    Private Sub hpdoku_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles hpdoku.LinkClicked
        Dim webAddress As String = "http://downloads.talmeria.de/kontorR4/Installationsanleitung-Kontor_R4.pdf"

        Process.Start(webAddress)
    End Sub


End Class
