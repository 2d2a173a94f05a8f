<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wizpage_download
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
        Me.components = New System.ComponentModel.Container()
        Me.txtlocal = New System.Windows.Forms.TextBox()
        Me.optlocal = New System.Windows.Forms.RadioButton()
        Me.optdownload = New System.Windows.Forms.RadioButton()
        Me.cbversion = New System.Windows.Forms.ComboBox()
        Me.lbprog = New System.Windows.Forms.Label()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.panselect = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btcancel = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.panselect.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtlocal
        '
        Me.txtlocal.Location = New System.Drawing.Point(21, 0)
        Me.txtlocal.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtlocal.Name = "txtlocal"
        Me.txtlocal.Size = New System.Drawing.Size(520, 21)
        Me.txtlocal.TabIndex = 42
        '
        'optlocal
        '
        Me.optlocal.AutoSize = True
        Me.optlocal.Location = New System.Drawing.Point(3, 62)
        Me.optlocal.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.optlocal.Name = "optlocal"
        Me.optlocal.Size = New System.Drawing.Size(233, 19)
        Me.optlocal.TabIndex = 40
        Me.optlocal.Text = "Lokales Installationspaket auswählen"
        Me.optlocal.UseVisualStyleBackColor = True
        '
        'optdownload
        '
        Me.optdownload.AutoSize = True
        Me.optdownload.Checked = True
        Me.optdownload.Location = New System.Drawing.Point(3, 4)
        Me.optdownload.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.optdownload.Name = "optdownload"
        Me.optdownload.Size = New System.Drawing.Size(380, 19)
        Me.optdownload.TabIndex = 41
        Me.optdownload.TabStop = True
        Me.optdownload.Text = "Installationspaket herunterladen (Internetverbindung erforderlich)"
        Me.optdownload.UseVisualStyleBackColor = True
        '
        'cbversion
        '
        Me.cbversion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbversion.FormattingEnabled = True
        Me.cbversion.Location = New System.Drawing.Point(22, 30)
        Me.cbversion.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbversion.Name = "cbversion"
        Me.cbversion.Size = New System.Drawing.Size(520, 23)
        Me.cbversion.TabIndex = 39
        Me.cbversion.Visible = False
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
        Me.pb1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(644, 10)
        Me.pb1.TabIndex = 43
        Me.pb1.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'panselect
        '
        Me.panselect.Controls.Add(Me.Button1)
        Me.panselect.Controls.Add(Me.txtlocal)
        Me.panselect.Enabled = False
        Me.panselect.Location = New System.Drawing.Point(1, 87)
        Me.panselect.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.panselect.Name = "panselect"
        Me.panselect.Size = New System.Drawing.Size(646, 70)
        Me.panselect.TabIndex = 45
        Me.panselect.Visible = False
        '
        'Button1
        '
        Me.Button1.AutoSize = True
        Me.Button1.Location = New System.Drawing.Point(21, 29)
        Me.Button1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(122, 26)
        Me.Button1.TabIndex = 43
        Me.Button1.Text = "Datei auswählen"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btcancel
        '
        Me.btcancel.AutoSize = True
        Me.btcancel.Location = New System.Drawing.Point(3, 41)
        Me.btcancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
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
        Me.Panel1.Controls.Add(Me.btcancel)
        Me.Panel1.Controls.Add(Me.pb1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 273)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(644, 71)
        Me.Panel1.TabIndex = 47
        '
        'wizpage_download
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.panselect)
        Me.Controls.Add(Me.optlocal)
        Me.Controls.Add(Me.optdownload)
        Me.Controls.Add(Me.cbversion)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "wizpage_download"
        Me.Size = New System.Drawing.Size(644, 344)
        Me.panselect.ResumeLayout(False)
        Me.panselect.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtlocal As System.Windows.Forms.TextBox
    Friend WithEvents optlocal As System.Windows.Forms.RadioButton
    Friend WithEvents optdownload As System.Windows.Forms.RadioButton
    Friend WithEvents cbversion As System.Windows.Forms.ComboBox
    Friend WithEvents lbprog As System.Windows.Forms.Label
    Friend WithEvents pb1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents panselect As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btcancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
