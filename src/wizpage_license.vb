''' <summary>
''' Shows the license text in a read-only box and raises EnableNextButton as the acceptance check
''' box changes, so the wizard can advance only after acceptance.
''' </summary>
Public Class wizpage_license
    Implements IWizardpage

    Public Event EnableNextButton As IWizardpage.EnableNextButtonEventHandler Implements IWizardpage.EnableNextButton
    Public Function DoNextPage() As Boolean Implements IWizardpage.DoNextPage

        G_WIZARD.InitNextPage()

    End Function

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If (CheckBox1.Checked) Then

            RaiseEvent EnableNextButton("", True)
        Else
            RaiseEvent EnableNextButton("", False)

        End If
    End Sub

    Public Sub PreparePage() Implements IWizardpage.PreparePage

        Dim s As String = My.Resources.ENDBENUTZER
        RichTextBox1.Rtf = s
        RichTextBox1.ReadOnly = True
        ' If the box was already checked, clearing it fires CheckedChanged, which disables Next
        ' again when the page is revisited.
        CheckBox1.Checked = False
    End Sub
    Public Event EnablePrevButton As IWizardpage.EnablePrevButtonEventHandler Implements IWizardpage.EnablePrevButton
End Class
