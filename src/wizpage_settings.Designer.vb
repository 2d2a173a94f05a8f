<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wizpage_settings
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtpath = New System.Windows.Forms.TextBox()
        Me.btpath = New System.Windows.Forms.Button()
        Me.chkdesktop = New System.Windows.Forms.CheckBox()
        Me.chkstartmenu = New System.Windows.Forms.CheckBox()
        Me.lbprog = New System.Windows.Forms.Label()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.btcancel = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(138, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Installationsverzeichnis:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'txtpath
        '
        Me.txtpath.Location = New System.Drawing.Point(6, 18)
        Me.txtpath.Name = "txtpath"
        Me.txtpath.ReadOnly = True
        Me.txtpath.Size = New System.Drawing.Size(635, 21)
        Me.txtpath.TabIndex = 1
        '
        'btpath
        '
        Me.btpath.AutoSize = True
        Me.btpath.Location = New System.Drawing.Point(5, 45)
        Me.btpath.Name = "btpath"
        Me.btpath.Size = New System.Drawing.Size(143, 26)
        Me.btpath.TabIndex = 2
        Me.btpath.Text = "Verzeichnis auswählen"
        Me.btpath.UseVisualStyleBackColor = True
        '
        'chkdesktop
        '
        Me.chkdesktop.AutoSize = True
        Me.chkdesktop.Checked = True
        Me.chkdesktop.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkdesktop.Location = New System.Drawing.Point(6, 128)
        Me.chkdesktop.Name = "chkdesktop"
        Me.chkdesktop.Size = New System.Drawing.Size(228, 19)
        Me.chkdesktop.TabIndex = 3
        Me.chkdesktop.Text = "Verknüpfungen auf Desktop erstellen"
        Me.chkdesktop.UseVisualStyleBackColor = True
        '
        'chkstartmenu
        '
        Me.chkstartmenu.AutoSize = True
        Me.chkstartmenu.Checked = True
        Me.chkstartmenu.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkstartmenu.Location = New System.Drawing.Point(6, 153)
        Me.chkstartmenu.Name = "chkstartmenu"
        Me.chkstartmenu.Size = New System.Drawing.Size(236, 19)
        Me.chkstartmenu.TabIndex = 4
        Me.chkstartmenu.Text = "Verknüpfungen im Startmenü erstellen"
        Me.chkstartmenu.UseVisualStyleBackColor = True
        '
        'lbprog
        '
        Me.lbprog.AutoSize = True
        Me.lbprog.BackColor = System.Drawing.Color.Transparent
        Me.lbprog.Location = New System.Drawing.Point(3, 3)
        Me.lbprog.Name = "lbprog"
        Me.lbprog.Size = New System.Drawing.Size(156, 15)
        Me.lbprog.TabIndex = 46
        Me.lbprog.Text = "Dateien werden extrahiert..."
        Me.lbprog.Visible = False
        '
        'pb1
        '
        Me.pb1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pb1.Location = New System.Drawing.Point(3, 25)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(638, 10)
        Me.pb1.TabIndex = 45
        Me.pb1.Visible = False
        '
        'btcancel
        '
        Me.btcancel.AutoSize = True
        Me.btcancel.Location = New System.Drawing.Point(3, 41)
        Me.btcancel.Name = "btcancel"
        Me.btcancel.Size = New System.Drawing.Size(80, 26)
        Me.btcancel.TabIndex = 47
        Me.btcancel.Text = "Abbrechen"
        Me.btcancel.UseVisualStyleBackColor = True
        Me.btcancel.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 106)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 15)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "Verknüpfungen:"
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
        'wizpage_settings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkstartmenu)
        Me.Controls.Add(Me.chkdesktop)
        Me.Controls.Add(Me.btpath)
        Me.Controls.Add(Me.txtpath)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "wizpage_settings"
        Me.Size = New System.Drawing.Size(644, 344)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents txtpath As TextBox
    Friend WithEvents btpath As Button
    Friend WithEvents chkdesktop As CheckBox
    Friend WithEvents chkstartmenu As CheckBox
    Friend WithEvents lbprog As Label
    Friend WithEvents pb1 As ProgressBar
    Friend WithEvents btcancel As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel1 As Panel
End Class
