Imports System.Reflection

''' <summary>
''' Starts the wizard through regdbstart.main on this thread and runs a test's steps inside its
''' message loop. Message boxes are modal: a timer answers each one from Answers (in order) and
''' records its text in Shown; one that no answer was queued for is closed and counted as
''' unexpected, which fails the test. A file or folder dialog takes the next of Picks: a file name
''' is typed into its name box, then it is confirmed (a folder dialog keeps the folder it opened on).
''' </summary>
Public Class WizardSession

    Public Shared ReadOnly Answers As New Queue(Of MsgBoxResult)
    Public Shared ReadOnly Shown As New List(Of String)
    Public Shared ReadOnly Picks As New Queue(Of String)
    Private Shared ReadOnly Unexpected As New List(Of String)

    Public Shared Sub Run(steps As Action(Of setupwizard))
        Answers.Clear()
        Shown.Clear()
        Picks.Clear()
        Unexpected.Clear()
        ' main loads the embedded assemblies once a process; a new start begins with none loaded.
        GetType(EmbeddedAssembly).GetField("dic", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        regdbstart.G_WIZARD = Nothing
        Dim failure As Exception = Nothing
        Dim boxes As New Timer With {.Interval = 50}
        AddHandler boxes.Tick, AddressOf AnswerMessageBoxes
        Dim starter As New Timer With {.Interval = 50}
        AddHandler starter.Tick,
            Sub()
                If regdbstart.G_WIZARD Is Nothing OrElse Not regdbstart.G_WIZARD.Visible Then Return
                starter.Stop()
                Try
                    steps(regdbstart.G_WIZARD)
                Catch ex As Exception
                    failure = ex
                End Try
                If Not regdbstart.G_WIZARD.IsDisposed Then
                    Answers.Clear()
                    Answers.Enqueue(MsgBoxResult.Yes)
                    regdbstart.G_WIZARD.Close()
                End If
            End Sub
        boxes.Start()
        starter.Start()
        regdbstart.main(New String() {})
        starter.Dispose()
        boxes.Dispose()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
        Assert.Empty(Unexpected)
    End Sub

    Private Shared Sub AnswerMessageBoxes(sender As Object, e As EventArgs)
        Dim boxtype As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")
        Dim dialogtype As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.CommonDialog+DialogForm")
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If box.GetType() Is boxtype Then
                Dim text As String = CStr(boxtype.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                Shown.Add(text)
                If Answers.Count > 0 Then
                    box.DialogResult = CType(Answers.Dequeue(), DialogResult)
                Else
                    Unexpected.Add(text)
                    box.DialogResult = DialogResult.Cancel
                End If
            ElseIf box.GetType() Is dialogtype Then
                If Picks.Count = 0 Then
                    Unexpected.Add(box.Text)
                    box.DialogResult = DialogResult.Cancel
                    Continue For
                End If
                Dim namebox As ComboBox = box.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).Skip(1).FirstOrDefault()
                Dim pick As String = Picks.Dequeue()
                If namebox IsNot Nothing Then namebox.Text = pick
                DirectCast(box.AcceptButton, Button).PerformClick()
            End If
        Next
    End Sub

    ''' <summary>Lets the message loop run until the condition holds.</summary>
    Public Shared Sub WaitUntil(condition As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > until Then Throw New TimeoutException("condition not reached in " & seconds & " s, on page " & regdbstart.G_WIZARD.lbtitle.Text & "; messages: " & String.Join(" | ", Shown))
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

End Class
