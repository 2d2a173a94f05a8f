<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wizpage_database_localdb
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.codbname = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.teuser = New System.Windows.Forms.TextBox()
        Me.tepw = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.optinteg = New System.Windows.Forms.RadioButton()
        Me.optsql = New System.Windows.Forms.RadioButton()
        Me.pansql = New System.Windows.Forms.Panel()
        Me.btcancel = New System.Windows.Forms.Button()
        Me.lbprog = New System.Windows.Forms.Label()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.btinstall = New System.Windows.Forms.Button()
        Me.panopt = New System.Windows.Forms.Panel()
        Me.optstandard = New System.Windows.Forms.RadioButton()
        Me.optuserdef = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pansql.SuspendLayout()
        Me.panopt.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'codbname
        '
        Me.codbname.Items.AddRange(New Object() {"(local)\KONTOR_NET_R4", "(local)"})
        Me.codbname.Location = New System.Drawing.Point(7, 29)
        Me.codbname.Name = "codbname"
        Me.codbname.Size = New System.Drawing.Size(335, 23)
        Me.codbname.TabIndex = 38
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 15)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "SQL Server auswählen:"
        '
        'teuser
        '
        Me.teuser.Location = New System.Drawing.Point(132, 3)
        Me.teuser.Name = "teuser"
        Me.teuser.Size = New System.Drawing.Size(97, 21)
        Me.teuser.TabIndex = 33
        '
        'tepw
        '
        Me.tepw.Location = New System.Drawing.Point(132, 32)
        Me.tepw.Name = "tepw"
        Me.tepw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tepw.Size = New System.Drawing.Size(187, 21)
        Me.tepw.TabIndex = 32
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 15)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "Anmeldename:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 34)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(62, 15)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "Kennwort:"
        '
        'optinteg
        '
        Me.optinteg.AutoSize = True
        Me.optinteg.Location = New System.Drawing.Point(5, 63)
        Me.optinteg.Name = "optinteg"
        Me.optinteg.Size = New System.Drawing.Size(294, 19)
        Me.optinteg.TabIndex = 39
        Me.optinteg.TabStop = True
        Me.optinteg.Text = "Windows-Authentifizierung (integrierte Sicherheit)"
        Me.optinteg.UseVisualStyleBackColor = True
        '
        'optsql
        '
        Me.optsql.AutoSize = True
        Me.optsql.Location = New System.Drawing.Point(5, 86)
        Me.optsql.Name = "optsql"
        Me.optsql.Size = New System.Drawing.Size(179, 19)
        Me.optsql.TabIndex = 40
        Me.optsql.TabStop = True
        Me.optsql.Text = "SQL Server Authentifizierung"
        Me.optsql.UseVisualStyleBackColor = True
        '
        'pansql
        '
        Me.pansql.Controls.Add(Me.Label4)
        Me.pansql.Controls.Add(Me.Label8)
        Me.pansql.Controls.Add(Me.tepw)
        Me.pansql.Controls.Add(Me.teuser)
        Me.pansql.Location = New System.Drawing.Point(18, 109)
        Me.pansql.Name = "pansql"
        Me.pansql.Size = New System.Drawing.Size(443, 58)
        Me.pansql.TabIndex = 41
        '
        'btcancel
        '
        Me.btcancel.AutoSize = True
        Me.btcancel.Location = New System.Drawing.Point(3, 41)
        Me.btcancel.Name = "btcancel"
        Me.btcancel.Size = New System.Drawing.Size(80, 26)
        Me.btcancel.TabIndex = 49
        Me.btcancel.Text = "Abbrechen"
        Me.btcancel.UseVisualStyleBackColor = True
        Me.btcancel.Visible = False
        '
        'lbprog
        '
        Me.lbprog.BackColor = System.Drawing.Color.Transparent
        Me.lbprog.Location = New System.Drawing.Point(3, 3)
        Me.lbprog.Name = "lbprog"
        Me.lbprog.Size = New System.Drawing.Size(628, 19)
        Me.lbprog.TabIndex = 48
        Me.lbprog.Text = "-"
        Me.lbprog.Visible = False
        '
        'pb1
        '
        Me.pb1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pb1.Location = New System.Drawing.Point(0, 25)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(644, 10)
        Me.pb1.TabIndex = 47
        Me.pb1.Visible = False
        '
        'btinstall
        '
        Me.btinstall.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btinstall.AutoSize = True
        Me.btinstall.BackColor = System.Drawing.Color.GreenYellow
        Me.btinstall.FlatAppearance.BorderColor = System.Drawing.Color.GreenYellow
        Me.btinstall.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btinstall.Location = New System.Drawing.Point(422, 18)
        Me.btinstall.Name = "btinstall"
        Me.btinstall.Size = New System.Drawing.Size(195, 34)
        Me.btinstall.TabIndex = 50
        Me.btinstall.Text = "SQL Server neu installieren"
        Me.btinstall.UseVisualStyleBackColor = False
        Me.btinstall.Visible = False
        '
        'panopt
        '
        Me.panopt.AutoSize = True
        Me.panopt.Controls.Add(Me.pansql)
        Me.panopt.Controls.Add(Me.Label1)
        Me.panopt.Controls.Add(Me.optinteg)
        Me.panopt.Controls.Add(Me.optsql)
        Me.panopt.Controls.Add(Me.btinstall)
        Me.panopt.Controls.Add(Me.codbname)
        Me.panopt.Location = New System.Drawing.Point(24, 88)
        Me.panopt.Name = "panopt"
        Me.panopt.Size = New System.Drawing.Size(620, 170)
        Me.panopt.TabIndex = 52
        Me.panopt.Visible = False
        '
        'optstandard
        '
        Me.optstandard.AutoSize = True
        Me.optstandard.Checked = True
        Me.optstandard.Location = New System.Drawing.Point(6, 3)
        Me.optstandard.Name = "optstandard"
        Me.optstandard.Size = New System.Drawing.Size(176, 19)
        Me.optstandard.TabIndex = 51
        Me.optstandard.TabStop = True
        Me.optstandard.Text = "Automatische Konfiguration"
        Me.optstandard.UseVisualStyleBackColor = True
        '
        'optuserdef
        '
        Me.optuserdef.AutoSize = True
        Me.optuserdef.Location = New System.Drawing.Point(6, 63)
        Me.optuserdef.Name = "optuserdef"
        Me.optuserdef.Size = New System.Drawing.Size(266, 19)
        Me.optuserdef.TabIndex = 53
        Me.optuserdef.Text = "Benutzerdefinierte Einstellungen verwenden"
        Me.optuserdef.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btcancel)
        Me.Panel1.Controls.Add(Me.pb1)
        Me.Panel1.Controls.Add(Me.lbprog)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 273)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(644, 71)
        Me.Panel1.TabIndex = 54
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(21, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(620, 35)
        Me.Label2.TabIndex = 55
        Me.Label2.Text = "Wählen Sie ""Benutzerdefinierte Einstellungen"", falls Sie den Datenbank-Server manu" & _
    "ell installiert haben, bzw. einen bereits vorhandenen Server nutzen möchten."
        '
        'wizpage_database
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.optuserdef)
        Me.Controls.Add(Me.panopt)
        Me.Controls.Add(Me.optstandard)
        Me.Controls.Add(Me.Label2)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "wizpage_database"
        Me.Size = New System.Drawing.Size(644, 344)
        Me.pansql.ResumeLayout(False)
        Me.pansql.PerformLayout()
        Me.panopt.ResumeLayout(False)
        Me.panopt.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents codbname As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents teuser As System.Windows.Forms.TextBox
    Friend WithEvents tepw As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents optinteg As System.Windows.Forms.RadioButton
    Friend WithEvents optsql As System.Windows.Forms.RadioButton
    Friend WithEvents pansql As System.Windows.Forms.Panel
    Friend WithEvents btcancel As System.Windows.Forms.Button
    Friend WithEvents lbprog As System.Windows.Forms.Label
    Friend WithEvents pb1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btinstall As System.Windows.Forms.Button
    Friend WithEvents panopt As System.Windows.Forms.Panel
    Friend WithEvents optstandard As System.Windows.Forms.RadioButton
    Friend WithEvents optuserdef As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
