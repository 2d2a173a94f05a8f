Imports System.IO
Imports System.Text
''' <summary>
''' Wizard page that obtains registration data, either from a chosen file or from a web service
''' filled with the entered address, checks it with ValidateRegdata and writes the company contact
''' and package serials into the install's config files before the wizard may advance.
''' </summary>
Public Class wizpage_register
    Implements IWizardpage

    Public Function DoNextPage() As Boolean Implements IWizardpage.DoNextPage

        If Me.optexist.Checked Then
            ' The company fields are cleared so that ValidateRegdata skips its company-name
            ' comparison and takes the name from the file instead.
            G_CO_Firma = ""
            G_CO_Name2 = ""
            G_CO_Email = ""
            G_CO_Phone = ""
            G_CO_Street = ""
            G_CO_Zipcode = ""
            G_CO_City = ""

            If GetRegistrationByFile() Then
                ' The wizard advances only when the whole chain of read, validate and write
                ' returned True; otherwise the page stays open.
                G_WIZARD.InitNextPage()
            End If
        Else
            If GetRegistrationByWebservice() Then
                G_WIZARD.InitNextPage()
            End If
        End If

    End Function


    Public Event EnableNextButton As IWizardpage.EnableNextButtonEventHandler Implements IWizardpage.EnableNextButton

    Public Sub PreparePage() Implements IWizardpage.PreparePage

    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler, so the address panel can be edited only while the
    ''' new-registration option is selected.
    ''' </summary>
    Private Sub optneu_CheckedChanged(sender As Object, e As EventArgs) Handles optneu.CheckedChanged, optexist.CheckedChanged
        Me.panaddress.Enabled = Me.optneu.Checked
    End Sub

    Private Function GetRegistrationByWebservice() As Boolean
        Try
            If Me.inpfirma.Text.Length < 3 OrElse Me.inpemail.Text.Length < 5 OrElse Me.inpemail.Text.IndexOf("@") < 0 Then
                MsgBox("Bitte geben Sie gültige Werte in die fett beschrifteten Eingabefelder ein!", MsgBoxStyle.Exclamation, "Fehler")
                Return False
            End If

            Me.Cursor = Cursors.WaitCursor
            Dim link As String = "https://services.talmeria.example:1124/regservicev2/GetReginfo"
            ' The GUID comes first, then the input fields in fixed order, joined by "|"; the whole
            ' string is sent as Base64 of its UTF-8 bytes in the data parameter.
            Dim fields As String = G_COMPANYGUID.ToString & "|" & Me.inpfirma.Text & "|" & Me.inpemail.Text & "|" & Me.inpkontakt.Text & "|" & Me.inptel.Text & "|" & Me.inpstra.Text & "|" & Me.inpplz.Text & "|" & Me.inport.Text & "|" & Me.inpland.Text
            Dim Base64Data As String = Convert.ToBase64String(System.Text.UTF8Encoding.UTF8.GetBytes(fields))
            link += String.Format("?data={0}&version=Kontor R4/Modular", Base64Data)
            Dim http As New System.Net.WebClient
            http.Encoding = Encoding.UTF8
            Dim ret As String = http.DownloadString(link)
            Me.Cursor = Cursors.Default
            ' Any reply longer than 10 characters counts as registration text; the entered values
            ' are stored so ValidateRegdata checks the returned company name against the entered
            ' one.
            If ret.Length > 10 Then
                MsgBox("Wir haben Ihre Registrierung erhalten und eine Lizenz für die kostenlose Kontor R4 BUSINESS-Edition erstellt. Sie können diese Lizenz ab sofort im Rahmen unserer Allgemeinen Nutzungsbedingungen verwenden.", MsgBoxStyle.Information, "Achtung")
                G_REGDATA = ret
                G_CO_Firma = Me.inpfirma.Text
                G_CO_Name2 = Me.inpkontakt.Text
                G_CO_Email = Me.inpemail.Text
                G_CO_Phone = Me.inptel.Text
                G_CO_Street = Me.inpstra.Text
                G_CO_Zipcode = Me.inpplz.Text
                G_CO_City = Me.inport.Text
                Return ValidateRegdata()
            Else
                MsgBox("Die E-Mail mit Freischaltungsdatei konnte nicht erstellt werden. Bitte versuchen Sie es später noch einmal oder wenden Sie sich mit dem Problem per E-Mail an 'support@talmeria.example'.", MsgBoxStyle.Exclamation, "Fehler")
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Fehler")
        Finally
            ' Resets the cursor on every exit path, including exceptions from the download.
            Me.Cursor = Cursors.Default
        End Try
        ' Reached only after an exception, whose message was already shown.
        Return False
    End Function

    Private Function GetRegistrationByFile() As Boolean

        Dim dlg As New OpenFileDialog
        dlg.Filter = "Freischaltungsdatei (reginfo.txt)|*.txt"
        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Return False
        End If
        ' The whole file is read as UTF-8; read errors are not caught in this method.
        G_REGDATA = System.IO.File.ReadAllText(dlg.FileName, Encoding.UTF8)
        Return ValidateRegdata()
    End Function

    Public Event EnablePrevButton As IWizardpage.EnablePrevButtonEventHandler Implements IWizardpage.EnablePrevButton

    Private Function WriteRegdata() As Boolean
        Try
            Dim eassdoc As New Xml.XmlDocument()
            Dim eassfile As String = G_TARGETDIR & "\config\config.xml"
            eassdoc.Load(eassfile)

            Dim ged As Xml.XmlElement = Nothing
            ' The first contact whose groupname is "company" is reused, and one is created only if
            ' none exists, so repeated runs overwrite a single entry.
            For Each n As Xml.XmlElement In eassdoc.DocumentElement("contacts").ChildNodes
                If n.GetAttribute("groupname") = "company" Then
                    ged = n
                    Exit For
                End If
            Next
            If ged Is Nothing Then
                ged = eassdoc.CreateElement("contact")
                ged.SetAttribute("groupname", "company")
                eassdoc.DocumentElement("contacts").AppendChild(ged)
            End If
            ged.SetAttribute("Name1", G_CO_Firma)
            ged.SetAttribute("Name2", G_CO_Name2)
            ged.SetAttribute("Street", G_CO_Street)
            ged.SetAttribute("City", G_CO_City)
            ged.SetAttribute("Zipcode", G_CO_Zipcode)
            ged.SetAttribute("Email", G_CO_Email)
            ged.SetAttribute("Phone", G_CO_Phone)
            ged.SetAttribute("Web", G_CO_Web)
            ged.SetAttribute("GlobalID", G_COMPANYGUID.ToString)
            eassdoc.Save(eassfile)

            ' The contact file is saved before this file is loaded, so a failure here leaves the
            ' new contact data already written.
            Dim packagesfile As String = G_TARGETDIR & "\config\packages\config.xml"
            Dim packagesdoc As New Xml.XmlDocument()
            packagesdoc.Load(packagesfile)
            For Each n As Xml.XmlElement In packagesdoc.DocumentElement.ChildNodes
                If n.Name = "Package" Then
                    Dim l As String = n.GetAttribute("Name")
                    ' Only Package elements whose Name is a key from the registration data get a
                    ' Serial; all other packages keep their current value.
                    If G_REGMODULES.ContainsKey(l) = True Then
                        n.SetAttribute("Serial", G_REGMODULES(l).ToString())
                    End If
                End If
            Next
            packagesdoc.Save(packagesfile)
            Return True

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Fehler")
        End Try
        Return False
    End Function

    Private Function ValidateRegdata() As Boolean
        ' A fresh table on each call keeps modules from an earlier failed attempt out of the
        ' result.
        G_REGMODULES = New Hashtable
        ' Removing CR lets files with CRLF or LF endings split the same way.
        Dim sregdata() As String = G_REGDATA.Replace(vbCr, "").Split(CType(vbLf, Char()))
        Dim s As String = sregdata(0)
        If s.IndexOf("Registrierung") < 0 OrElse sregdata.Length < 2 Then
            MsgBox("Die angegebene Datei ist keine gültige Freischaltungsdatei.", MsgBoxStyle.Exclamation, "Fehler")
            Return False
        End If
        s = sregdata(1)
        ' The trimmed file name must equal the entered name exactly, case included, unless no name
        ' was entered, in which case the file's name is adopted.
        If s.Trim <> G_CO_Firma AndAlso G_CO_Firma <> "" Then
            MsgBox("Der Firmenname in der Freischaltungsdatei entspricht nicht dem eingegebenen Firmennamen.", MsgBoxStyle.Exclamation, "Achtung")
            Return False
        Else
            G_CO_Firma = s.Trim
        End If
        For n = 2 To sregdata.Length - 1
            s = sregdata(n)
            ' Lines without ";", such as a trailing empty line, are skipped; "FIBU;123;x" yields
            ' module "FIBU" with serial "123", and a repeated module name makes Hashtable.Add
            ' throw.
            If s.IndexOf(";") >= 0 Then
                Dim pkgname As String = s.Split(";"c)(0)
                Dim pkgserial As String = s.Split(";"c)(1)
                G_REGMODULES.Add(pkgname, pkgserial)
            End If
        Next
        ' Config files are written only after the header and company checks pass, and the write
        ' result becomes the validation result.
        Return WriteRegdata()
    End Function
End Class
