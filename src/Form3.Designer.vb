<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form3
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
        Label10 = New Label()
        Panel1 = New Panel()
        Label2 = New Label()
        ListBox1 = New ListBox()
        Label3 = New Label()
        Panel3 = New Panel()
        CheckedListBox1 = New CheckedListBox()
        Button11 = New Button()
        CheckBox1 = New CheckBox()
        Panel4 = New Panel()
        ListBox2 = New ListBox()
        GroupBox2 = New GroupBox()
        Label8 = New Label()
        Label16 = New Label()
        Label17 = New Label()
        Label18 = New Label()
        ProgressBar2 = New ProgressBar()
        Label11 = New Label()
        ProgressBar1 = New ProgressBar()
        Button1 = New Button()
        Button2 = New Button()
        Panel1.SuspendLayout()
        Panel3.SuspendLayout()
        Panel4.SuspendLayout()
        GroupBox2.SuspendLayout()
        SuspendLayout()
        ' 
        ' Label20
        ' 
        Label20.Font = New Font("Arial", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label20.Location = New Point(10, 5)
        Label20.Name = "Label20"
        Label20.Size = New Size(180, 28)
        Label20.TabIndex = 0
        Label20.Text = "Eclats"
        ' 
        ' Label10
        ' 
        Label10.Visible = False
        Label10.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label10.Location = New Point(10, 35)
        Label10.Name = "Label10"
        Label10.Size = New Size(395, 35)
        Label10.TabIndex = 1
        Label10.Text = ""
        ' 
        ' Panel1
        ' 
        Panel1.Controls.Add(Label2)
        Panel1.Controls.Add(ListBox1)
        Panel1.Controls.Add(Label3)
        Panel1.Controls.Add(Panel3)
        Panel1.Controls.Add(Panel4)
        Panel1.Visible = False
        Panel1.BackColor = Color.Azure
        Panel1.Location = New Point(0, 75)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(413, 440)
        Panel1.TabIndex = 2
        ' 
        ' Label2
        ' 
        Label2.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label2.Location = New Point(10, 5)
        Label2.Name = "Label2"
        Label2.Size = New Size(190, 32)
        Label2.TabIndex = 3
        Label2.Text = "Champ"
        ' 
        ' ListBox1
        ' 
        ListBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        ListBox1.FormattingEnabled = True
        ListBox1.Location = New Point(10, 40)
        ListBox1.Name = "ListBox1"
        ListBox1.Size = New Size(190, 390)
        ListBox1.TabIndex = 4
        ' 
        ' Label3
        ' 
        Label3.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label3.Location = New Point(210, 5)
        Label3.Name = "Label3"
        Label3.Size = New Size(195, 32)
        Label3.TabIndex = 5
        Label3.Text = "Valeurs à sélectionner"
        ' 
        ' Panel3
        ' 
        Panel3.Controls.Add(CheckedListBox1)
        Panel3.Controls.Add(Button11)
        Panel3.Controls.Add(CheckBox1)
        Panel3.Location = New Point(210, 40)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(200, 398)
        Panel3.TabIndex = 6
        ' 
        ' CheckedListBox1
        ' 
        CheckedListBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        CheckedListBox1.CheckOnClick = True
        CheckedListBox1.FormattingEnabled = True
        CheckedListBox1.Location = New Point(0, 0)
        CheckedListBox1.Name = "CheckedListBox1"
        CheckedListBox1.Size = New Size(195, 310)
        CheckedListBox1.TabIndex = 7
        ' 
        ' Button11
        ' 
        Button11.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button11.Location = New Point(0, 315)
        Button11.Name = "Button11"
        Button11.Size = New Size(195, 40)
        Button11.TabIndex = 8
        Button11.Text = "Liste de codes"
        Button11.UseVisualStyleBackColor = False
        ' 
        ' CheckBox1
        ' 
        CheckBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        CheckBox1.Location = New Point(0, 360)
        CheckBox1.Name = "CheckBox1"
        CheckBox1.Size = New Size(195, 36)
        CheckBox1.TabIndex = 9
        CheckBox1.Text = "Vider le dossier de la couche"
        ' 
        ' Panel4
        ' 
        Panel4.Controls.Add(ListBox2)
        Panel4.Location = New Point(210, 40)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(200, 398)
        Panel4.TabIndex = 10
        ' 
        ' ListBox2
        ' 
        ListBox2.Font = New Font("Microsoft Sans Serif", 8.25F)
        ListBox2.FormattingEnabled = True
        ListBox2.Location = New Point(0, 0)
        ListBox2.Name = "ListBox2"
        ListBox2.Size = New Size(195, 390)
        ListBox2.TabIndex = 11
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(Label8)
        GroupBox2.Controls.Add(Label16)
        GroupBox2.Controls.Add(Label17)
        GroupBox2.Controls.Add(Label18)
        GroupBox2.Controls.Add(ProgressBar2)
        GroupBox2.Visible = False
        GroupBox2.Font = New Font("Microsoft Sans Serif", 8.25F)
        GroupBox2.Location = New Point(65, 175)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(290, 190)
        GroupBox2.TabIndex = 12
        GroupBox2.Text = "MULTI"
        ' 
        ' Label8
        ' 
        Label8.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label8.Location = New Point(10, 25)
        Label8.Name = "Label8"
        Label8.Size = New Size(270, 20)
        Label8.TabIndex = 13
        Label8.Text = ""
        ' 
        ' Label16
        ' 
        Label16.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label16.Location = New Point(10, 55)
        Label16.Name = "Label16"
        Label16.Size = New Size(270, 20)
        Label16.TabIndex = 14
        Label16.Text = ""
        ' 
        ' Label17
        ' 
        Label17.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label17.Location = New Point(10, 85)
        Label17.Name = "Label17"
        Label17.Size = New Size(270, 20)
        Label17.TabIndex = 15
        Label17.Text = ""
        ' 
        ' Label18
        ' 
        Label18.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label18.Location = New Point(10, 115)
        Label18.Name = "Label18"
        Label18.Size = New Size(270, 20)
        Label18.TabIndex = 16
        Label18.Text = ""
        ' 
        ' ProgressBar2
        ' 
        ProgressBar2.Location = New Point(10, 150)
        ProgressBar2.Name = "ProgressBar2"
        ProgressBar2.Size = New Size(270, 20)
        ProgressBar2.TabIndex = 17
        ' 
        ' Label11
        ' 
        Label11.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label11.Location = New Point(10, 520)
        Label11.Name = "Label11"
        Label11.Size = New Size(395, 20)
        Label11.TabIndex = 18
        Label11.Text = ""
        ' 
        ' ProgressBar1
        ' 
        ProgressBar1.Location = New Point(10, 543)
        ProgressBar1.Name = "ProgressBar1"
        ProgressBar1.Size = New Size(395, 15)
        ProgressBar1.TabIndex = 19
        ' 
        ' Button1
        ' 
        Button1.Visible = False
        Button1.BackColor = Color.FromArgb(CByte(128), CByte(255), CByte(128))
        Button1.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button1.Location = New Point(40, 568)
        Button1.Name = "Button1"
        Button1.Size = New Size(150, 33)
        Button1.TabIndex = 20
        Button1.Text = "Lancer"
        Button1.UseVisualStyleBackColor = False
        ' 
        ' Button2
        ' 
        Button2.BackColor = Color.Black
        Button2.ForeColor = Color.White
        Button2.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button2.Location = New Point(225, 568)
        Button2.Name = "Button2"
        Button2.Size = New Size(150, 33)
        Button2.TabIndex = 21
        Button2.Text = "Quitter"
        Button2.UseVisualStyleBackColor = False
        ' 
        ' Form3
        ' 
        AutoScaleMode = AutoScaleMode.Inherit
        BackColor = Color.Teal
        ClientSize = New Size(413, 610)
        Controls.Add(Label20)
        Controls.Add(Label10)
        Controls.Add(Panel1)
        Controls.Add(GroupBox2)
        Controls.Add(Label11)
        Controls.Add(ProgressBar1)
        Controls.Add(Button1)
        Controls.Add(Button2)
        FormBorderStyle = FormBorderStyle.FixedSingle
        ControlBox = False
        MaximizeBox = False
        Name = "Form3"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Eclats"
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel3.ResumeLayout(False)
        Panel3.PerformLayout()
        Panel4.ResumeLayout(False)
        Panel4.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
