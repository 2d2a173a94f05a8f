<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wizpage_start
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
        Me.optstandard = New System.Windows.Forms.RadioButton()
        Me.opttools = New System.Windows.Forms.RadioButton()
        Me.panopt = New System.Windows.Forms.Panel()
        Me.opt_runtime = New System.Windows.Forms.RadioButton()
        Me.lblink = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.optsql = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.hpdoku = New System.Windows.Forms.LinkLabel()
        Me.panopt.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'optstandard
        '
        Me.optstandard.AutoSize = True
        Me.optstandard.Checked = True
        Me.optstandard.Location = New System.Drawing.Point(6, 0)
        Me.optstandard.Name = "optstandard"
        Me.optstandard.Size = New System.Drawing.Size(321, 19)
        Me.optstandard.TabIndex = 0
        Me.optstandard.TabStop = True
        Me.optstandard.Text = "Neue Installation von Kontor R4 auf diesem Computer"
        Me.optstandard.UseVisualStyleBackColor = True
        '
        'opttools
        '
        Me.opttools.AutoSize = True
        Me.opttools.Location = New System.Drawing.Point(6, 25)
        Me.opttools.Name = "opttools"
        Me.opttools.Size = New System.Drawing.Size(136, 19)
        Me.opttools.TabIndex = 2
        Me.opttools.Text = "Zusätzliche Aktionen"
        Me.opttools.UseVisualStyleBackColor = True
        '
        'panopt
        '
        Me.panopt.Controls.Add(Me.opt_runtime)
        Me.panopt.Controls.Add(Me.lblink)
        Me.panopt.Controls.Add(Me.Label1)
        Me.panopt.Controls.Add(Me.Button1)
        Me.panopt.Controls.Add(Me.optsql)
        Me.panopt.Location = New System.Drawing.Point(24, 47)
        Me.panopt.Name = "panopt"
        Me.panopt.Size = New System.Drawing.Size(582, 109)
        Me.panopt.TabIndex = 3
        Me.panopt.Visible = False
        '
        'opt_runtime
        '
        Me.opt_runtime.AutoSize = True
        Me.opt_runtime.Location = New System.Drawing.Point(3, 69)
        Me.opt_runtime.Name = "opt_runtime"
        Me.opt_runtime.Size = New System.Drawing.Size(234, 19)
        Me.opt_runtime.TabIndex = 8
        Me.opt_runtime.Text = "Kontor Runtime-Versionen abgleichen"
        Me.opt_runtime.UseVisualStyleBackColor = True
        '
        'lblink
        '
        Me.lblink.AutoSize = True
        Me.lblink.Location = New System.Drawing.Point(24, 42)
        Me.lblink.Name = "lblink"
        Me.lblink.Size = New System.Drawing.Size(271, 15)
        Me.lblink.TabIndex = 7
        Me.lblink.TabStop = True
        Me.lblink.Text = "SQL Server von Microsoft Website herunterladen"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(249, 15)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "(Microsoft SQL Server 2014 Express Edition)"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(476, 15)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(87, 27)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Test"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'optsql
        '
        Me.optsql.AutoSize = True
        Me.optsql.Location = New System.Drawing.Point(3, 3)
        Me.optsql.Name = "optsql"
        Me.optsql.Size = New System.Drawing.Size(292, 19)
        Me.optsql.TabIndex = 3
        Me.optsql.Text = "Datenbank-Server herunterladen und installieren"
        Me.optsql.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optstandard)
        Me.Panel1.Controls.Add(Me.opttools)
        Me.Panel1.Controls.Add(Me.panopt)
        Me.Panel1.Location = New System.Drawing.Point(0, 44)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(641, 180)
        Me.Panel1.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(321, 15)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Bitte wählen Sie eine der folgenden Installationsaktionen:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = My.Resources.Software_Made_in_Germany
        Me.PictureBox1.Location = New System.Drawing.Point(6, 230)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(184, 111)
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'hpdoku
        '
        Me.hpdoku.AutoSize = True
        Me.hpdoku.Location = New System.Drawing.Point(3, 0)
        Me.hpdoku.Name = "hpdoku"
        Me.hpdoku.Size = New System.Drawing.Size(230, 15)
        Me.hpdoku.TabIndex = 8
        Me.hpdoku.TabStop = True
        Me.hpdoku.Text = "Kontor R4 Installationsanleitung als PDF"
        Me.hpdoku.Visible = False
        '
        'wizpage_start
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.hpdoku)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "wizpage_start"
        Me.Size = New System.Drawing.Size(644, 344)
        Me.panopt.ResumeLayout(False)
        Me.panopt.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents optstandard As RadioButton
    Friend WithEvents opttools As RadioButton
    Friend WithEvents panopt As Panel
    Friend WithEvents optsql As RadioButton
    Friend WithEvents Button1 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents lblink As LinkLabel
    Friend WithEvents hpdoku As LinkLabel
    Friend WithEvents opt_runtime As RadioButton
End Class
