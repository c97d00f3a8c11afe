<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form9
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form9))
        Button1 = New Button()
        Button2 = New Button()
        Label20 = New Label()
        Panel1 = New Panel()
        Label5 = New Label()
        TextBox2 = New TextBox()
        Panel2 = New Panel()
        TextBox1 = New TextBox()
        Label4 = New Label()
        ComboBox1 = New ComboBox()
        ComboBox2 = New ComboBox()
        Label3 = New Label()
        Label2 = New Label()
        Label1 = New Label()
        Label9 = New Label()
        RichTextBox1 = New RichTextBox()
        PictureBox1 = New PictureBox()
        Panel1.SuspendLayout()
        Panel2.SuspendLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Button1
        ' 
        Button1.BackColor = Color.FromArgb(CByte(128), CByte(255), CByte(128))
        Button1.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button1.Location = New Point(162, 556)
        Button1.Margin = New Padding(3, 4, 3, 4)
        Button1.Name = "Button1"
        Button1.Size = New Size(127, 33)
        Button1.TabIndex = 73
        Button1.Text = "Convertir"
        Button1.UseVisualStyleBackColor = False
        ' 
        ' Button2
        ' 
        Button2.BackColor = Color.Black
        Button2.Font = New Font("Microsoft Sans Serif", 8.25F)
        Button2.ForeColor = Color.White
        Button2.Location = New Point(407, 556)
        Button2.Margin = New Padding(3, 4, 3, 4)
        Button2.Name = "Button2"
        Button2.Size = New Size(127, 33)
        Button2.TabIndex = 72
        Button2.Text = "Quitter"
        Button2.UseVisualStyleBackColor = False
        ' 
        ' Label20
        ' 
        Label20.Font = New Font("Arial", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label20.Location = New Point(37, 4)
        Label20.Name = "Label20"
        Label20.Size = New Size(175, 35)
        Label20.TabIndex = 53
        Label20.Text = "Eclats"
        Label20.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Panel1
        ' 
        Panel1.BackColor = Color.Azure
        Panel1.Controls.Add(Label5)
        Panel1.Controls.Add(TextBox2)
        Panel1.Controls.Add(Panel2)
        Panel1.Controls.Add(Label1)
        Panel1.Controls.Add(Label9)
        Panel1.Controls.Add(Button1)
        Panel1.Controls.Add(Button2)
        Panel1.Controls.Add(RichTextBox1)
        Panel1.Controls.Add(PictureBox1)
        Panel1.Controls.Add(Label20)
        Panel1.Location = New Point(2, 1)
        Panel1.Margin = New Padding(3, 4, 3, 4)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(696, 597)
        Panel1.TabIndex = 29
        Panel1.Visible = False
        ' 
        ' Label5
        ' 
        Label5.Font = New Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label5.ForeColor = Color.Red
        Label5.Location = New Point(4, 411)
        Label5.Name = "Label5"
        Label5.Size = New Size(689, 40)
        Label5.TabIndex = 83
        Label5.Text = "(*) Vous pouvez écrire d'autres codes EPSG que ceux proposés dans la zone de texte des deux combobox; on trouve la liste de ces très nombreux codes EPSG à l'adresse web suivante :"
        ' 
        ' TextBox2
        ' 
        TextBox2.BackColor = Color.Azure
        TextBox2.BorderStyle = BorderStyle.None
        TextBox2.Font = New Font("Arial", 10.8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TextBox2.ForeColor = Color.Red
        TextBox2.Location = New Point(205, 448)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New Size(286, 21)
        TextBox2.TabIndex = 85
        TextBox2.Text = "https://spatialreference.org/ref/epsg/"
        ' 
        ' Panel2
        ' 
        Panel2.Controls.Add(TextBox1)
        Panel2.Controls.Add(Label4)
        Panel2.Controls.Add(ComboBox1)
        Panel2.Controls.Add(ComboBox2)
        Panel2.Controls.Add(Label3)
        Panel2.Controls.Add(Label2)
        Panel2.Location = New Point(0, 238)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(697, 159)
        Panel2.TabIndex = 83
        ' 
        ' TextBox1
        ' 
        TextBox1.BorderStyle = BorderStyle.FixedSingle
        TextBox1.Location = New Point(4, 112)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(690, 27)
        TextBox1.TabIndex = 81
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Font = New Font("Arial Narrow", 7.8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label4.Location = New Point(4, 90)
        Label4.Name = "Label4"
        Label4.Size = New Size(252, 16)
        Label4.TabIndex = 82
        Label4.Text = "Complément d'instruction pour ogr2ogr si nécessaire"
        ' 
        ' ComboBox1
        ' 
        ComboBox1.Font = New Font("Arial", 7.8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ComboBox1.FormattingEnabled = True
        ComboBox1.Location = New Point(4, 33)
        ComboBox1.Name = "ComboBox1"
        ComboBox1.Size = New Size(340, 24)
        ComboBox1.TabIndex = 77
        ' 
        ' ComboBox2
        ' 
        ComboBox2.Font = New Font("Arial", 7.8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ComboBox2.FormattingEnabled = True
        ComboBox2.Location = New Point(354, 33)
        ComboBox2.Name = "ComboBox2"
        ComboBox2.Size = New Size(340, 24)
        ComboBox2.TabIndex = 78
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Font = New Font("Arial Narrow", 7.8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label3.Location = New Point(354, 10)
        Label3.Name = "Label3"
        Label3.Size = New Size(240, 16)
        Label3.TabIndex = 80
        Label3.Text = "Nouveau système de référence des coordonnées"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Font = New Font("Arial Narrow", 7.8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label2.Location = New Point(4, 10)
        Label2.Name = "Label2"
        Label2.Size = New Size(225, 16)
        Label2.TabIndex = 79
        Label2.Text = "Système de référence des coordonnées actuel"
        ' 
        ' Label1
        ' 
        Label1.BackColor = Color.SeaGreen
        Label1.ForeColor = Color.White
        Label1.Location = New Point(0, 205)
        Label1.Name = "Label1"
        Label1.Size = New Size(697, 20)
        Label1.TabIndex = 76
        Label1.Text = "Label1"
        Label1.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.BackColor = Color.SeaGreen
        Label9.Font = New Font("Arial Narrow", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label9.ForeColor = Color.White
        Label9.Location = New Point(212, 1)
        Label9.Name = "Label9"
        Label9.Size = New Size(393, 23)
        Label9.TabIndex = 75
        Label9.Text = "17. Changer le système de référence des coordonnées"
        Label9.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' RichTextBox1
        ' 
        RichTextBox1.BackColor = Color.White
        RichTextBox1.BorderStyle = BorderStyle.FixedSingle
        RichTextBox1.Font = New Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RichTextBox1.ForeColor = Color.Black
        RichTextBox1.Location = New Point(0, 44)
        RichTextBox1.Margin = New Padding(3, 4, 3, 4)
        RichTextBox1.Name = "RichTextBox1"
        RichTextBox1.ReadOnly = True
        RichTextBox1.ScrollBars = RichTextBoxScrollBars.Vertical
        RichTextBox1.Size = New Size(693, 152)
        RichTextBox1.TabIndex = 71
        RichTextBox1.Text = ""
        ' 
        ' PictureBox1
        ' 
        PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), Image)
        PictureBox1.BackgroundImageLayout = ImageLayout.Center
        PictureBox1.InitialImage = Nothing
        PictureBox1.Location = New Point(2, 1)
        PictureBox1.Margin = New Padding(3, 4, 3, 4)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(35, 40)
        PictureBox1.TabIndex = 54
        PictureBox1.TabStop = False
        ' 
        ' Form9
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.Teal
        ClientSize = New Size(700, 600)
        Controls.Add(Panel1)
        ForeColor = Color.Black
        FormBorderStyle = FormBorderStyle.None
        Margin = New Padding(3, 4, 3, 4)
        Name = "Form9"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Form2"
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label5 As Label
End Class
