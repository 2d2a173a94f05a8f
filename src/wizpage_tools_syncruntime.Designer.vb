<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wizpage_tools_syncruntime
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lbprog = New System.Windows.Forms.Label()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btcancel = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.inppath = New System.Windows.Forms.TextBox()
        Me.lblink = New System.Windows.Forms.LinkLabel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbprog
        '
        Me.lbprog.AutoSize = True
        Me.lbprog.BackColor = System.Drawing.Color.Transparent
        Me.lbprog.Location = New System.Drawing.Point(3, 3)
        Me.lbprog.Name = "lbprog"
        Me.lbprog.Size = New System.Drawing.Size(197, 15)
        Me.lbprog.TabIndex = 44
        Me.lbprog.Text = "Dateien werden heruntergeladen..."
        Me.lbprog.Visible = False
        '
        'pb1
        '
        Me.pb1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pb1.Location = New System.Drawing.Point(0, 25)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(644, 10)
        Me.pb1.TabIndex = 43
        Me.pb1.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'btcancel
        '
        Me.btcancel.AutoSize = True
        Me.btcancel.Location = New System.Drawing.Point(3, 41)
        Me.btcancel.Name = "btcancel"
        Me.btcancel.Size = New System.Drawing.Size(80, 26)
        Me.btcancel.TabIndex = 46
        Me.btcancel.Text = "Abbrechen"
        Me.btcancel.UseVisualStyleBackColor = True
        Me.btcancel.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbprog)
        Me.Panel1.Controls.Add(Me.pb1)
        Me.Panel1.Controls.Add(Me.btcancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 273)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(644, 71)
        Me.Panel1.TabIndex = 49
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(174, 15)
        Me.Label2.TabIndex = 51
        Me.Label2.Text = "Kontor Installationsverzeichnis"
        '
        'inppath
        '
        Me.inppath.Location = New System.Drawing.Point(6, 18)
        Me.inppath.Name = "inppath"
        Me.inppath.ReadOnly = True
        Me.inppath.Size = New System.Drawing.Size(635, 21)
        Me.inppath.TabIndex = 52
        Me.inppath.Text = "C:\tmp\kontor_r4_r200"
        '
        'lblink
        '
        Me.lblink.AutoSize = True
        Me.lblink.Location = New System.Drawing.Point(3, 42)
        Me.lblink.Name = "lblink"
        Me.lblink.Size = New System.Drawing.Size(133, 15)
        Me.lblink.TabIndex = 53
        Me.lblink.TabStop = True
        Me.lblink.Text = "Verzeichnis auswählen"
        '
        'wizpage_tools_syncruntime
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.lblink)
        Me.Controls.Add(Me.inppath)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "wizpage_tools_syncruntime"
        Me.Size = New System.Drawing.Size(644, 344)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbprog As System.Windows.Forms.Label
    Friend WithEvents pb1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btcancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents inppath As System.Windows.Forms.TextBox
    Friend WithEvents lblink As System.Windows.Forms.LinkLabel
End Class
