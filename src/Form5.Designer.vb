<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form5
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form5))
        Button1 = New Button()
        Button2 = New Button()
        Button3 = New Button()
        Button4 = New Button()
        Button5 = New Button()
        Button6 = New Button()
        Button7 = New Button()
        Button9 = New Button()
        Button10 = New Button()
        Button11 = New Button()
        CheckBox1 = New CheckBox()
        CheckBox2 = New CheckBox()
        CheckedListBox1 = New CheckedListBox()
        GroupBox1 = New GroupBox()
        Label12 = New Label()
        Panel2 = New Panel()
        Label10 = New Label()
        ListBox4 = New ListBox()
        ListBox3 = New ListBox()
        Label9 = New Label()
        Panel1 = New Panel()
        Panel3 = New Panel()
        Panel4 = New Panel()
        TextBox2 = New TextBox()
        Label4 = New Label()
        Label5 = New Label()
        TextBox1 = New TextBox()
        Label2 = New Label()
        ListBox2 = New ListBox()
        ListBox1 = New ListBox()
        Label3 = New Label()
        Label1 = New Label()
        Label6 = New Label()
        PictureBox1 = New PictureBox()
        Label50 = New Label()
        GroupBox2 = New GroupBox()
        Label16 = New Label()
        Label15 = New Label()
        Label14 = New Label()
        Label13 = New Label()
        Label11 = New Label()
        Label8 = New Label()
        Label7 = New Label()
        ProgressBar1 = New ProgressBar()
        ProgressBar2 = New ProgressBar()
        PictureBox2 = New PictureBox()
        Label20 = New Label()
        GroupBox1.SuspendLayout()
        Panel2.SuspendLayout()
        Panel1.SuspendLayout()
        Panel3.SuspendLayout()
        Panel4.SuspendLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox2.SuspendLayout()
        CType(PictureBox2, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Button1
        ' 
        Button1.BackColor = Color.Black
        Button1.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button1.ForeColor = Color.White
        Button1.Location = New Point(173, 529)
        Button1.Name = "Button1"
        Button1.Size = New Size(111, 25)
        Button1.TabIndex = 64
        Button1.Text = "Quitter"
        Button1.UseVisualStyleBackColor = False
        ' 
        ' Button2
        ' 
        Button2.BackColor = Color.Lime
        Button2.Location = New Point(22, 24)
        Button2.Name = "Button2"
        Button2.Size = New Size(220, 25)
        Button2.TabIndex = 63
        Button2.Text = "Intersecter les deux cartes"
        Button2.UseVisualStyleBackColor = False
        Button2.Visible = False
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.DarkViolet
        Button3.ForeColor = Color.White
        Button3.Location = New Point(0, 29)
        Button3.Name = "Button3"
        Button3.Size = New Size(120, 25)
        Button3.TabIndex = 58
        Button3.Text = "1° ligne sélectionnée"
        Button3.UseVisualStyleBackColor = False
        ' 
        ' Button4
        ' 
        Button4.BackColor = Color.DarkViolet
        Button4.ForeColor = Color.White
        Button4.Location = New Point(118, 29)
        Button4.Name = "Button4"
        Button4.Size = New Size(51, 25)
        Button4.TabIndex = 59
        Button4.Text = "Haut"
        Button4.UseVisualStyleBackColor = False
        ' 
        ' Button5
        ' 
        Button5.BackColor = Color.DarkViolet
        Button5.ForeColor = Color.White
        Button5.Location = New Point(164, 29)
        Button5.Name = "Button5"
        Button5.Size = New Size(51, 25)
        Button5.TabIndex = 60
        Button5.Text = "Bas"
        Button5.UseVisualStyleBackColor = False
        ' 
        ' Button6
        ' 
        Button6.BackColor = Color.MediumBlue
        Button6.FlatStyle = FlatStyle.Flat
        Button6.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Button6.ForeColor = Color.White
        Button6.ImageAlign = ContentAlignment.MiddleRight
        Button6.Location = New Point(0, 72)
        Button6.Name = "Button6"
        Button6.Size = New Size(140, 36)
        Button6.TabIndex = 62
        Button6.Text = "Sélectionner les éléments commençant par..."
        Button6.TextAlign = ContentAlignment.MiddleRight
        Button6.UseVisualStyleBackColor = False
        ' 
        ' Button7
        ' 
        Button7.BackColor = Color.Red
        Button7.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button7.ForeColor = Color.White
        Button7.Location = New Point(44, 359)
        Button7.Name = "Button7"
        Button7.Size = New Size(165, 25)
        Button7.TabIndex = 73
        Button7.Text = "Terminer maintenant !"
        Button7.UseVisualStyleBackColor = False
        ' 
        ' Button9
        ' 
        Button9.FlatStyle = FlatStyle.Flat
        Button9.Image = CType(resources.GetObject("Button9.Image"), Image)
        Button9.Location = New Point(0, 22)
        Button9.Name = "Button9"
        Button9.Size = New Size(21, 21)
        Button9.TabIndex = 17
        Button9.UseVisualStyleBackColor = True
        ' 
        ' Button10
        ' 
        Button10.FlatStyle = FlatStyle.Flat
        Button10.Image = CType(resources.GetObject("Button10.Image"), Image)
        Button10.Location = New Point(0, 0)
        Button10.Name = "Button10"
        Button10.Size = New Size(21, 21)
        Button10.TabIndex = 18
        Button10.UseVisualStyleBackColor = True
        ' 
        ' Button11
        ' 
        Button11.BackColor = Color.Aqua
        Button11.Location = New Point(0, 112)
        Button11.Name = "Button11"
        Button11.Size = New Size(214, 25)
        Button11.TabIndex = 63
        Button11.Text = "Ouvrir un fichier de codes de sélection"
        Button11.UseVisualStyleBackColor = False
        ' 
        ' CheckBox1
        ' 
        CheckBox1.Checked = True
        CheckBox1.CheckState = CheckState.Checked
        CheckBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        CheckBox1.Location = New Point(1, 143)
        CheckBox1.Name = "CheckBox1"
        CheckBox1.Size = New Size(461, 30)
        CheckBox1.TabIndex = 71
        CheckBox1.Text = "Sélectionner aussi les éléments entièrement superposés à la région d'inclusion" & vbCrLf & "(exemple : la commune de Paris se superpose entièrement au département de Paris)"
        CheckBox1.UseVisualStyleBackColor = True
        ' 
        ' CheckBox2
        ' 
        CheckBox2.Font = New Font("Microsoft Sans Serif", 8.25F)
        CheckBox2.Location = New Point(1, 510)
        CheckBox2.Name = "CheckBox2"
        CheckBox2.Size = New Size(253, 17)
        CheckBox2.TabIndex = 75
        CheckBox2.Text = "temporiser après chaque sélection"
        CheckBox2.UseVisualStyleBackColor = True
        ' 
        ' CheckedListBox1
        ' 
        CheckedListBox1.CheckOnClick = True
        CheckedListBox1.FormattingEnabled = True
        CheckedListBox1.Location = New Point(212, 30)
        CheckedListBox1.Name = "CheckedListBox1"
        CheckedListBox1.Size = New Size(214, 94)
        CheckedListBox1.TabIndex = 19
        CheckedListBox1.Visible = False
        ' 
        ' GroupBox1
        ' 
        GroupBox1.BackColor = Color.Azure
        GroupBox1.Controls.Add(Label12)
        GroupBox1.Controls.Add(Button1)
        GroupBox1.Controls.Add(Panel2)
        GroupBox1.Controls.Add(Panel1)
        GroupBox1.Controls.Add(Label6)
        GroupBox1.Controls.Add(PictureBox1)
        GroupBox1.Controls.Add(Label50)
        GroupBox1.Location = New Point(1, 1)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(457, 557)
        GroupBox1.TabIndex = 0
        GroupBox1.TabStop = False
        ' 
        ' Label12
        ' 
        Label12.BackColor = Color.SeaGreen
        Label12.Font = New Font("Arial Narrow", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label12.ForeColor = Color.White
        Label12.Location = New Point(188, 0)
        Label12.Name = "Label12"
        Label12.Size = New Size(274, 40)
        Label12.TabIndex = 70
        Label12.Text = "Sélection par intersection de deux shapefiles"
        Label12.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Panel2
        ' 
        Panel2.BackColor = Color.FromArgb(CByte(192), CByte(255), CByte(192))
        Panel2.Controls.Add(CheckBox1)
        Panel2.Controls.Add(Label10)
        Panel2.Controls.Add(ListBox4)
        Panel2.Controls.Add(ListBox3)
        Panel2.Controls.Add(Label9)
        Panel2.Location = New Point(0, 349)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(457, 176)
        Panel2.TabIndex = 65
        Panel2.Visible = False
        ' 
        ' Label10
        ' 
        Label10.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label10.ImageAlign = ContentAlignment.MiddleLeft
        Label10.Location = New Point(238, 4)
        Label10.Name = "Label10"
        Label10.Size = New Size(191, 26)
        Label10.TabIndex = 11
        Label10.Text = "Choisir le champ d'identification des éléments inclus"
        Label10.TextAlign = ContentAlignment.MiddleLeft
        Label10.Visible = False
        ' 
        ' ListBox4
        ' 
        ListBox4.FormattingEnabled = True
        ListBox4.Location = New Point(238, 32)
        ListBox4.Name = "ListBox4"
        ListBox4.Size = New Size(200, 106)
        ListBox4.TabIndex = 10
        ListBox4.Visible = False
        ' 
        ' ListBox3
        ' 
        ListBox3.FormattingEnabled = True
        ListBox3.Location = New Point(5, 32)
        ListBox3.Name = "ListBox3"
        ListBox3.Size = New Size(200, 106)
        ListBox3.TabIndex = 1
        ListBox3.Visible = False
        ' 
        ' Label9
        ' 
        Label9.Location = New Point(5, 16)
        Label9.Name = "Label9"
        Label9.Size = New Size(191, 16)
        Label9.TabIndex = 8
        Label9.Text = "Choisir un shapefile"
        Label9.TextAlign = ContentAlignment.MiddleLeft
        Label9.Visible = False
        ' 
        ' Panel1
        ' 
        Panel1.BackColor = Color.FromArgb(CByte(192), CByte(255), CByte(255))
        Panel1.Controls.Add(Panel3)
        Panel1.Controls.Add(Panel4)
        Panel1.Controls.Add(CheckedListBox1)
        Panel1.Controls.Add(Label2)
        Panel1.Controls.Add(ListBox2)
        Panel1.Controls.Add(ListBox1)
        Panel1.Controls.Add(Label3)
        Panel1.Controls.Add(Label1)
        Panel1.Location = New Point(0, 60)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(457, 270)
        Panel1.TabIndex = 26
        Panel1.Visible = False
        ' 
        ' Panel3
        ' 
        Panel3.Controls.Add(Button9)
        Panel3.Controls.Add(Button10)
        Panel3.Location = New Point(430, 30)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(21, 49)
        Panel3.TabIndex = 63
        Panel3.Visible = False
        ' 
        ' Panel4
        ' 
        Panel4.BackColor = Color.LavenderBlush
        Panel4.Controls.Add(Button11)
        Panel4.Controls.Add(Button6)
        Panel4.Controls.Add(TextBox2)
        Panel4.Controls.Add(Button3)
        Panel4.Controls.Add(Button5)
        Panel4.Controls.Add(Label4)
        Panel4.Controls.Add(Button4)
        Panel4.Controls.Add(Label5)
        Panel4.Controls.Add(TextBox1)
        Panel4.Location = New Point(212, 128)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(215, 140)
        Panel4.TabIndex = 62
        Panel4.Visible = False
        ' 
        ' TextBox2
        ' 
        TextBox2.Location = New Point(141, 83)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New Size(70, 23)
        TextBox2.TabIndex = 61
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.ForeColor = Color.MediumBlue
        Label4.Location = New Point(1, 3)
        Label4.Name = "Label4"
        Label4.Size = New Size(173, 17)
        Label4.TabIndex = 55
        Label4.Text = "Nombre total d'éléments : "
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.ForeColor = Color.MediumBlue
        Label5.Location = New Point(1, 16)
        Label5.Name = "Label5"
        Label5.Size = New Size(225, 17)
        Label5.TabIndex = 56
        Label5.Text = "Nombre d'éléments sélectionnés : "
        ' 
        ' TextBox1
        ' 
        TextBox1.Location = New Point(0, 54)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(215, 23)
        TextBox1.TabIndex = 57
        ' 
        ' Label2
        ' 
        Label2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label2.ImageAlign = ContentAlignment.MiddleLeft
        Label2.Location = New Point(5, 139)
        Label2.Name = "Label2"
        Label2.Size = New Size(191, 26)
        Label2.TabIndex = 11
        Label2.Text = "Choisir le champ de définition de la région d'inclusion"
        Label2.TextAlign = ContentAlignment.MiddleLeft
        Label2.Visible = False
        ' 
        ' ListBox2
        ' 
        ListBox2.FormattingEnabled = True
        ListBox2.Location = New Point(5, 168)
        ListBox2.Name = "ListBox2"
        ListBox2.Size = New Size(200, 89)
        ListBox2.TabIndex = 10
        ListBox2.Visible = False
        ' 
        ' ListBox1
        ' 
        ListBox1.FormattingEnabled = True
        ListBox1.Location = New Point(5, 30)
        ListBox1.Name = "ListBox1"
        ListBox1.Size = New Size(200, 106)
        ListBox1.TabIndex = 1
        ListBox1.Visible = False
        ' 
        ' Label3
        ' 
        Label3.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label3.Location = New Point(212, 3)
        Label3.Name = "Label3"
        Label3.Size = New Size(191, 26)
        Label3.TabIndex = 9
        Label3.Text = "Sélectionner les éléments pour définir la région d'inclusion"
        Label3.TextAlign = ContentAlignment.MiddleLeft
        Label3.Visible = False
        ' 
        ' Label1
        ' 
        Label1.Location = New Point(5, 14)
        Label1.Name = "Label1"
        Label1.Size = New Size(191, 16)
        Label1.TabIndex = 8
        Label1.Text = "Choisir un shapefile"
        Label1.TextAlign = ContentAlignment.MiddleLeft
        Label1.Visible = False
        ' 
        ' Label6
        ' 
        Label6.BackColor = Color.Lime
        Label6.Font = New Font("Arial Narrow", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label6.Location = New Point(0, 330)
        Label6.Name = "Label6"
        Label6.Size = New Size(457, 19)
        Label6.TabIndex = 66
        Label6.Text = "Choix des éléments inclus"
        Label6.TextAlign = ContentAlignment.MiddleCenter
        Label6.Visible = False
        ' 
        ' PictureBox1
        ' 
        PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), Image)
        PictureBox1.BackgroundImageLayout = ImageLayout.Center
        PictureBox1.InitialImage = Nothing
        PictureBox1.Location = New Point(2, 1)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(31, 30)
        PictureBox1.TabIndex = 54
        PictureBox1.TabStop = False
        ' 
        ' Label50
        ' 
        Label50.Font = New Font("Arial", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label50.Location = New Point(32, 3)
        Label50.Name = "Label50"
        Label50.Size = New Size(149, 26)
        Label50.TabIndex = 53
        Label50.Text = "Eclats"
        Label50.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' GroupBox2
        ' 
        GroupBox2.BackColor = Color.Azure
        GroupBox2.Controls.Add(CheckBox2)
        GroupBox2.Controls.Add(Label16)
        GroupBox2.Controls.Add(Button7)
        GroupBox2.Controls.Add(Label15)
        GroupBox2.Controls.Add(Label14)
        GroupBox2.Controls.Add(Label13)
        GroupBox2.Controls.Add(Label11)
        GroupBox2.Controls.Add(Label8)
        GroupBox2.Controls.Add(Label7)
        GroupBox2.Controls.Add(ProgressBar1)
        GroupBox2.Controls.Add(Button2)
        GroupBox2.Controls.Add(ProgressBar2)
        GroupBox2.Controls.Add(PictureBox2)
        GroupBox2.Location = New Point(459, 1)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(264, 557)
        GroupBox2.TabIndex = 28
        GroupBox2.TabStop = False
        GroupBox2.Text = "Intersection des deux cartes"
        ' 
        ' Label16
        ' 
        Label16.ForeColor = Color.RoyalBlue
        Label16.Location = New Point(182, 405)
        Label16.Name = "Label16"
        Label16.Size = New Size(80, 16)
        Label16.TabIndex = 74
        Label16.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Label15
        ' 
        Label15.BackColor = Color.LightSeaGreen
        Label15.ForeColor = Color.LightYellow
        Label15.Location = New Point(0, 335)
        Label15.Name = "Label15"
        Label15.Size = New Size(264, 16)
        Label15.TabIndex = 72
        Label15.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label14
        ' 
        Label14.ForeColor = Color.RoyalBlue
        Label14.Location = New Point(0, 424)
        Label14.Name = "Label14"
        Label14.Size = New Size(257, 16)
        Label14.TabIndex = 71
        Label14.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label13
        ' 
        Label13.BackColor = Color.Green
        Label13.ForeColor = Color.White
        Label13.Location = New Point(0, 491)
        Label13.Name = "Label13"
        Label13.Size = New Size(264, 16)
        Label13.TabIndex = 70
        Label13.Text = "Nombre d'éléments sélectionnés : "
        Label13.TextAlign = ContentAlignment.MiddleLeft
        Label13.Visible = False
        ' 
        ' Label11
        ' 
        Label11.ForeColor = Color.RoyalBlue
        Label11.Location = New Point(0, 405)
        Label11.Name = "Label11"
        Label11.Size = New Size(170, 16)
        Label11.TabIndex = 69
        Label11.TextAlign = ContentAlignment.MiddleLeft
        Label11.Visible = False
        ' 
        ' Label8
        ' 
        Label8.Location = New Point(0, 442)
        Label8.Name = "Label8"
        Label8.Size = New Size(255, 16)
        Label8.TabIndex = 68
        Label8.Text = "Enregistrement au format shapefile en cours..."
        Label8.TextAlign = ContentAlignment.MiddleLeft
        Label8.Visible = False
        ' 
        ' Label7
        ' 
        Label7.Location = New Point(0, 58)
        Label7.Name = "Label7"
        Label7.Size = New Size(191, 16)
        Label7.TabIndex = 67
        Label7.Text = "Début du traitement..."
        Label7.TextAlign = ContentAlignment.MiddleLeft
        Label7.Visible = False
        ' 
        ' ProgressBar1
        ' 
        ProgressBar1.Location = New Point(0, 460)
        ProgressBar1.Name = "ProgressBar1"
        ProgressBar1.Size = New Size(264, 13)
        ProgressBar1.Step = 100
        ProgressBar1.TabIndex = 66
        ProgressBar1.Visible = False
        ' 
        ' ProgressBar2
        ' 
        ProgressBar2.Location = New Point(0, 390)
        ProgressBar2.Name = "ProgressBar2"
        ProgressBar2.Size = New Size(264, 13)
        ProgressBar2.Step = 100
        ProgressBar2.TabIndex = 65
        ProgressBar2.Visible = False
        ' 
        ' PictureBox2
        ' 
        PictureBox2.BackColor = Color.LightSeaGreen
        PictureBox2.Location = New Point(0, 76)
        PictureBox2.Name = "PictureBox2"
        PictureBox2.Size = New Size(264, 260)
        PictureBox2.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox2.TabIndex = 64
        PictureBox2.TabStop = False
        PictureBox2.Visible = False
        ' 
        ' Label20
        ' 
        Label20.BackColor = Color.Aqua
        Label20.Font = New Font("Arial Narrow", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label20.Location = New Point(1, 42)
        Label20.Name = "Label20"
        Label20.Size = New Size(457, 19)
        Label20.TabIndex = 27
        Label20.Text = "Définition de la région d'inclusion"
        Label20.TextAlign = ContentAlignment.MiddleCenter
        Label20.Visible = False
        ' 
        ' Form5
        ' 
        AutoScaleMode = AutoScaleMode.Inherit
        BackColor = Color.Teal
        ClientSize = New Size(725, 560)
        Controls.Add(GroupBox2)
        Controls.Add(Label20)
        Controls.Add(GroupBox1)
        Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.None
        MaximizeBox = False
        MinimizeBox = False
        Name = "Form5"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Eclats"
        GroupBox1.ResumeLayout(False)
        Panel2.ResumeLayout(False)
        Panel1.ResumeLayout(False)
        Panel3.ResumeLayout(False)
        Panel4.ResumeLayout(False)
        Panel4.PerformLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        GroupBox2.ResumeLayout(False)
        CType(PictureBox2, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button9 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckedListBox1 As CheckedListBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents ListBox2 As ListBox
    Friend WithEvents ListBox3 As ListBox
    Friend WithEvents ListBox4 As ListBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents ProgressBar2 As ProgressBar
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
End Class
