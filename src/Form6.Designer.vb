<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form6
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
        GroupBox1 = New GroupBox()
        Label5 = New Label()
        GroupBox2 = New GroupBox()
        RadioButton1 = New RadioButton()
        RadioButton2 = New RadioButton()
        RadioButton3 = New RadioButton()
        RadioButton4 = New RadioButton()
        RadioButton5 = New RadioButton()
        TextBox1 = New TextBox()
        Button3 = New Button()
        GroupBox3 = New GroupBox()
        Label2 = New Label()
        Label1 = New Label()
        ListBox2 = New ListBox()
        Label3 = New Label()
        ListBox3 = New ListBox()
        Label4 = New Label()
        ListBox1 = New ListBox()
        CheckBox1 = New CheckBox()
        ProgressBar1 = New ProgressBar()
        Button1 = New Button()
        Panel1 = New Panel()
        Button2 = New Button()
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        GroupBox3.SuspendLayout()
        Panel1.SuspendLayout()
        SuspendLayout()
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(Label5)
        GroupBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        GroupBox1.Location = New Point(0, 0)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(420, 70)
        GroupBox1.TabIndex = 0
        GroupBox1.Text = "Fichier source"
        ' 
        ' Label5
        ' 
        Label5.Visible = False
        Label5.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label5.Location = New Point(10, 20)
        Label5.Name = "Label5"
        Label5.Size = New Size(400, 45)
        Label5.TabIndex = 1
        Label5.Text = ""
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(RadioButton1)
        GroupBox2.Controls.Add(RadioButton2)
        GroupBox2.Controls.Add(RadioButton3)
        GroupBox2.Controls.Add(RadioButton4)
        GroupBox2.Controls.Add(RadioButton5)
        GroupBox2.Controls.Add(TextBox1)
        GroupBox2.Controls.Add(Button3)
        GroupBox2.Visible = False
        GroupBox2.Font = New Font("Microsoft Sans Serif", 8.25F)
        GroupBox2.Location = New Point(30, 75)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(360, 140)
        GroupBox2.TabIndex = 2
        GroupBox2.Text = "Séparateur"
        ' 
        ' RadioButton1
        ' 
        RadioButton1.Font = New Font("Microsoft Sans Serif", 8.25F)
        RadioButton1.Location = New Point(10, 20)
        RadioButton1.Name = "RadioButton1"
        RadioButton1.Size = New Size(170, 22)
        RadioButton1.TabIndex = 3
        RadioButton1.Text = "Virgule"
        ' 
        ' RadioButton2
        ' 
        RadioButton2.Checked = True
        RadioButton2.Font = New Font("Microsoft Sans Serif", 8.25F)
        RadioButton2.Location = New Point(10, 45)
        RadioButton2.Name = "RadioButton2"
        RadioButton2.Size = New Size(170, 22)
        RadioButton2.TabIndex = 4
        RadioButton2.Text = "Point-virgule"
        ' 
        ' RadioButton3
        ' 
        RadioButton3.Font = New Font("Microsoft Sans Serif", 8.25F)
        RadioButton3.Location = New Point(10, 70)
        RadioButton3.Name = "RadioButton3"
        RadioButton3.Size = New Size(170, 22)
        RadioButton3.TabIndex = 5
        RadioButton3.Text = "Tabulation"
        ' 
        ' RadioButton4
        ' 
        RadioButton4.Font = New Font("Microsoft Sans Serif", 8.25F)
        RadioButton4.Location = New Point(185, 20)
        RadioButton4.Name = "RadioButton4"
        RadioButton4.Size = New Size(170, 22)
        RadioButton4.TabIndex = 6
        RadioButton4.Text = "Espace"
        ' 
        ' RadioButton5
        ' 
        RadioButton5.Font = New Font("Microsoft Sans Serif", 8.25F)
        RadioButton5.Location = New Point(185, 45)
        RadioButton5.Name = "RadioButton5"
        RadioButton5.Size = New Size(170, 22)
        RadioButton5.TabIndex = 7
        RadioButton5.Text = "Autre"
        ' 
        ' TextBox1
        ' 
        TextBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        TextBox1.Location = New Point(205, 70)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(40, 22)
        TextBox1.TabIndex = 8
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.FromArgb(CByte(128), CByte(255), CByte(128))
        Button3.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button3.Location = New Point(120, 100)
        Button3.Name = "Button3"
        Button3.Size = New Size(120, 33)
        Button3.TabIndex = 9
        Button3.Text = "Lire"
        Button3.UseVisualStyleBackColor = False
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(Label2)
        GroupBox3.Controls.Add(Label1)
        GroupBox3.Controls.Add(ListBox2)
        GroupBox3.Controls.Add(Label3)
        GroupBox3.Controls.Add(ListBox3)
        GroupBox3.Controls.Add(Label4)
        GroupBox3.Controls.Add(ListBox1)
        GroupBox3.Controls.Add(CheckBox1)
        GroupBox3.Controls.Add(ProgressBar1)
        GroupBox3.Controls.Add(Button1)
        GroupBox3.Visible = False
        GroupBox3.Font = New Font("Microsoft Sans Serif", 8.25F)
        GroupBox3.Location = New Point(0, 220)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(420, 290)
        GroupBox3.TabIndex = 10
        GroupBox3.Text = ""
        ' 
        ' Label2
        ' 
        Label2.Visible = False
        Label2.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label2.Location = New Point(10, 18)
        Label2.Name = "Label2"
        Label2.Size = New Size(400, 20)
        Label2.TabIndex = 11
        Label2.Text = "Choisir les colonnes"
        ' 
        ' Label1
        ' 
        Label1.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label1.Location = New Point(10, 40)
        Label1.Name = "Label1"
        Label1.Size = New Size(130, 20)
        Label1.TabIndex = 12
        Label1.Text = "Identifiant"
        ' 
        ' ListBox2
        ' 
        ListBox2.Font = New Font("Microsoft Sans Serif", 8.25F)
        ListBox2.FormattingEnabled = True
        ListBox2.Location = New Point(10, 60)
        ListBox2.Name = "ListBox2"
        ListBox2.Size = New Size(130, 150)
        ListBox2.TabIndex = 13
        ' 
        ' Label3
        ' 
        Label3.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label3.Location = New Point(145, 40)
        Label3.Name = "Label3"
        Label3.Size = New Size(130, 20)
        Label3.TabIndex = 14
        Label3.Text = "X"
        ' 
        ' ListBox3
        ' 
        ListBox3.Font = New Font("Microsoft Sans Serif", 8.25F)
        ListBox3.FormattingEnabled = True
        ListBox3.Location = New Point(145, 60)
        ListBox3.Name = "ListBox3"
        ListBox3.Size = New Size(130, 150)
        ListBox3.TabIndex = 15
        ' 
        ' Label4
        ' 
        Label4.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label4.Location = New Point(280, 40)
        Label4.Name = "Label4"
        Label4.Size = New Size(130, 20)
        Label4.TabIndex = 16
        Label4.Text = "Y"
        ' 
        ' ListBox1
        ' 
        ListBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        ListBox1.FormattingEnabled = True
        ListBox1.Location = New Point(280, 60)
        ListBox1.Name = "ListBox1"
        ListBox1.Size = New Size(130, 150)
        ListBox1.TabIndex = 17
        ' 
        ' CheckBox1
        ' 
        CheckBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        CheckBox1.Location = New Point(10, 215)
        CheckBox1.Name = "CheckBox1"
        CheckBox1.Size = New Size(400, 22)
        CheckBox1.TabIndex = 18
        CheckBox1.Text = "Un seul point par code"
        ' 
        ' ProgressBar1
        ' 
        ProgressBar1.Visible = False
        ProgressBar1.Location = New Point(10, 240)
        ProgressBar1.Name = "ProgressBar1"
        ProgressBar1.Size = New Size(400, 12)
        ProgressBar1.TabIndex = 19
        ' 
        ' Button1
        ' 
        Button1.BackColor = Color.FromArgb(CByte(128), CByte(255), CByte(128))
        Button1.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button1.Location = New Point(140, 255)
        Button1.Name = "Button1"
        Button1.Size = New Size(140, 33)
        Button1.TabIndex = 20
        Button1.Text = "Créer le shapefile"
        Button1.UseVisualStyleBackColor = False
        ' 
        ' Panel1
        ' 
        Panel1.Visible = False
        Panel1.Location = New Point(0, 510)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(420, 0)
        Panel1.TabIndex = 21
        ' 
        ' Button2
        ' 
        Button2.BackColor = Color.Black
        Button2.ForeColor = Color.White
        Button2.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button2.Location = New Point(140, 515)
        Button2.Name = "Button2"
        Button2.Size = New Size(140, 33)
        Button2.TabIndex = 22
        Button2.Text = "Quitter"
        Button2.UseVisualStyleBackColor = False
        ' 
        ' Form6
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.Teal
        ClientSize = New Size(420, 555)
        Controls.Add(GroupBox1)
        Controls.Add(GroupBox2)
        Controls.Add(GroupBox3)
        Controls.Add(Panel1)
        Controls.Add(Button2)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        Name = "Form6"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Eclats"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
