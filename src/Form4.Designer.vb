<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form4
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
        Panel1 = New Panel()
        Button1 = New Button()
        Label1 = New Label()
        TextBox1 = New TextBox()
        Label2 = New Label()
        TextBox2 = New TextBox()
        Button7 = New Button()
        Label3 = New Label()
        ListBox1 = New ListBox()
        Panel2 = New Panel()
        Button2 = New Button()
        Panel1.SuspendLayout()
        Panel2.SuspendLayout()
        SuspendLayout()
        ' 
        ' Label20
        ' 
        Label20.Font = New Font("Arial", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label20.Location = New Point(10, 5)
        Label20.Name = "Label20"
        Label20.Size = New Size(400, 28)
        Label20.TabIndex = 0
        Label20.Text = "Eclats"
        ' 
        ' Panel1
        ' 
        Panel1.Controls.Add(Button1)
        Panel1.Controls.Add(Label1)
        Panel1.Controls.Add(TextBox1)
        Panel1.Controls.Add(Label2)
        Panel1.Controls.Add(TextBox2)
        Panel1.Controls.Add(Button7)
        Panel1.Controls.Add(Label3)
        Panel1.Controls.Add(ListBox1)
        Panel1.BackColor = Color.Azure
        Panel1.Location = New Point(0, 40)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(420, 380)
        Panel1.TabIndex = 1
        ' 
        ' Button1
        ' 
        Button1.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button1.Location = New Point(10, 10)
        Button1.Name = "Button1"
        Button1.Size = New Size(400, 33)
        Button1.TabIndex = 2
        Button1.Text = "Choisir le shapefile"
        Button1.UseVisualStyleBackColor = False
        ' 
        ' Label1
        ' 
        Label1.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label1.Location = New Point(10, 50)
        Label1.Name = "Label1"
        Label1.Size = New Size(400, 20)
        Label1.TabIndex = 3
        Label1.Text = "Shapefile"
        ' 
        ' TextBox1
        ' 
        TextBox1.ReadOnly = True
        TextBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        TextBox1.Location = New Point(10, 72)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(400, 22)
        TextBox1.TabIndex = 4
        ' 
        ' Label2
        ' 
        Label2.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label2.Location = New Point(10, 105)
        Label2.Name = "Label2"
        Label2.Size = New Size(400, 20)
        Label2.TabIndex = 5
        Label2.Text = "Nouveau nom"
        ' 
        ' TextBox2
        ' 
        TextBox2.Font = New Font("Microsoft Sans Serif", 8.25F)
        TextBox2.Location = New Point(10, 127)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New Size(400, 22)
        TextBox2.TabIndex = 6
        ' 
        ' Button7
        ' 
        Button7.BackColor = Color.FromArgb(CByte(128), CByte(255), CByte(128))
        Button7.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button7.Location = New Point(140, 160)
        Button7.Name = "Button7"
        Button7.Size = New Size(140, 33)
        Button7.TabIndex = 7
        Button7.Text = "Renommer"
        Button7.UseVisualStyleBackColor = False
        ' 
        ' Label3
        ' 
        Label3.Visible = False
        Label3.Font = New Font("Microsoft Sans Serif", 8.25F)
        Label3.Location = New Point(10, 200)
        Label3.Name = "Label3"
        Label3.Size = New Size(400, 20)
        Label3.TabIndex = 8
        Label3.Text = "Fichiers renommés"
        ' 
        ' ListBox1
        ' 
        ListBox1.Visible = False
        ListBox1.Font = New Font("Microsoft Sans Serif", 8.25F)
        ListBox1.FormattingEnabled = True
        ListBox1.Location = New Point(10, 222)
        ListBox1.Name = "ListBox1"
        ListBox1.Size = New Size(400, 150)
        ListBox1.TabIndex = 9
        ' 
        ' Panel2
        ' 
        Panel2.Location = New Point(0, 40)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(420, 380)
        Panel2.TabIndex = 10
        ' 
        ' Button2
        ' 
        Button2.BackColor = Color.Black
        Button2.ForeColor = Color.White
        Button2.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button2.Location = New Point(140, 428)
        Button2.Name = "Button2"
        Button2.Size = New Size(140, 33)
        Button2.TabIndex = 11
        Button2.Text = "Quitter"
        Button2.UseVisualStyleBackColor = False
        ' 
        ' Form4
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.Teal
        ClientSize = New Size(420, 470)
        Controls.Add(Label20)
        Controls.Add(Panel1)
        Controls.Add(Panel2)
        Controls.Add(Button2)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        Name = "Form4"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Eclats"
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
