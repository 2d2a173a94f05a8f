<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wizpage_tools_sqllocaldb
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
        Me.lbprog = New System.Windows.Forms.Label()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btcancel = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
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
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(644, 88)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Die Datenbank Software (Microsoft SQL Server 2014 LocalDB) wird nun heruntergelad" &
    "en und anschließend automatisch installiert. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'wizpage_tools_sqllocaldb
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "wizpage_tools_sqllocaldb"
        Me.Size = New System.Drawing.Size(644, 344)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbprog As Label
    Friend WithEvents pb1 As ProgressBar
    Friend WithEvents Timer1 As Timer
    Friend WithEvents btcancel As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label1 As Label
End Class
