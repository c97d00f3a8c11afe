<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Label20 = New Label()
        RadioButton1 = New RadioButton()
        RadioButton2 = New RadioButton()
        CheckBox4 = New CheckBox()
        Button1 = New Button()
        Label1 = New Label()
        ListBox1 = New ListBox()
        Label2 = New Label()
        ListBox2 = New ListBox()
        Label4 = New Label()
        ListBox4 = New ListBox()
        Label5 = New Label()
        ListBox5 = New ListBox()
        Label7 = New Label()
        CheckedListBox6 = New CheckedListBox()
        Button2 = New Button()
        Label3 = New Label()
        ListBox3 = New ListBox()
        Label6 = New Label()
        Label8 = New Label()
        CheckedListBox1 = New CheckedListBox()
        Label9 = New Label()
        CheckedListBox2 = New CheckedListBox()
        Label10 = New Label()
        CheckedListBox3 = New CheckedListBox()
        Label12 = New Label()
        TextBox1 = New TextBox()
        Label13 = New Label()
        TextBox2 = New TextBox()
        Label16 = New Label()
        Label28 = New Label()
        Panel7 = New Panel()
        Label29 = New Label()
        Panel5 = New Panel()
        CheckBox2 = New CheckBox()
        CheckBox3 = New CheckBox()
        Label11 = New Label()
        Button3 = New Button()
        Button4 = New Button()
        Button5 = New Button()
        Panel7.SuspendLayout()
        Panel5.SuspendLayout()
        SuspendLayout()
        ' 
        ' Label20
        ' 
        Label20.Font = New Font("Arial", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label20.Location = New Point(10, 8)
        Label20.Name = "Label20"
        Label20.Size = New Size(180, 28)
        Label20.TabIndex = 0
        Label20.Text = "Eclats"
        ' 
        ' RadioButton1
        ' 
        RadioButton1.Font = New Font("Microsoft Sans Serif", 8.25F)
        RadioButton1.Location = New Point(200, 10)
        RadioButton1.Name = "RadioButton1"
        RadioButton1.Size = New Size(150, 24)
        RadioButton1.TabIndex = 1
        RadioButton1.Text = "Éclatement"
        ' 
        ' RadioButton2
        ' 
        RadioButton2.Font = New Font("Microsoft Sans Serif", 8.25F)
        RadioButton2.Location = New Point(360, 10)
        RadioButton2.Name = "RadioButton2"
        RadioButton2.Size = New Size(150, 24)
        RadioButton2.TabIndex = 2
        RadioButton2.Text = "Agrégation"
        ' 
        ' CheckBox4
        ' 
        CheckBox4.Visible = False
        CheckBox4.Font = New Font("Microsoft Sans Serif", 8.25F)
        CheckBox4.Location = New Point(520, 10)
        CheckBox4.Name = "CheckBox4"
        CheckBox4.Size = New Size(370, 24)
        CheckBox4.TabIndex = 3
        CheckBox4.Text = ""
        ' 
        ' Button1
        ' 
        Button1.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button1.Location = New Point(10, 45)
        Button1.Name = "Button1"
        Button1.Size = New Size(210, 30)
        Button1.TabIndex = 4
        Button1.Text = "Classeur des codes"
        Button1.UseVisualStyleBackColor = False
        ' 
        ' Label1
        ' 
        Label1.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label1.Location = New Point(10, 85)
        Label1.Name = "Label1"
        Label1.Size = New Size(210, 20)
        Label1.TabIndex = 5
        Label1.Text = "Feuilles du classeur des codes"
        ' 
        ' ListBox1
        ' 
        ListBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        ListBox1.FormattingEnabled = True
        ListBox1.Location = New Point(10, 105)
        ListBox1.Name = "ListBox1"
        ListBox1.Size = New Size(210, 95)
        ListBox1.TabIndex = 6
        ' 
        ' Label2
        ' 
        Label2.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label2.Location = New Point(10, 210)
        Label2.Name = "Label2"
        Label2.Size = New Size(210, 20)
        Label2.TabIndex = 7
        Label2.Text = "Colonne des catégories"
        ' 
        ' ListBox2
        ' 
        ListBox2.Font = New Font("Microsoft Sans Serif", 8.25F)
        ListBox2.FormattingEnabled = True
        ListBox2.Location = New Point(10, 230)
        ListBox2.Name = "ListBox2"
        ListBox2.Size = New Size(210, 120)
        ListBox2.TabIndex = 8
        ' 
        ' Label4
        ' 
        Label4.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label4.Location = New Point(10, 355)
        Label4.Name = "Label4"
        Label4.Size = New Size(210, 20)
        Label4.TabIndex = 9
        Label4.Text = "Variable de pondération"
        ' 
        ' ListBox4
        ' 
        ListBox4.Font = New Font("Microsoft Sans Serif", 8.25F)
        ListBox4.FormattingEnabled = True
        ListBox4.Location = New Point(10, 375)
        ListBox4.Name = "ListBox4"
        ListBox4.Size = New Size(210, 95)
        ListBox4.TabIndex = 10
        ' 
        ' Label5
        ' 
        Label5.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label5.Location = New Point(10, 480)
        Label5.Name = "Label5"
        Label5.Size = New Size(210, 20)
        Label5.TabIndex = 11
        Label5.Text = "Code commun"
        ' 
        ' ListBox5
        ' 
        ListBox5.Font = New Font("Microsoft Sans Serif", 8.25F)
        ListBox5.FormattingEnabled = True
        ListBox5.Location = New Point(10, 500)
        ListBox5.Name = "ListBox5"
        ListBox5.Size = New Size(210, 95)
        ListBox5.TabIndex = 12
        ' 
        ' Label7
        ' 
        Label7.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label7.Location = New Point(230, 45)
        Label7.Name = "Label7"
        Label7.Size = New Size(210, 20)
        Label7.TabIndex = 13
        Label7.Text = "Catégories à extraire"
        ' 
        ' CheckedListBox6
        ' 
        CheckedListBox6.Font = New Font("Microsoft Sans Serif", 8.25F)
        CheckedListBox6.CheckOnClick = True
        CheckedListBox6.FormattingEnabled = True
        CheckedListBox6.Location = New Point(230, 65)
        CheckedListBox6.Name = "CheckedListBox6"
        CheckedListBox6.Size = New Size(210, 530)
        CheckedListBox6.TabIndex = 14
        ' 
        ' Button2
        ' 
        Button2.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button2.Location = New Point(450, 45)
        Button2.Name = "Button2"
        Button2.Size = New Size(210, 30)
        Button2.TabIndex = 15
        Button2.Text = "Classeur des statistiques"
        Button2.UseVisualStyleBackColor = False
        ' 
        ' Label3
        ' 
        Label3.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label3.Location = New Point(450, 85)
        Label3.Name = "Label3"
        Label3.Size = New Size(210, 20)
        Label3.TabIndex = 16
        Label3.Text = "Feuilles du classeur des statistiques"
        ' 
        ' ListBox3
        ' 
        ListBox3.Font = New Font("Microsoft Sans Serif", 8.25F)
        ListBox3.FormattingEnabled = True
        ListBox3.Location = New Point(450, 105)
        ListBox3.Name = "ListBox3"
        ListBox3.Size = New Size(210, 95)
        ListBox3.TabIndex = 17
        ' 
        ' Label6
        ' 
        Label6.ForeColor = Color.Red
        Label6.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label6.Location = New Point(450, 210)
        Label6.Name = "Label6"
        Label6.Size = New Size(210, 40)
        Label6.TabIndex = 18
        Label6.Text = "Aucun classeur de statistiques"
        ' 
        ' Label8
        ' 
        Label8.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label8.Location = New Point(450, 255)
        Label8.Name = "Label8"
        Label8.Size = New Size(210, 20)
        Label8.TabIndex = 19
        Label8.Text = "Variables nominales (_N_)"
        ' 
        ' CheckedListBox1
        ' 
        CheckedListBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        CheckedListBox1.CheckOnClick = True
        CheckedListBox1.FormattingEnabled = True
        CheckedListBox1.Location = New Point(450, 275)
        CheckedListBox1.Name = "CheckedListBox1"
        CheckedListBox1.Size = New Size(210, 150)
        CheckedListBox1.TabIndex = 20
        ' 
        ' Label9
        ' 
        Label9.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label9.Location = New Point(450, 430)
        Label9.Name = "Label9"
        Label9.Size = New Size(210, 20)
        Label9.TabIndex = 21
        Label9.Text = "Ratios (_R_)"
        ' 
        ' CheckedListBox2
        ' 
        CheckedListBox2.Font = New Font("Microsoft Sans Serif", 8.25F)
        CheckedListBox2.CheckOnClick = True
        CheckedListBox2.FormattingEnabled = True
        CheckedListBox2.Location = New Point(450, 450)
        CheckedListBox2.Name = "CheckedListBox2"
        CheckedListBox2.Size = New Size(210, 145)
        CheckedListBox2.TabIndex = 22
        ' 
        ' Label10
        ' 
        Label10.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label10.Location = New Point(670, 45)
        Label10.Name = "Label10"
        Label10.Size = New Size(220, 20)
        Label10.TabIndex = 23
        Label10.Text = "Colonnes à retirer"
        ' 
        ' CheckedListBox3
        ' 
        CheckedListBox3.Font = New Font("Microsoft Sans Serif", 8.25F)
        CheckedListBox3.CheckOnClick = True
        CheckedListBox3.FormattingEnabled = True
        CheckedListBox3.Location = New Point(670, 65)
        CheckedListBox3.Name = "CheckedListBox3"
        CheckedListBox3.Size = New Size(220, 250)
        CheckedListBox3.TabIndex = 24
        ' 
        ' Label12
        ' 
        Label12.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label12.Location = New Point(670, 325)
        Label12.Name = "Label12"
        Label12.Size = New Size(220, 20)
        Label12.TabIndex = 25
        Label12.Text = "Préfixe des fichiers"
        ' 
        ' TextBox1
        ' 
        TextBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        TextBox1.Location = New Point(670, 345)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(220, 22)
        TextBox1.TabIndex = 26
        ' 
        ' Label13
        ' 
        Label13.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label13.Location = New Point(670, 372)
        Label13.Name = "Label13"
        Label13.Size = New Size(220, 20)
        Label13.TabIndex = 27
        Label13.Text = "Suffixe des fichiers"
        ' 
        ' TextBox2
        ' 
        TextBox2.Font = New Font("Microsoft Sans Serif", 8.25F)
        TextBox2.Location = New Point(670, 392)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New Size(220, 22)
        TextBox2.TabIndex = 28
        ' 
        ' Label16
        ' 
        Label16.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label16.Location = New Point(670, 425)
        Label16.Name = "Label16"
        Label16.Size = New Size(220, 20)
        Label16.TabIndex = 29
        Label16.Text = "Options"
        ' 
        ' Label28
        ' 
        Label28.Visible = False
        Label28.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label28.Location = New Point(670, 600)
        Label28.Name = "Label28"
        Label28.Size = New Size(220, 20)
        Label28.TabIndex = 30
        Label28.Text = "Agrégation"
        ' 
        ' Panel7
        ' 
        Panel7.Controls.Add(Label29)
        Panel7.Visible = False
        Panel7.BackColor = Color.Azure
        Panel7.Location = New Point(670, 620)
        Panel7.Name = "Panel7"
        Panel7.Size = New Size(220, 80)
        Panel7.TabIndex = 31
        ' 
        ' Label29
        ' 
        Label29.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label29.Location = New Point(5, 5)
        Label29.Name = "Label29"
        Label29.Size = New Size(210, 70)
        Label29.TabIndex = 32
        Label29.Text = "Une ligne par catégorie cochée"
        ' 
        ' Panel5
        ' 
        Panel5.Controls.Add(CheckBox2)
        Panel5.Controls.Add(CheckBox3)
        Panel5.BackColor = Color.Azure
        Panel5.Location = New Point(670, 445)
        Panel5.Name = "Panel5"
        Panel5.Size = New Size(220, 80)
        Panel5.TabIndex = 33
        ' 
        ' CheckBox2
        ' 
        CheckBox2.Font = New Font("Microsoft Sans Serif", 8.25F)
        CheckBox2.Location = New Point(5, 5)
        CheckBox2.Name = "CheckBox2"
        CheckBox2.Size = New Size(210, 30)
        CheckBox2.TabIndex = 34
        CheckBox2.Text = "Fichier texte en plus"
        ' 
        ' CheckBox3
        ' 
        CheckBox3.Font = New Font("Microsoft Sans Serif", 8.25F)
        CheckBox3.Location = New Point(5, 40)
        CheckBox3.Name = "CheckBox3"
        CheckBox3.Size = New Size(210, 30)
        CheckBox3.TabIndex = 35
        CheckBox3.Text = "Ajouter le nom du classeur"
        ' 
        ' Label11
        ' 
        Label11.Visible = False
        Label11.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label11.Location = New Point(670, 535)
        Label11.Name = "Label11"
        Label11.Size = New Size(220, 40)
        Label11.TabIndex = 36
        Label11.Text = ""
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.FromArgb(CByte(128), CByte(255), CByte(128))
        Button3.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button3.Location = New Point(450, 605)
        Button3.Name = "Button3"
        Button3.Size = New Size(130, 33)
        Button3.TabIndex = 37
        Button3.Text = "Lancer"
        Button3.UseVisualStyleBackColor = False
        ' 
        ' Button4
        ' 
        Button4.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button4.Location = New Point(590, 605)
        Button4.Name = "Button4"
        Button4.Size = New Size(130, 33)
        Button4.TabIndex = 38
        Button4.Text = "Arrêter"
        Button4.UseVisualStyleBackColor = False
        ' 
        ' Button5
        ' 
        Button5.BackColor = Color.Black
        Button5.ForeColor = Color.White
        Button5.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button5.Location = New Point(760, 605)
        Button5.Name = "Button5"
        Button5.Size = New Size(130, 33)
        Button5.TabIndex = 39
        Button5.Text = "Quitter"
        Button5.UseVisualStyleBackColor = False
        ' 
        ' Form1
        ' 
        AutoScaleMode = AutoScaleMode.Inherit
        BackColor = Color.Teal
        ClientSize = New Size(900, 650)
        Controls.Add(Label20)
        Controls.Add(RadioButton1)
        Controls.Add(RadioButton2)
        Controls.Add(CheckBox4)
        Controls.Add(Button1)
        Controls.Add(Label1)
        Controls.Add(ListBox1)
        Controls.Add(Label2)
        Controls.Add(ListBox2)
        Controls.Add(Label4)
        Controls.Add(ListBox4)
        Controls.Add(Label5)
        Controls.Add(ListBox5)
        Controls.Add(Label7)
        Controls.Add(CheckedListBox6)
        Controls.Add(Button2)
        Controls.Add(Label3)
        Controls.Add(ListBox3)
        Controls.Add(Label6)
        Controls.Add(Label8)
        Controls.Add(CheckedListBox1)
        Controls.Add(Label9)
        Controls.Add(CheckedListBox2)
        Controls.Add(Label10)
        Controls.Add(CheckedListBox3)
        Controls.Add(Label12)
        Controls.Add(TextBox1)
        Controls.Add(Label13)
        Controls.Add(TextBox2)
        Controls.Add(Label28)
        Controls.Add(Label16)
        Controls.Add(Panel7)
        Controls.Add(Panel5)
        Controls.Add(Label11)
        Controls.Add(Button3)
        Controls.Add(Button4)
        Controls.Add(Button5)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        Name = "Form1"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Eclats"
        Panel7.ResumeLayout(False)
        Panel7.PerformLayout()
        Panel5.ResumeLayout(False)
        Panel5.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ListBox4 As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ListBox5 As System.Windows.Forms.ListBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CheckedListBox6 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CheckedListBox2 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CheckedListBox3 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
End Class
