''' <summary>
''' A setup wizard form that shows one page at a time from an ordered list of page records, hosts
''' the active page's control in a panel, and highlights the page's step in a progress strip above
''' it. Load fills the list with either a database-only pair of pages or a single start page, and
''' SetupPagelist and SetupEndpagelist later cut the list back and append a flow chosen by a key
''' string. The back button moves the index down directly, while the next button only calls the
''' active page's DoNextPage, and the index advances through InitNextPage. The active page can also
''' set the captions and enabled state of both buttons through its events. Closing asks for
''' confirmation unless the last page is showing.
''' </summary>
Public Class setupwizard

    ''' <summary>
    ''' Created on the first WriteLog call in append mode and then reused for every later line.
    ''' </summary>
    Private m_log As IO.TextWriter
    ''' <summary>
    ''' Writes a timestamped line, prefixed with an error marker when iserror is True, and flushes
    ''' each line so the file stays current. Any failure, such as a locked file, is shown in a
    ''' message box instead of being thrown.
    ''' </summary>
    Sub WriteLog(msg As String, iserror As Boolean)
        Try
            If m_log Is Nothing Then
                m_log = New IO.StreamWriter(Application.StartupPath & "\Kontor_Install.log", True, System.Text.Encoding.Default)
            End If
            If iserror Then
                m_log.Write("*** ERROR *** ")
            End If
            m_log.WriteLine(String.Format("{0} - {1}", Now, msg))
            m_log.Flush()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Fehler")
        End Try
    End Sub


    ''' <summary>
    ''' -1 means no page has been shown yet. InitPage sets this index, and SetupEndpagelist uses it
    ''' to decide which pages are kept. Setting PageIndex changes only the number and does not load
    ''' a page.
    ''' </summary>
    Private m_currentpageindex As Integer = -1
    ''' <summary>
    ''' Gibt den Index der aktiven Seite zurück oder legt ihn fest
    ''' </summary>
    Public Property PageIndex As Integer
        Get
            Return m_currentpageindex
        End Get
        Set(ByVal value As Integer)
            m_currentpageindex = value
        End Set
    End Property


    Private WithEvents CurrentPage As IWizardpage = Nothing
    ''' <summary>
    ''' Distinct ProgressStep names in page order. The Setup methods reset it to empty, which makes
    ''' the next InitPage rebuild the progress strip.
    ''' </summary>
    Private stepList As New List(Of String)
    Private Pagelist As New List(Of WizpageInfo)
    ''' <summary>
    ''' AllowNext sets the next button's starting enabled state and AllowPrev sets the back button's
    ''' visibility. A page with an empty ProgressStep adds no column to the strip and highlights
    ''' none.
    ''' </summary>
    Private Class WizpageInfo
        Public Title, Description As String
        Public AllowPrev As Boolean = True
        Public AllowNext As Boolean = True
        Public ProgressStep As String = ""

        Public Wpage As IWizardpage
    End Class

    Private Sub setupwizard_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.PictureBox1.Image = regdbstart.G_APP_CONFIG_R4.Image
        Me.Label6.Text = String.Format("(c) 2019 talmeria software GmbH{0}Kontor R4 // Installationsassistent ({1})", vbCrLf, Application.ProductVersion)

        stepList = New List(Of String)

        'Init Pagelist
        If regdbstart.G_INSTALLMODE_DBONLY Then
            Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_database,
                         .Title = "Datenbank",
                         .Description = "Konfigurieren Sie den Datenbank-Server für Kontor R4.",
                         .ProgressStep = "Installation"})
            Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_finalize,
                         .Title = "Installation fertigstellen",
                         .Description = "",
                         .AllowNext = False,
                         .ProgressStep = "Fertig"})
        Else
            'Standartmäßige Registrierung
            Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_start,
                         .Title = "Willkommen",
                         .Description = "Dieser Assistent unterstützt Sie das ERP-System Kontor R4 zu installieren und einzurichten.",
                         .AllowPrev = False})
        End If

        ' The progress strip stays hidden at index 0, so the first page shows no steps.
        InitPage(0)
    End Sub

    ''' <summary>
    ''' Rebuilds the strip as a single row with one equal percentage column per step. Each panel's
    ''' Tag holds the step name, which InitPage compares against the page's ProgressStep. With an
    ''' empty list the loop never runs, so no division happens.
    ''' </summary>
    Public Sub InitProgressSteps(stepList As List(Of String))
        Me.ProgressSteps.Controls.Clear()
        Me.ProgressSteps.ColumnStyles.Clear()
        Me.ProgressSteps.ColumnCount = stepList.Count
        Me.ProgressSteps.RowCount = 1

        For Each item As String In stepList
            ' VB's / operator divides in floating point, so 3 steps give about 33.33 percent each
            ' rather than 33.
            Dim w As New ColumnStyle(SizeType.Percent, CDec(100 / stepList.Count))
            Me.ProgressSteps.ColumnStyles.Add(w)

            Dim newpan As New Panel
            newpan.Margin = New Padding(0)
            newpan.Tag = item
            newpan.Dock = DockStyle.Fill
            With newpan.Controls
                .Add(New Label() With {
                     .Text = item,
                     .Padding = New Padding(12, 3, 0, 0),
                     .AutoSize = True})
            End With
            Me.ProgressSteps.Controls.Add(newpan)
        Next
    End Sub

    ''' <summary>
    ''' Keeps only page 0 and appends the flow for startopt. "sap" and any unknown key leave just
    ''' page 0. Because stepList is reset here, the next InitPage rebuilds the strip for the new
    ''' flow.
    ''' </summary>
    Public Sub SetupPagelist(startopt As String)

        stepList = New List(Of String)
        Dim removed As New List(Of WizpageInfo)
        ' Pages are collected first and removed afterwards, so no index is read from a list that
        ' is shrinking.
        For i As Integer = 1 To Pagelist.Count - 1
            removed.Add(Pagelist.Item(i))
        Next

        'entfernt die übrigen Seiten aus der Pagelist
        For Each item In removed
            Pagelist.Remove(item)
        Next

        Select Case startopt
            Case "standard"
                'Installationsroutine die nach der Registrierung gestartet wird / Ablauf Setup
                Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_license,
                        .Title = "Nutzungsbedingungen",
                        .AllowNext = False,
                        .Description = "Bitte lesen und akzeptieren Sie den Lizenzvertrag für Kontor R4.",
                        .ProgressStep = "Vorbereiten"})
                Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_download,
                        .Title = "Installationspaket laden",
                        .Description = "Bitte wählen Sie ein Installationspaket für Kontor R4.",
                        .ProgressStep = "Installation"})
                Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_settings,
                        .Title = "Programmdateien installieren",
                        .Description = "Festlegen des Installationsverzeichnisses und der Verknüpfungen.",
                        .ProgressStep = "Installation"})
                Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_syncruntime,
                        .Title = "Runtime-Dateien installieren",
                        .Description = "Installieren der erforderlichen Runtime-Dateien für die aktuelle Programmversion.",
                        .ProgressStep = "Installation"})
                Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_register,
                        .Title = "Lizenzen anfordern",
                        .AllowPrev = False,
                        .Description = "Fordern Sie eine kostenlose Lizenz- / Freischaltungsdatei an.",
                        .ProgressStep = "Lizenzierung"})
                Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_database_localdb,
                          .Title = "Datenbank",
                          .AllowPrev = False,
                          .Description = "Konfigurieren Sie den Datenbank-Server für Kontor R4.",
                          .ProgressStep = "Datenbank"})
                Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_finalize,
                        .Title = "Herzlichen Glückwunsch",
                        .Description = "Die Installation von Kontor R4 wurde erfolgreich abgeschlossen!",
                        .AllowPrev = True,
                        .AllowNext = False,
                        .ProgressStep = "Fertig"})
            Case "runtime"
                Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_tools_syncruntime,
                        .Title = "Runtime-Module synchronisieren",
                        .AllowNext = True,
                        .Description = "In diesem Schritt werden die von Kontor benötigten Runtime-Module ermittelt und mit der aktuell verfügbaren Version synchronisiert.",
                        .ProgressStep = "Runtime"})

            Case "sql"
                ' Page 0 is already the only page left, so the truncation in SetupEndpagelist only
                ' matters if the current index is past it.
                SetupEndpagelist("sqlinstall")
            Case "sap"

        End Select


    End Sub

    ''' <summary>
    ''' Keeps every page up to and including the current one and replaces the rest. For example, at
    ''' index 2 of 6 pages, pages 3 to 5 are removed and the new pages start at index 3. At index -1
    ''' the whole list is cleared.
    ''' </summary>
    Public Sub SetupEndpagelist(opt As String)

        stepList = New List(Of String)
        Dim removed As New List(Of WizpageInfo)

        For i As Integer = m_currentpageindex + 1 To Pagelist.Count - 1
            removed.Add(Pagelist.Item(i))
        Next

        'entfernt die übrigen Seiten aus der Pagelist
        For Each item In removed
            Pagelist.Remove(item)
        Next


        'Installationsroutine die ausgeführt wird wenn Sie nicht über die Registrierung gestartet wird / Ablauf Setup
        Select Case opt
            Case "standard"
                Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_finalize,
                        .Title = "Installation Fertigstellen",
                        .Description = "",
                        .AllowNext = False})
            Case "sqlinstall"
                Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_tools_sqllocaldb,
                          .Title = "Datenbank installieren",
                          .AllowNext = True,
                          .Description = "Microsoft SQL Server 2014 LocalDB ist eine leistungsfähige und kostenlose Datenbank für Kontor R4.",
                          .ProgressStep = "Datenbank"})
                Pagelist.Add(New WizpageInfo() With {.Wpage = New wizpage_database_localdb,
                          .Title = "Datenbank",
                          .AllowPrev = False,
                          .Description = "Konfigurieren Sie den Datenbank-Server für Kontor R4.",
                          .ProgressStep = "Datenbank"})
            ' An unknown option still leaves the list cut back after the current page.
            Case Else
                MsgBox("Ungültige Option: " & opt, MsgBoxStyle.Exclamation, "Fehler")
        End Select

    End Sub

    'Aktiviert den weiter Button
    Private Sub EnableNextButton(ByVal info As String, ByVal mode As Boolean) Handles CurrentPage.EnableNextButton
        ' An empty info keeps the current caption. A new caption stays until InitPage resets it.
        If info <> "" Then
            Me.btnext.Text = info
        End If
        Me.btnext.Enabled = mode
    End Sub
    'aktiviert den zurück button
    Private Sub EnablePrevButton(ByVal info As String, ByVal mode As Boolean) Handles CurrentPage.EnablePrevButton
        If info <> "" Then
            Me.btback.Text = info
        End If
        ' This only enables or disables the back button; its visibility comes from AllowPrev in
        ' InitPage.
        Me.btback.Enabled = mode
    End Sub

    'Initalisiert eine Seite mit einem bestimmten index aus der Pagelist
    Private Sub InitPage(ByVal num As Integer)
        ' num must be a valid index into Pagelist, or Item throws. The index is stored before the
        ' lookup.
        m_currentpageindex = num

        Dim wspage As WizpageInfo = Pagelist.Item(num)
        ' Assigning the WithEvents field moves the button event handlers from the previous page to
        ' this one.
        CurrentPage = wspage.Wpage

        Me.lbtitle.Text = wspage.Title
        Me.lbdsc.Text = wspage.Description

        'Initialisieren der Progressbar (erster Seitendurchlauf)
        If stepList.Count = 0 Or num = 0 Then
            '(Add steps as strings into your steplist)
            For Each item As WizpageInfo In Pagelist
                ' Collects each non-empty step once, in page order. The standard flow yields
                ' Vorbereiten, Installation, Lizenzierung, Datenbank and Fertig, which is five
                ' columns for seven pages.
                Select Case item.ProgressStep
                    Case ""

                    Case Else
                        If Not stepList.Contains(item.ProgressStep) Then
                            stepList.Add(item.ProgressStep)
                        End If
                End Select
            Next
            ' The strip is rebuilt only on page 0 or after a Setup method has cleared stepList.
            ' Moving between later pages keeps the existing strip.
            InitProgressSteps(stepList)
        End If
        Me.ProgressSteps.Visible = num > 0

        For Each item As Control In Me.ProgressSteps.Controls
            Dim pl As Panel = TryCast(item, Panel)
            If pl Is Nothing Then
                Continue For
            Else
                ' The column whose Tag matches this page's step turns black and all others turn
                ' dim gray.
                If pl.Tag.ToString() = wspage.ProgressStep Then
                    item.BackColor = Color.Black
                Else
                    pl.BackColor = Color.DimGray
                End If
            End If
        Next

        ' Resets the caption because a page's event may have changed it on an earlier page.
        Me.btnext.Text = "Weiter"
        Me.btnext.Enabled = wspage.AllowNext
        Me.btback.Visible = wspage.AllowPrev

        ' Page objects are created once when the list is built, so going back re-adds the same
        ' instance and its state.
        Me.panpage.Controls.Clear()
        ' Every Wpage must be a UserControl, or this cast throws.
        CType(wspage.Wpage, UserControl).Dock = DockStyle.Fill
        Me.panpage.Controls.Add(CType(wspage.Wpage, UserControl))
        ' PreparePage runs after the control is docked and placed in the panel.
        wspage.Wpage.PreparePage()
    End Sub

    ''' <summary>
    ''' Initialisiert die vorherige Seite (zurück) aus der Pagelist
    ''' </summary>
    Private Sub btback_Click(sender As Object, e As EventArgs) Handles btback.Click
        ' Nothing happens on page 0. The previous page's AllowPrev is not checked here; only the
        ' button's visibility guards going back.
        If m_currentpageindex > 0 Then
            'Die Seite davor initalisieren
            InitPage(m_currentpageindex - 1)
        End If
    End Sub

    'Springt in die 'weiter' Funktion der aktiven benutzerseite (Wizardpage)
    Private Sub btnext_Click(sender As Object, e As EventArgs) Handles btnext.Click
        ' The form never advances on its own here; the active page decides whether to move on.
        If CurrentPage IsNot Nothing Then
            CurrentPage.DoNextPage()
        End If
    End Sub


    'Initialisiert die nächste Seite aus der Pagelist
    Public Sub InitNextPage()
        ' Nothing happens on the last page.
        If m_currentpageindex < Pagelist.Count - 1 Then
            Me.InitPage(m_currentpageindex + 1)
        End If
    End Sub

    Private Sub setupwizard_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Dim result As MsgBoxResult
        ' The last page closes without a prompt. An empty list also closes silently while the
        ' index is still -1.
        If m_currentpageindex = Pagelist.Count - 1 Then
            Return
        End If

        result = MsgBox("Möchten Sie die Installation von Kontor R4 wirklich abbrechen?", MsgBoxStyle.YesNo, "Installation abbrechen?")
        If result = MsgBoxResult.Yes Then
        Else
            ' Any answer other than Yes cancels the close.
            e.Cancel = True
            Exit Sub
        End If
    End Sub

End Class
