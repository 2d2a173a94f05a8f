<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class setupwizard
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(setupwizard))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnext = New System.Windows.Forms.Button()
        Me.btback = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lbdsc = New System.Windows.Forms.Label()
        Me.lbtitle = New System.Windows.Forms.Label()
        Me.panpage = New System.Windows.Forms.Panel()
        Me.ProgressSteps = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 280)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(569, 24)
        Me.Label1.TabIndex = 7
        Me.Label1.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label6.Location = New System.Drawing.Point(8, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(39, 14)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Label6"
        '
        'btnext
        '
        Me.btnext.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnext.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnext.ForeColor = System.Drawing.Color.White
        Me.btnext.Location = New System.Drawing.Point(529, 15)
        Me.btnext.Name = "btnext"
        Me.btnext.Size = New System.Drawing.Size(128, 43)
        Me.btnext.TabIndex = 9
        Me.btnext.Text = "Weiter"
        Me.btnext.UseVisualStyleBackColor = True
        '
        'btback
        '
        Me.btback.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btback.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btback.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btback.ForeColor = System.Drawing.Color.White
        Me.btback.Location = New System.Drawing.Point(390, 15)
        Me.btback.Name = "btback"
        Me.btback.Size = New System.Drawing.Size(133, 43)
        Me.btback.TabIndex = 9
        Me.btback.Text = "Zurück"
        Me.btback.UseVisualStyleBackColor = True
        Me.btback.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(25, Byte), Integer), CType(CType(138, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Panel1.Controls.Add(Me.btback)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.btnext)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 531)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(669, 70)
        Me.Panel1.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 280)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(572, 27)
        Me.Label7.TabIndex = 7
        Me.Label7.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox1.Image = Global.Kontor_R4_Setup.My.Resources.Resources.R4_Logo
        Me.PictureBox1.Location = New System.Drawing.Point(457, 12)
        Me.PictureBox1.MaximumSize = New System.Drawing.Size(200, 81)
        Me.PictureBox1.MinimumSize = New System.Drawing.Size(200, 81)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(200, 81)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 43
        Me.PictureBox1.TabStop = False
        '
        'lbdsc
        '
        Me.lbdsc.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbdsc.Location = New System.Drawing.Point(12, 82)
        Me.lbdsc.Name = "lbdsc"
        Me.lbdsc.Size = New System.Drawing.Size(423, 43)
        Me.lbdsc.TabIndex = 42
        Me.lbdsc.Text = "(description)"
        '
        'lbtitle
        '
        Me.lbtitle.BackColor = System.Drawing.Color.Transparent
        Me.lbtitle.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbtitle.Location = New System.Drawing.Point(10, 47)
        Me.lbtitle.Name = "lbtitle"
        Me.lbtitle.Size = New System.Drawing.Size(425, 35)
        Me.lbtitle.TabIndex = 41
        Me.lbtitle.Text = "(title)"
        '
        'panpage
        '
        Me.panpage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panpage.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panpage.BackColor = System.Drawing.Color.Transparent
        Me.panpage.Location = New System.Drawing.Point(11, 172)
        Me.panpage.Name = "panpage"
        Me.panpage.Size = New System.Drawing.Size(646, 350)
        Me.panpage.TabIndex = 44
        '
        'ProgressSteps
        '
        Me.ProgressSteps.BackColor = System.Drawing.Color.DimGray
        Me.ProgressSteps.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.ProgressSteps.ColumnCount = 1
        Me.ProgressSteps.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.ProgressSteps.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.ProgressSteps.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.ProgressSteps.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.ProgressSteps.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgressSteps.ForeColor = System.Drawing.Color.White
        Me.ProgressSteps.Location = New System.Drawing.Point(0, 128)
        Me.ProgressSteps.Name = "ProgressSteps"
        Me.ProgressSteps.RowCount = 1
        Me.ProgressSteps.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProgressSteps.Size = New System.Drawing.Size(670, 25)
        Me.ProgressSteps.TabIndex = 46
        Me.ProgressSteps.Visible = False
        '
        'setupwizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(669, 601)
        Me.Controls.Add(Me.lbdsc)
        Me.Controls.Add(Me.ProgressSteps)
        Me.Controls.Add(Me.panpage)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbtitle)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "setupwizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Kontor R4 // Installationsassistent"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents btnext As Button
    Friend WithEvents btback As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label7 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents lbdsc As Label
    Friend WithEvents lbtitle As Label
    Friend WithEvents panpage As Panel
    Friend WithEvents ProgressSteps As TableLayoutPanel
End Class
