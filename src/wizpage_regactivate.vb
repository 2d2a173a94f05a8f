''' <summary>
''' Activation wizard page that reads a registration file chosen by the user and writes the company
''' data and module serials into the installed configuration. DoNextPage runs ActivateRegistration
''' first, which fills the shared regdbstart.G_REGMODULES table and company name. Only if that
''' succeeds does it call WriteRegdata, which reads those shared values. The wizard advances only
''' when both steps succeed, and each step reports its own problem in a message box.
''' </summary>
Public Class wizpage_regactivate
    Implements IWizardpage
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Function DoNextPage() As Boolean Implements IWizardpage.DoNextPage
        If ActivateRegistration() Then
            If WriteRegdata() Then
                regdbstart.G_WIZARD.InitNextPage()
            End If

        End If
    End Function

    Public Event EnableNextButton(ByVal text As String, ByVal enable As Boolean) Implements IWizardpage.EnableNextButton

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim ofd = New OpenFileDialog()
        ofd.Filter = "Freischaltungsdatei (reginfo.txt)|*.txt"
        If ofd.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Return
        TextBox1.Text = ofd.FileName
    End Sub

    Private Function WriteRegdata() As Boolean
        Try
            Dim doc As New Xml.XmlDocument
            Dim cfile = G_TARGETDIR & "\config\config.xml"
            doc.Load(cfile)
            Dim companynode As Xml.XmlElement = Nothing
            ' Only the first contact whose groupname is company gets updated. When none matches, a
            ' new one is appended.
            For Each n As Xml.XmlElement In doc.DocumentElement("contacts").ChildNodes
                If n.GetAttribute("groupname") = "company" Then
                    companynode = n : Exit For
                End If
            Next
            If companynode Is Nothing Then
                companynode = doc.CreateElement("contact")
                companynode.SetAttribute("groupname", "company")
                doc.DocumentElement("contacts").AppendChild(companynode)
            End If
            companynode.SetAttribute("Name1", regdbstart.G_CO_Firma)
            companynode.SetAttribute("Name2", regdbstart.G_CO_Name2)
            companynode.SetAttribute("Street", regdbstart.G_CO_Street)
            companynode.SetAttribute("City", regdbstart.G_CO_City)
            companynode.SetAttribute("Zipcode", regdbstart.G_CO_Zipcode)
            companynode.SetAttribute("Email", regdbstart.G_CO_Email)
            companynode.SetAttribute("Phone", regdbstart.G_CO_Phone)
            companynode.SetAttribute("Web", regdbstart.G_CO_Web)
            companynode.SetAttribute("GlobalID", G_COMPANYGUID.ToString)
            doc.Save(cfile)

            Dim pfile = G_TARGETDIR & "\config\packages\config.xml"
            Dim docP As New Xml.XmlDocument
            docP.Load(pfile)

            ' Only Package elements whose Name is a key in G_REGMODULES get a Serial, so other
            ' packages keep their existing value.
            For Each x As Xml.XmlElement In docP.DocumentElement.ChildNodes
                If x.Name = "Package" Then
                    Dim pname = x.GetAttribute("Name")
                    If regdbstart.G_REGMODULES.ContainsKey(pname) Then
                        x.SetAttribute("Serial", regdbstart.G_REGMODULES(pname).ToString)
                    End If
                End If
            Next
            docP.Save(pfile)
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Fehler")
        End Try
        Return False
    End Function

    Private Function ActivateRegistration() As Boolean
        Dim f = TextBox1.Text

        If f = "" OrElse System.IO.File.Exists(f) = False Then
            MsgBox("Ungültige Freischaltungsdatei.", MsgBoxStyle.Exclamation, "Achtung") : Return False
        End If
        ' The table is replaced before any checks, so a rejected file leaves it empty.
        regdbstart.G_REGMODULES = New Hashtable
        Dim rdr As System.IO.TextReader = New System.IO.StreamReader(f)
        Dim zeile = rdr.ReadLine
        If zeile.IndexOf("Registrierung") < 0 Then
            MsgBox("Die angegebene Datei ist keine gültige Freischaltungsdatei.", MsgBoxStyle.Exclamation, "Fehler")
            Return False
        End If
        zeile = rdr.ReadLine
        ' An empty company name accepts any name in the file. Otherwise the trimmed line must
        ' match exactly, so "Nord " matches Nord but not nord.
        If zeile.Trim <> regdbstart.G_CO_Firma AndAlso regdbstart.G_CO_Firma <> "" Then
            MsgBox("Der Firmenname in der Freischaltungsdatei entspricht nicht dem eingegebenen Firmennamen.", MsgBoxStyle.Exclamation, "Achtung")
            Return False
        End If
        regdbstart.G_CO_Firma = zeile.Trim
        zeile = rdr.ReadLine
        ' Module lines are read until end of file or the first empty line, and lines without a
        ' semicolon are skipped. For "Lager;123;x" the name is Lager and the serial is 123.
        Do Until zeile Is Nothing OrElse zeile = ""
            If zeile.IndexOf(";") < 0 Then
                zeile = rdr.ReadLine
                Continue Do
            End If
            Dim mdlName = zeile.Split(";"c)(0)
            Dim serial = zeile.Split(";"c)(1)
            ' A module name listed twice makes Hashtable.Add throw.
            G_REGMODULES.Add(mdlName, serial)
            zeile = rdr.ReadLine
        Loop
        Return True
    End Function

    Public Sub PreparePage() Implements IWizardpage.PreparePage

    End Sub

    Public Event EnablePrevButton(ByVal text As String, ByVal enable As Boolean) Implements IWizardpage.EnablePrevButton
End Class
