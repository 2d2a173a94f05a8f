<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wizpage_register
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
        Me.panaddress = New System.Windows.Forms.Panel()
        Me.inptel = New System.Windows.Forms.TextBox()
        Me.inpwww = New System.Windows.Forms.TextBox()
        Me.inpland = New System.Windows.Forms.TextBox()
        Me.inport = New System.Windows.Forms.TextBox()
        Me.inpstra = New System.Windows.Forms.TextBox()
        Me.inpplz = New System.Windows.Forms.TextBox()
        Me.inpemail = New System.Windows.Forms.TextBox()
        Me.inpkontakt = New System.Windows.Forms.TextBox()
        Me.inpfirma = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.optneu = New System.Windows.Forms.RadioButton()
        Me.optexist = New System.Windows.Forms.RadioButton()
        Me.panaddress.SuspendLayout()
        Me.SuspendLayout()
        '
        'panaddress
        '
        Me.panaddress.AutoSize = True
        Me.panaddress.Controls.Add(Me.inptel)
        Me.panaddress.Controls.Add(Me.inpwww)
        Me.panaddress.Controls.Add(Me.inpland)
        Me.panaddress.Controls.Add(Me.inport)
        Me.panaddress.Controls.Add(Me.inpstra)
        Me.panaddress.Controls.Add(Me.inpplz)
        Me.panaddress.Controls.Add(Me.inpemail)
        Me.panaddress.Controls.Add(Me.inpkontakt)
        Me.panaddress.Controls.Add(Me.inpfirma)
        Me.panaddress.Controls.Add(Me.Label2)
        Me.panaddress.Controls.Add(Me.CheckBox1)
        Me.panaddress.Controls.Add(Me.Label3)
        Me.panaddress.Controls.Add(Me.Label11)
        Me.panaddress.Controls.Add(Me.Label9)
        Me.panaddress.Controls.Add(Me.Label8)
        Me.panaddress.Controls.Add(Me.Label7)
        Me.panaddress.Controls.Add(Me.Label6)
        Me.panaddress.Controls.Add(Me.Label4)
        Me.panaddress.Controls.Add(Me.Label1)
        Me.panaddress.Controls.Add(Me.Label5)
        Me.panaddress.Location = New System.Drawing.Point(6, 48)
        Me.panaddress.Name = "panaddress"
        Me.panaddress.Size = New System.Drawing.Size(624, 293)
        Me.panaddress.TabIndex = 0
        '
        'inptel
        '
        Me.inptel.Location = New System.Drawing.Point(303, 133)
        Me.inptel.Name = "inptel"
        Me.inptel.Size = New System.Drawing.Size(272, 21)
        Me.inptel.TabIndex = 47
        '
        'inpwww
        '
        Me.inpwww.Location = New System.Drawing.Point(303, 176)
        Me.inpwww.Name = "inpwww"
        Me.inpwww.Size = New System.Drawing.Size(272, 21)
        Me.inpwww.TabIndex = 50
        '
        'inpland
        '
        Me.inpland.Location = New System.Drawing.Point(303, 94)
        Me.inpland.Name = "inpland"
        Me.inpland.Size = New System.Drawing.Size(272, 21)
        Me.inpland.TabIndex = 46
        '
        'inport
        '
        Me.inport.Location = New System.Drawing.Point(99, 135)
        Me.inport.Name = "inport"
        Me.inport.Size = New System.Drawing.Size(184, 21)
        Me.inport.TabIndex = 45
        '
        'inpstra
        '
        Me.inpstra.Location = New System.Drawing.Point(11, 94)
        Me.inpstra.Name = "inpstra"
        Me.inpstra.Size = New System.Drawing.Size(272, 21)
        Me.inpstra.TabIndex = 43
        '
        'inpplz
        '
        Me.inpplz.Location = New System.Drawing.Point(11, 135)
        Me.inpplz.Name = "inpplz"
        Me.inpplz.Size = New System.Drawing.Size(80, 21)
        Me.inpplz.TabIndex = 44
        '
        'inpemail
        '
        Me.inpemail.Location = New System.Drawing.Point(11, 176)
        Me.inpemail.Name = "inpemail"
        Me.inpemail.Size = New System.Drawing.Size(272, 21)
        Me.inpemail.TabIndex = 49
        '
        'inpkontakt
        '
        Me.inpkontakt.Location = New System.Drawing.Point(303, 53)
        Me.inpkontakt.Name = "inpkontakt"
        Me.inpkontakt.Size = New System.Drawing.Size(272, 21)
        Me.inpkontakt.TabIndex = 42
        '
        'inpfirma
        '
        Me.inpfirma.Location = New System.Drawing.Point(11, 53)
        Me.inpfirma.Name = "inpfirma"
        Me.inpfirma.Size = New System.Drawing.Size(272, 21)
        Me.inpfirma.TabIndex = 41
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(13, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(607, 22)
        Me.Label2.TabIndex = 61
        Me.Label2.Text = "Bitte geben Sie Ihre Firmendaten im untenstehenden Formular ein."
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.CheckBox1.Location = New System.Drawing.Point(13, 261)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(314, 18)
        Me.CheckBox1.TabIndex = 60
        Me.CheckBox1.Text = "Ich möchte den talmeria Newsletter regelmäßig erhalten"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(103, 119)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(22, 14)
        Me.Label3.TabIndex = 62
        Me.Label3.Text = "Ort"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label11.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label11.Location = New System.Drawing.Point(306, 119)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(42, 14)
        Me.Label11.TabIndex = 58
        Me.Label11.Text = "Telefon"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(306, 160)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(52, 14)
        Me.Label9.TabIndex = 57
        Me.Label9.Text = "Webseite"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(306, 78)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(31, 14)
        Me.Label8.TabIndex = 56
        Me.Label8.Text = "Land"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(13, 78)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 14)
        Me.Label7.TabIndex = 55
        Me.Label7.Text = "Straße"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(13, 119)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(26, 14)
        Me.Label6.TabIndex = 54
        Me.Label6.Text = "PLZ"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(13, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 14)
        Me.Label4.TabIndex = 53
        Me.Label4.Text = "E-Mail"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(306, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 14)
        Me.Label1.TabIndex = 52
        Me.Label1.Text = "Ansprechpartner"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(13, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 14)
        Me.Label5.TabIndex = 51
        Me.Label5.Text = "Firma"
        '
        'optneu
        '
        Me.optneu.AutoSize = True
        Me.optneu.Checked = True
        Me.optneu.Location = New System.Drawing.Point(4, 28)
        Me.optneu.Name = "optneu"
        Me.optneu.Size = New System.Drawing.Size(347, 19)
        Me.optneu.TabIndex = 1
        Me.optneu.TabStop = True
        Me.optneu.Text = "Kostenlose Freischaltung für Kontor R4 BUSINESS-Edition"
        Me.optneu.UseVisualStyleBackColor = True
        '
        'optexist
        '
        Me.optexist.AutoSize = True
        Me.optexist.Location = New System.Drawing.Point(4, 3)
        Me.optexist.Name = "optexist"
        Me.optexist.Size = New System.Drawing.Size(252, 19)
        Me.optexist.TabIndex = 2
        Me.optexist.Text = "Ich habe bereits eine Freischaltungsdatei"
        Me.optexist.UseVisualStyleBackColor = True
        '
        'wizpage_register
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.optexist)
        Me.Controls.Add(Me.optneu)
        Me.Controls.Add(Me.panaddress)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "wizpage_register"
        Me.Size = New System.Drawing.Size(644, 344)
        Me.panaddress.ResumeLayout(False)
        Me.panaddress.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents panaddress As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents inptel As System.Windows.Forms.TextBox
    Friend WithEvents inpwww As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents inpland As System.Windows.Forms.TextBox
    Friend WithEvents inport As System.Windows.Forms.TextBox
    Friend WithEvents inpstra As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents inpplz As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents inpemail As System.Windows.Forms.TextBox
    Friend WithEvents inpkontakt As System.Windows.Forms.TextBox
    Friend WithEvents inpfirma As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents optneu As System.Windows.Forms.RadioButton
    Friend WithEvents optexist As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
