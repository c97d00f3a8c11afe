<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Splash
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l’aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l’aide de l’éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(Splash))
        Button2 = New Button()
        Button3 = New Button()
        Label1 = New Label()
        Label3 = New Label()
        Label5 = New Label()
        Label6 = New Label()
        Label8 = New Label()
        Label9 = New Label()
        Label10 = New Label()
        Panel1 = New Panel()
        RadioButton7 = New RadioButton()
        PictureBox10 = New PictureBox()
        RadioButton5 = New RadioButton()
        PictureBox6 = New PictureBox()
        RadioButton4 = New RadioButton()
        PictureBox5 = New PictureBox()
        RadioButton1 = New RadioButton()
        PictureBox4 = New PictureBox()
        RadioButton3 = New RadioButton()
        PictureBox3 = New PictureBox()
        RadioButton6 = New RadioButton()
        PictureBox2 = New PictureBox()
        RadioButton2 = New RadioButton()
        PictureBox8 = New PictureBox()
        PictureBox11 = New PictureBox()
        PictureBox27 = New PictureBox()
        RichTextBox1 = New RichTextBox()
        ToolTip1 = New ToolTip(components)
        Label11 = New Label()
        Label4 = New Label()
        Panel1.SuspendLayout()
        CType(PictureBox10, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox6, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox5, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox4, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox3, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox2, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox8, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox11, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox27, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Button2
        ' 
        Button2.BackColor = Color.Lime
        Button2.Font = New Font("Arial", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Button2.ForeColor = Color.FromArgb(CByte(0), CByte(64), CByte(0))
        Button2.Location = New Point(213, 462)
        Button2.Name = "Button2"
        Button2.Size = New Size(110, 26)
        Button2.TabIndex = 1
        Button2.Text = "J'accepte"
        Button2.UseVisualStyleBackColor = False
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.Black
        Button3.Font = New Font("Arial", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Button3.ForeColor = Color.White
        Button3.Location = New Point(405, 462)
        Button3.Name = "Button3"
        Button3.Size = New Size(110, 26)
        Button3.TabIndex = 47
        Button3.Text = "Je refuse"
        Button3.UseVisualStyleBackColor = False
        ' 
        ' Label1
        ' 
        Label1.BackColor = Color.Black
        Label1.Font = New Font("Arial", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label1.ForeColor = Color.Lime
        Label1.Location = New Point(3, 463)
        Label1.Name = "Label1"
        Label1.Size = New Size(59, 18)
        Label1.TabIndex = 45
        Label1.Text = "V. 2026.A"
        Label1.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.BackColor = Color.Black
        Label3.Font = New Font("Arial", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label3.ForeColor = Color.Lime
        Label3.Location = New Point(59, 465)
        Label3.Name = "Label3"
        Label3.Size = New Size(79, 16)
        Label3.TabIndex = 50
        Label3.Text = "04/04/2026"
        Label3.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label5
        ' 
        Label5.Cursor = Cursors.Hand
        Label5.ForeColor = Color.FromArgb(CByte(192), CByte(255), CByte(255))
        Label5.Location = New Point(4, 374)
        Label5.Name = "Label5"
        Label5.Size = New Size(185, 13)
        Label5.TabIndex = 65
        Label5.Text = "http://spreadsheetlight.com/"
        Label5.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Cursor = Cursors.Hand
        Label6.Font = New Font("Arial Narrow", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label6.ForeColor = Color.Cyan
        Label6.Location = New Point(566, 466)
        Label6.Name = "Label6"
        Label6.Size = New Size(134, 23)
        Label6.TabIndex = 57
        Label6.Text = "https://rennodex.eu"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.BackColor = Color.Black
        Label8.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label8.ForeColor = Color.Lime
        Label8.Location = New Point(3, 479)
        Label8.Name = "Label8"
        Label8.Size = New Size(54, 16)
        Label8.TabIndex = 67
        Label8.Text = "Version"
        Label8.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.BackColor = Color.Black
        Label9.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label9.ForeColor = Color.Lime
        Label9.Location = New Point(3, 493)
        Label9.Name = "Label9"
        Label9.Size = New Size(77, 16)
        Label9.TabIndex = 68
        Label9.Text = "Framework"
        Label9.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label10
        ' 
        Label10.Cursor = Cursors.Hand
        Label10.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label10.ForeColor = Color.FromArgb(CByte(192), CByte(255), CByte(255))
        Label10.Location = New Point(564, 374)
        Label10.Name = "Label10"
        Label10.Size = New Size(184, 14)
        Label10.TabIndex = 81
        Label10.Text = "https://www.drapeaux-shop.com"
        Label10.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Panel1
        ' 
        Panel1.BackColor = Color.DimGray
        Panel1.Controls.Add(RadioButton7)
        Panel1.Controls.Add(PictureBox10)
        Panel1.Controls.Add(RadioButton5)
        Panel1.Controls.Add(PictureBox6)
        Panel1.Controls.Add(RadioButton4)
        Panel1.Controls.Add(PictureBox5)
        Panel1.Controls.Add(RadioButton1)
        Panel1.Controls.Add(PictureBox4)
        Panel1.Controls.Add(RadioButton3)
        Panel1.Controls.Add(PictureBox3)
        Panel1.Controls.Add(RadioButton6)
        Panel1.Controls.Add(PictureBox2)
        Panel1.Controls.Add(RadioButton2)
        Panel1.Controls.Add(PictureBox8)
        Panel1.Location = New Point(-1, 390)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(752, 42)
        Panel1.TabIndex = 63
        ' 
        ' RadioButton7
        ' 
        RadioButton7.CheckAlign = ContentAlignment.MiddleRight
        RadioButton7.Location = New Point(496, 12)
        RadioButton7.Name = "RadioButton7"
        RadioButton7.Size = New Size(30, 18)
        RadioButton7.TabIndex = 68
        RadioButton7.TextAlign = ContentAlignment.MiddleRight
        RadioButton7.UseVisualStyleBackColor = True
        ' 
        ' PictureBox10
        ' 
        PictureBox10.BackColor = Color.DimGray
        PictureBox10.Cursor = Cursors.Hand
        PictureBox10.Image = CType(resources.GetObject("PictureBox10.Image"), Image)
        PictureBox10.Location = New Point(527, 5)
        PictureBox10.Name = "PictureBox10"
        PictureBox10.Size = New Size(50, 33)
        PictureBox10.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox10.TabIndex = 69
        PictureBox10.TabStop = False
        ToolTip1.SetToolTip(PictureBox10, "Român")
        ' 
        ' RadioButton5
        ' 
        RadioButton5.CheckAlign = ContentAlignment.MiddleRight
        RadioButton5.Location = New Point(342, 12)
        RadioButton5.Name = "RadioButton5"
        RadioButton5.Size = New Size(30, 18)
        RadioButton5.TabIndex = 65
        RadioButton5.UseVisualStyleBackColor = True
        ' 
        ' PictureBox6
        ' 
        PictureBox6.BackColor = Color.DimGray
        PictureBox6.Cursor = Cursors.Hand
        PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), Image)
        PictureBox6.Location = New Point(373, 5)
        PictureBox6.Name = "PictureBox6"
        PictureBox6.Size = New Size(50, 33)
        PictureBox6.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox6.TabIndex = 64
        PictureBox6.TabStop = False
        ToolTip1.SetToolTip(PictureBox6, "Deutsch")
        ' 
        ' RadioButton4
        ' 
        RadioButton4.CheckAlign = ContentAlignment.MiddleRight
        RadioButton4.Location = New Point(264, 12)
        RadioButton4.Name = "RadioButton4"
        RadioButton4.Size = New Size(30, 18)
        RadioButton4.TabIndex = 0
        RadioButton4.UseVisualStyleBackColor = True
        ' 
        ' PictureBox5
        ' 
        PictureBox5.BackColor = Color.DimGray
        PictureBox5.Cursor = Cursors.Hand
        PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), Image)
        PictureBox5.Location = New Point(295, 5)
        PictureBox5.Name = "PictureBox5"
        PictureBox5.Size = New Size(50, 33)
        PictureBox5.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox5.TabIndex = 51
        PictureBox5.TabStop = False
        ToolTip1.SetToolTip(PictureBox5, "Português")
        ' 
        ' RadioButton1
        ' 
        RadioButton1.CheckAlign = ContentAlignment.MiddleRight
        RadioButton1.Location = New Point(33, 12)
        RadioButton1.Name = "RadioButton1"
        RadioButton1.Size = New Size(30, 18)
        RadioButton1.TabIndex = 0
        RadioButton1.UseVisualStyleBackColor = True
        ' 
        ' PictureBox4
        ' 
        PictureBox4.BackColor = Color.DimGray
        PictureBox4.Cursor = Cursors.Hand
        PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), Image)
        PictureBox4.Location = New Point(218, 5)
        PictureBox4.Name = "PictureBox4"
        PictureBox4.Size = New Size(50, 33)
        PictureBox4.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox4.TabIndex = 51
        PictureBox4.TabStop = False
        ToolTip1.SetToolTip(PictureBox4, "Castellano")
        ' 
        ' RadioButton3
        ' 
        RadioButton3.CheckAlign = ContentAlignment.MiddleRight
        RadioButton3.Location = New Point(187, 12)
        RadioButton3.Name = "RadioButton3"
        RadioButton3.Size = New Size(30, 18)
        RadioButton3.TabIndex = 0
        RadioButton3.UseVisualStyleBackColor = True
        ' 
        ' PictureBox3
        ' 
        PictureBox3.BackColor = Color.DimGray
        PictureBox3.Cursor = Cursors.Hand
        PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), Image)
        PictureBox3.Location = New Point(140, 5)
        PictureBox3.Name = "PictureBox3"
        PictureBox3.Size = New Size(50, 33)
        PictureBox3.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox3.TabIndex = 51
        PictureBox3.TabStop = False
        ToolTip1.SetToolTip(PictureBox3, "English")
        ' 
        ' RadioButton6
        ' 
        RadioButton6.CheckAlign = ContentAlignment.MiddleRight
        RadioButton6.Location = New Point(419, 12)
        RadioButton6.Name = "RadioButton6"
        RadioButton6.Size = New Size(30, 18)
        RadioButton6.TabIndex = 0
        RadioButton6.TextAlign = ContentAlignment.MiddleRight
        RadioButton6.UseVisualStyleBackColor = True
        ' 
        ' PictureBox2
        ' 
        PictureBox2.BackColor = Color.DimGray
        PictureBox2.Cursor = Cursors.Hand
        PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), Image)
        PictureBox2.Location = New Point(64, 5)
        PictureBox2.Name = "PictureBox2"
        PictureBox2.Size = New Size(50, 33)
        PictureBox2.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox2.TabIndex = 51
        PictureBox2.TabStop = False
        ToolTip1.SetToolTip(PictureBox2, "Français")
        ' 
        ' RadioButton2
        ' 
        RadioButton2.CheckAlign = ContentAlignment.MiddleRight
        RadioButton2.Location = New Point(110, 12)
        RadioButton2.Name = "RadioButton2"
        RadioButton2.Size = New Size(30, 18)
        RadioButton2.TabIndex = 0
        RadioButton2.TextAlign = ContentAlignment.MiddleRight
        RadioButton2.UseVisualStyleBackColor = True
        ' 
        ' PictureBox8
        ' 
        PictureBox8.BackColor = Color.DimGray
        PictureBox8.Cursor = Cursors.Hand
        PictureBox8.Image = CType(resources.GetObject("PictureBox8.Image"), Image)
        PictureBox8.Location = New Point(450, 5)
        PictureBox8.Name = "PictureBox8"
        PictureBox8.Size = New Size(50, 33)
        PictureBox8.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox8.TabIndex = 51
        PictureBox8.TabStop = False
        ToolTip1.SetToolTip(PictureBox8, "Italiano")
        ' 
        ' PictureBox11
        ' 
        PictureBox11.BackgroundImageLayout = ImageLayout.Zoom
        PictureBox11.InitialImage = Nothing
        PictureBox11.Location = New Point(0, -2)
        PictureBox11.Name = "PictureBox11"
        PictureBox11.Size = New Size(748, 145)
        PictureBox11.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox11.TabIndex = 62
        PictureBox11.TabStop = False
        ' 
        ' PictureBox27
        ' 
        PictureBox27.BackColor = Color.Transparent
        PictureBox27.BackgroundImageLayout = ImageLayout.None
        PictureBox27.Cursor = Cursors.Hand
        PictureBox27.Image = CType(resources.GetObject("PictureBox27.Image"), Image)
        PictureBox27.InitialImage = CType(resources.GetObject("PictureBox27.InitialImage"), Image)
        PictureBox27.Location = New Point(685, 462)
        PictureBox27.Name = "PictureBox27"
        PictureBox27.Size = New Size(30, 30)
        PictureBox27.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox27.TabIndex = 61
        PictureBox27.TabStop = False
        ' 
        ' RichTextBox1
        ' 
        RichTextBox1.BackColor = Color.WhiteSmoke
        RichTextBox1.Location = New Point(0, 140)
        RichTextBox1.Name = "RichTextBox1"
        RichTextBox1.ReadOnly = True
        RichTextBox1.ScrollBars = RichTextBoxScrollBars.Vertical
        RichTextBox1.Size = New Size(751, 231)
        RichTextBox1.TabIndex = 48
        RichTextBox1.Text = ""
        ' 
        ' Label11
        ' 
        Label11.Font = New Font("Arial", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label11.ForeColor = Color.Cyan
        Label11.Location = New Point(0, 440)
        Label11.Name = "Label11"
        Label11.Size = New Size(750, 14)
        Label11.TabIndex = 82
        Label11.Text = "Label11"
        Label11.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label4
        ' 
        Label4.Cursor = Cursors.Hand
        Label4.ForeColor = Color.FromArgb(CByte(192), CByte(255), CByte(255))
        Label4.Location = New Point(284, 374)
        Label4.Name = "Label4"
        Label4.Size = New Size(185, 13)
        Label4.TabIndex = 83
        Label4.Text = "https://gdal.org/"
        Label4.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Splash
        ' 
        AutoScaleMode = AutoScaleMode.Inherit
        BackColor = Color.Black
        BackgroundImageLayout = ImageLayout.None
        ClientSize = New Size(750, 510)
        ControlBox = False
        Controls.Add(Label4)
        Controls.Add(Label11)
        Controls.Add(Label10)
        Controls.Add(Label9)
        Controls.Add(Label8)
        Controls.Add(Label5)
        Controls.Add(Panel1)
        Controls.Add(Label3)
        Controls.Add(Label1)
        Controls.Add(PictureBox27)
        Controls.Add(Label6)
        Controls.Add(RichTextBox1)
        Controls.Add(Button3)
        Controls.Add(Button2)
        Controls.Add(PictureBox11)
        Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ForeColor = Color.White
        FormBorderStyle = FormBorderStyle.None
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "Splash"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Eclats"
        Panel1.ResumeLayout(False)
        CType(PictureBox10, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox6, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox5, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox4, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox3, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox2, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox8, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox11, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox27, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents PictureBox10 As PictureBox
    Friend WithEvents PictureBox11 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox27 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents PictureBox6 As PictureBox
    Friend WithEvents PictureBox8 As PictureBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents RadioButton7 As RadioButton
    Friend WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Label11 As Label
    Friend WithEvents Label4 As Label
End Class
