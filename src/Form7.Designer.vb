<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form7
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
    'Elle peut être modifiée avec le Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form7))
        Button1 = New Button()
        Button2 = New Button()
        Button3 = New Button()
        Button4 = New Button()
        Label1 = New Label()
        Label2 = New Label()
        Label3 = New Label()
        Label4 = New Label()
        Label5 = New Label()
        Label6 = New Label()
        Label7 = New Label()
        Label8 = New Label()
        ListBox1 = New ListBox()
        ListBox2 = New ListBox()
        ListView1 = New ListView()
        Panel1 = New Panel()
        Panel2 = New Panel()
        Panel3 = New Panel()
        Panel4 = New Panel()
        Panel5 = New Panel()
        PictureBox1 = New PictureBox()
        RadioButton1 = New RadioButton()
        RadioButton2 = New RadioButton()
        RadioButton3 = New RadioButton()
        RadioButton4 = New RadioButton()
        Panel1.SuspendLayout()
        Panel2.SuspendLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        Panel3.SuspendLayout()
        Panel5.SuspendLayout()
        Panel4.SuspendLayout()
        SuspendLayout()
        ' 
        ' Button1
        ' 
        Button1.Location = New Point(71, 106)
        Button1.Name = "Button1"
        Button1.Size = New Size(95, 25)
        Button1.TabIndex = 11
        Button1.Text = "Valider"
        Button1.UseVisualStyleBackColor = True
        Button1.Visible = False
        ' 
        ' Button2
        ' 
        Button2.BackColor = Color.Cyan
        Button2.Location = New Point(63, 340)
        Button2.Name = "Button2"
        Button2.Size = New Size(95, 25)
        Button2.TabIndex = 33
        Button2.Text = "Enregistrer"
        Button2.UseVisualStyleBackColor = False
        Button2.Visible = False
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.Black
        Button3.ForeColor = Color.White
        Button3.Location = New Point(458, 415)
        Button3.Name = "Button3"
        Button3.Size = New Size(95, 25)
        Button3.TabIndex = 2
        Button3.Text = "Quitter"
        Button3.UseVisualStyleBackColor = False
        ' 
        ' Button4
        ' 
        Button4.BackColor = Color.Red
        Button4.ForeColor = Color.White
        Button4.Location = New Point(39, 118)
        Button4.Name = "Button4"
        Button4.Size = New Size(95, 25)
        Button4.TabIndex = 33
        Button4.Text = "Annuler"
        Button4.UseVisualStyleBackColor = False
        ' 
        ' Label1
        ' 
        Label1.Font = New Font("Arial", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label1.Location = New Point(32, 3)
        Label1.Name = "Label1"
        Label1.Size = New Size(149, 26)
        Label1.TabIndex = 31
        Label1.Text = "Eclats"
        Label1.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label2
        ' 
        Label2.ForeColor = Color.Red
        Label2.Location = New Point(225, 7)
        Label2.Name = "Label2"
        Label2.Size = New Size(213, 13)
        Label2.TabIndex = 8
        Label2.Text = "nombre de colonnes sans type : "
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label3.Location = New Point(3, 9)
        Label3.Name = "Label3"
        Label3.Size = New Size(138, 12)
        Label3.TabIndex = 32
        Label3.Text = "Choisir l'un des ces trois types..."
        Label3.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(7, 5)
        Label4.Name = "Label4"
        Label4.Size = New Size(117, 13)
        Label4.TabIndex = 10
        Label4.Text = "Sélectionner une feuille" & vbCrLf
        Label4.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label5
        ' 
        Label5.ImageAlign = ContentAlignment.MiddleLeft
        Label5.Location = New Point(3, 22)
        Label5.Name = "Label5"
        Label5.Size = New Size(210, 29)
        Label5.TabIndex = 31
        Label5.Text = "Sélectionner une colonne à typer" & vbCrLf
        ' 
        ' Label6
        ' 
        Label6.ImageAlign = ContentAlignment.MiddleRight
        Label6.Location = New Point(0, 4)
        Label6.Name = "Label6"
        Label6.Size = New Size(215, 29)
        Label6.TabIndex = 35
        Label6.Text = "Valeurs dans colonne sélectionnée"
        Label6.TextAlign = ContentAlignment.TopRight
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.BackColor = Color.Blue
        Label7.Font = New Font("Arial Narrow", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label7.ForeColor = Color.White
        Label7.Location = New Point(356, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(271, 20)
        Label7.TabIndex = 69
        Label7.Text = "Typer les colonnes d'une feuille de calcul Excel"
        Label7.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Label8
        ' 
        Label8.BackColor = Color.Azure
        Label8.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label8.ForeColor = Color.Red
        Label8.Location = New Point(3, 418)
        Label8.Name = "Label8"
        Label8.Size = New Size(393, 17)
        Label8.TabIndex = 70
        Label8.Text = "Label8"
        Label8.TextAlign = ContentAlignment.MiddleLeft
        Label8.Visible = False
        ' 
        ' ListBox1
        ' 
        ListBox1.FormattingEnabled = True
        ListBox1.Location = New Point(3, 34)
        ListBox1.Name = "ListBox1"
        ListBox1.RightToLeft = RightToLeft.Yes
        ListBox1.SelectionMode = SelectionMode.None
        ListBox1.Size = New Size(211, 329)
        ListBox1.TabIndex = 34
        ' 
        ' ListBox2
        ' 
        ListBox2.FormattingEnabled = True
        ListBox2.Location = New Point(10, 21)
        ListBox2.Name = "ListBox2"
        ListBox2.Size = New Size(220, 82)
        ListBox2.TabIndex = 7
        ' 
        ' ListView1
        ' 
        ListView1.BackColor = Color.Ivory
        ListView1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ListView1.FullRowSelect = True
        ListView1.GridLines = True
        ListView1.Location = New Point(3, 38)
        ListView1.MultiSelect = False
        ListView1.Name = "ListView1"
        ListView1.ShowGroups = False
        ListView1.Size = New Size(215, 296)
        ListView1.TabIndex = 32
        ListView1.UseCompatibleStateImageBehavior = False
        ListView1.View = View.List
        ' 
        ' Panel1
        ' 
        Panel1.BackColor = Color.Azure
        Panel1.Controls.Add(Label8)
        Panel1.Controls.Add(Label7)
        Panel1.Controls.Add(Panel2)
        Panel1.Controls.Add(PictureBox1)
        Panel1.Controls.Add(Label1)
        Panel1.Controls.Add(Button3)
        Panel1.Controls.Add(Panel3)
        Panel1.Location = New Point(1, 1)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(627, 441)
        Panel1.TabIndex = 0
        ' 
        ' Panel2
        ' 
        Panel2.BackColor = Color.FromArgb(CByte(192), CByte(255), CByte(192))
        Panel2.Controls.Add(Button1)
        Panel2.Controls.Add(Label4)
        Panel2.Controls.Add(ListBox2)
        Panel2.Location = New Point(194, 43)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(239, 134)
        Panel2.TabIndex = 33
        ' 
        ' Panel3
        ' 
        Panel3.Controls.Add(Label2)
        Panel3.Controls.Add(Panel5)
        Panel3.Controls.Add(Button2)
        Panel3.Controls.Add(ListView1)
        Panel3.Controls.Add(Panel4)
        Panel3.Controls.Add(Label5)
        Panel3.Location = New Point(3, 38)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(620, 375)
        Panel3.TabIndex = 1
        ' 
        ' Panel4
        ' 
        Panel4.Controls.Add(RadioButton4)
        Panel4.Controls.Add(Button4)
        Panel4.Controls.Add(Label3)
        Panel4.Controls.Add(RadioButton3)
        Panel4.Controls.Add(RadioButton2)
        Panel4.Controls.Add(RadioButton1)
        Panel4.Location = New Point(221, 103)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(175, 146)
        Panel4.TabIndex = 9
        ' 
        ' Panel5
        ' 
        Panel5.Controls.Add(ListBox1)
        Panel5.Controls.Add(Label6)
        Panel5.Location = New Point(400, 3)
        Panel5.Name = "Panel5"
        Panel5.Size = New Size(217, 370)
        Panel5.TabIndex = 36
        ' 
        ' PictureBox1
        ' 
        PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), Image)
        PictureBox1.BackgroundImageLayout = ImageLayout.Center
        PictureBox1.InitialImage = Nothing
        PictureBox1.Location = New Point(2, 1)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(31, 30)
        PictureBox1.TabIndex = 32
        PictureBox1.TabStop = False
        ' 
        ' RadioButton1
        ' 
        RadioButton1.BackColor = Color.PaleGreen
        RadioButton1.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RadioButton1.Location = New Point(3, 24)
        RadioButton1.Name = "RadioButton1"
        RadioButton1.Size = New Size(170, 17)
        RadioButton1.TabIndex = 0
        RadioButton1.Text = "Effectif / quantité [ _Q_ ]"
        RadioButton1.UseVisualStyleBackColor = False
        ' 
        ' RadioButton2
        ' 
        RadioButton2.BackColor = Color.LightCyan
        RadioButton2.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RadioButton2.Location = New Point(3, 48)
        RadioButton2.Name = "RadioButton2"
        RadioButton2.Size = New Size(170, 17)
        RadioButton2.TabIndex = 1
        RadioButton2.Text = "Rapport / Taux / Indice [ _R_ ]"
        RadioButton2.UseVisualStyleBackColor = False
        ' 
        ' RadioButton3
        ' 
        RadioButton3.BackColor = Color.MistyRose
        RadioButton3.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RadioButton3.Location = New Point(3, 72)
        RadioButton3.Name = "RadioButton3"
        RadioButton3.Size = New Size(170, 17)
        RadioButton3.TabIndex = 2
        RadioButton3.Text = "Modalité nominale [ _N_ ]"
        RadioButton3.UseVisualStyleBackColor = False
        ' 
        ' RadioButton4
        ' 
        RadioButton4.BackColor = Color.Ivory
        RadioButton4.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RadioButton4.Location = New Point(2, 96)
        RadioButton4.Name = "RadioButton4"
        RadioButton4.Size = New Size(170, 17)
        RadioButton4.TabIndex = 34
        RadioButton4.Text = "Aucun type"
        RadioButton4.UseVisualStyleBackColor = False
        ' 
        ' Form7
        ' 
        AutoScaleMode = AutoScaleMode.Inherit
        BackColor = Color.Teal
        ClientSize = New Size(630, 444)
        ControlBox = False
        Controls.Add(Panel1)
        Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.None
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Name = "Form7"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Eclats"
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        Panel3.ResumeLayout(False)
        Panel5.ResumeLayout(False)
        Panel4.ResumeLayout(False)
        Panel4.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents ListBox2 As ListBox
    Friend WithEvents ListView1 As ListView
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents Panel5 As Panel
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
End Class
