<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form0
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form0))
        Button1 = New Button()
        Button2 = New Button()
        Button3 = New Button()
        Button4 = New Button()
        Button5 = New Button()
        Button6 = New Button()
        Button7 = New Button()
        Button8 = New Button()
        Button9 = New Button()
        Button10 = New Button()
        Button11 = New Button()
        Button13 = New Button()
        Button14 = New Button()
        Button15 = New Button()
        Button16 = New Button()
        Label1 = New Label()
        Label2 = New Label()
        Label3 = New Label()
        Label4 = New Label()
        Label20 = New Label()
        Panel1 = New Panel()
        Label6 = New Label()
        Panel3 = New Panel()
        Button17 = New Button()
        Button12 = New Button()
        Label5 = New Label()
        PictureBox1 = New PictureBox()
        Panel1.SuspendLayout()
        Panel3.SuspendLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Button1
        ' 
        Button1.BackColor = Color.Blue
        Button1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Button1.ForeColor = Color.White
        Button1.Location = New Point(3, 109)
        Button1.Name = "Button1"
        Button1.Size = New Size(300, 40)
        Button1.TabIndex = 0
        Button1.Text = "02. Eclatement de la feuille Excel .xlsx [ la colonne d'identifiants pour l'éclatement figure dans une autre feuille ]"
        Button1.TextAlign = ContentAlignment.MiddleLeft
        Button1.UseVisualStyleBackColor = False
        ' 
        ' Button2
        ' 
        Button2.BackColor = Color.SeaGreen
        Button2.ForeColor = Color.White
        Button2.Location = New Point(316, 59)
        Button2.Name = "Button2"
        Button2.Size = New Size(300, 25)
        Button2.TabIndex = 1
        Button2.Text = "11. Sélection simple ou multiple dans un shapefile"
        Button2.TextAlign = ContentAlignment.MiddleLeft
        Button2.UseVisualStyleBackColor = False
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.Black
        Button3.ForeColor = Color.White
        Button3.Location = New Point(258, 485)
        Button3.Name = "Button3"
        Button3.Size = New Size(111, 25)
        Button3.TabIndex = 2
        Button3.Text = "Quitter"
        Button3.UseVisualStyleBackColor = False
        ' 
        ' Button4
        ' 
        Button4.BackColor = Color.Firebrick
        Button4.ForeColor = Color.White
        Button4.Location = New Point(0, 380)
        Button4.Name = "Button4"
        Button4.Size = New Size(300, 25)
        Button4.TabIndex = 48
        Button4.Text = "21. Convertir fichier .gpkg vers Shapefile"
        Button4.TextAlign = ContentAlignment.MiddleLeft
        Button4.UseVisualStyleBackColor = False
        ' 
        ' Button5
        ' 
        Button5.BackColor = Color.SeaGreen
        Button5.ForeColor = Color.White
        Button5.Location = New Point(316, 138)
        Button5.Name = "Button5"
        Button5.Size = New Size(300, 40)
        Button5.TabIndex = 34
        Button5.Text = "13. Recodage des identifiants des éléments d'un shapefile [ caractères autorisés : 0 - 9   a - z   A - Z   _ ]"
        Button5.TextAlign = ContentAlignment.MiddleLeft
        Button5.UseVisualStyleBackColor = False
        ' 
        ' Button6
        ' 
        Button6.BackColor = Color.Blue
        Button6.ForeColor = Color.White
        Button6.Location = New Point(3, 59)
        Button6.Name = "Button6"
        Button6.Size = New Size(300, 40)
        Button6.TabIndex = 35
        Button6.Text = "01. Agrégation des lignes d'une feuille Excel .xlsx [la colonne d'identifiants pour l'agrégation figure dans une autre feuille]"
        Button6.TextAlign = ContentAlignment.MiddleLeft
        Button6.UseVisualStyleBackColor = False
        ' 
        ' Button7
        ' 
        Button7.BackColor = Color.SeaGreen
        Button7.ForeColor = Color.White
        Button7.Location = New Point(316, 185)
        Button7.Name = "Button7"
        Button7.Size = New Size(300, 25)
        Button7.TabIndex = 39
        Button7.Text = "14. Renommer les fichiers d'un shapefile"
        Button7.TextAlign = ContentAlignment.MiddleLeft
        Button7.UseVisualStyleBackColor = False
        ' 
        ' Button8
        ' 
        Button8.BackColor = Color.SeaGreen
        Button8.ForeColor = Color.White
        Button8.Location = New Point(316, 91)
        Button8.Name = "Button8"
        Button8.Size = New Size(300, 40)
        Button8.TabIndex = 40
        Button8.Text = "12. Sélection de surfaces ou de points par intersection de deux shapefiles"
        Button8.TextAlign = ContentAlignment.MiddleLeft
        Button8.UseVisualStyleBackColor = False
        ' 
        ' Button9
        ' 
        Button9.BackColor = Color.Blue
        Button9.ForeColor = Color.White
        Button9.Location = New Point(3, 244)
        Button9.Name = "Button9"
        Button9.Size = New Size(300, 25)
        Button9.TabIndex = 41
        Button9.Text = "05. Convertir fichier .txt ou .csv vers .xlsx (Excel)"
        Button9.TextAlign = ContentAlignment.MiddleLeft
        Button9.UseVisualStyleBackColor = False
        ' 
        ' Button10
        ' 
        Button10.BackColor = Color.Blue
        Button10.ForeColor = Color.White
        Button10.Location = New Point(3, 279)
        Button10.Name = "Button10"
        Button10.Size = New Size(300, 25)
        Button10.TabIndex = 42
        Button10.Text = "06. Convertir fichier dBase .dbf vers .txt ou .xlsx (Excel)"
        Button10.TextAlign = ContentAlignment.MiddleLeft
        Button10.UseVisualStyleBackColor = False
        ' 
        ' Button11
        ' 
        Button11.BackColor = Color.Firebrick
        Button11.ForeColor = Color.White
        Button11.Location = New Point(315, 380)
        Button11.Name = "Button11"
        Button11.Size = New Size(300, 25)
        Button11.TabIndex = 50
        Button11.Text = "22. Convertir shapefiles vers fichier .gpkg"
        Button11.TextAlign = ContentAlignment.MiddleLeft
        Button11.UseVisualStyleBackColor = False
        ' 
        ' Button13
        ' 
        Button13.BackColor = Color.Blue
        Button13.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Button13.ForeColor = Color.White
        Button13.Location = New Point(3, 159)
        Button13.Name = "Button13"
        Button13.Size = New Size(300, 40)
        Button13.TabIndex = 44
        Button13.Text = "03. Eclatement de la feuille Excel .xlsx [ la colonne d'identifiants pour l'éclatement figure dans cette feuille ]"
        Button13.TextAlign = ContentAlignment.MiddleLeft
        Button13.UseVisualStyleBackColor = False
        ' 
        ' Button14
        ' 
        Button14.BackColor = Color.SeaGreen
        Button14.ForeColor = Color.White
        Button14.Location = New Point(316, 217)
        Button14.Name = "Button14"
        Button14.Size = New Size(300, 40)
        Button14.TabIndex = 45
        Button14.Text = "15. Convertir fichier dBase .dbf vers Shapefile [ le fichier .dbf doit contenir des coordonnées de points géographiques ]"
        Button14.TextAlign = ContentAlignment.MiddleLeft
        Button14.UseVisualStyleBackColor = False
        ' 
        ' Button15
        ' 
        Button15.BackColor = Color.Blue
        Button15.ForeColor = Color.White
        Button15.Location = New Point(3, 209)
        Button15.Name = "Button15"
        Button15.Size = New Size(300, 25)
        Button15.TabIndex = 46
        Button15.Text = "04. Typer les colonnes d'une feuille Excel .xlsx"
        Button15.TextAlign = ContentAlignment.MiddleLeft
        Button15.UseVisualStyleBackColor = False
        ' 
        ' Button16
        ' 
        Button16.BackColor = Color.SeaGreen
        Button16.ForeColor = Color.White
        Button16.Location = New Point(315, 264)
        Button16.Name = "Button16"
        Button16.Size = New Size(300, 40)
        Button16.TabIndex = 47
        Button16.Text = "16. Convertir fichier .txt vers Shapefile [ le fichier TXT doit contenir des coordonnées de points géographiques ]"
        Button16.TextAlign = ContentAlignment.MiddleLeft
        Button16.UseVisualStyleBackColor = False
        ' 
        ' Label1
        ' 
        Label1.Font = New Font("Arial", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label1.Location = New Point(32, 4)
        Label1.Name = "Label1"
        Label1.Size = New Size(149, 26)
        Label1.TabIndex = 31
        Label1.Text = "Eclats"
        Label1.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label2
        ' 
        Label2.BackColor = Color.Blue
        Label2.Font = New Font("Arial", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label2.ForeColor = Color.White
        Label2.Location = New Point(3, 30)
        Label2.Name = "Label2"
        Label2.Size = New Size(300, 20)
        Label2.TabIndex = 36
        Label2.Text = " Le résultat est un classeur Excel (.xlsx)"
        Label2.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label3
        ' 
        Label3.BackColor = Color.SeaGreen
        Label3.Font = New Font("Arial", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label3.ForeColor = Color.White
        Label3.Location = New Point(316, 30)
        Label3.Name = "Label3"
        Label3.Size = New Size(295, 20)
        Label3.TabIndex = 37
        Label3.Text = "Le résultat est un shapefile (.shp)"
        Label3.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Label4
        ' 
        Label4.BackColor = Color.CadetBlue
        Label4.Location = New Point(309, 31)
        Label4.Name = "Label4"
        Label4.Size = New Size(2, 315)
        Label4.TabIndex = 38
        ' 
        ' Label20
        ' 
        Label20.BackColor = Color.Azure
        Label20.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label20.ForeColor = Color.Black
        Label20.Location = New Point(184, 4)
        Label20.Name = "Label20"
        Label20.Size = New Size(252, 20)
        Label20.TabIndex = 31
        Label20.Text = "Choisir une fonction..."
        Label20.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Panel1
        ' 
        Panel1.BackColor = Color.Azure
        Panel1.Controls.Add(Label6)
        Panel1.Controls.Add(Panel3)
        Panel1.Controls.Add(PictureBox1)
        Panel1.Controls.Add(Label1)
        Panel1.Controls.Add(Button3)
        Panel1.Location = New Point(1, 1)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(627, 517)
        Panel1.TabIndex = 0
        ' 
        ' Label6
        ' 
        Label6.BackColor = Color.Black
        Label6.Font = New Font("Microsoft Sans Serif", 7.8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label6.ForeColor = Color.White
        Label6.Location = New Point(6, 421)
        Label6.Name = "Label6"
        Label6.Size = New Size(612, 49)
        Label6.TabIndex = 50
        Label6.Text = "Les fonctions GeoPackage fonctionnent seulement à partir de Windows 11"
        Label6.TextAlign = ContentAlignment.MiddleCenter
        Label6.Visible = False
        ' 
        ' Panel3
        ' 
        Panel3.Controls.Add(Button17)
        Panel3.Controls.Add(Button12)
        Panel3.Controls.Add(Button11)
        Panel3.Controls.Add(Label5)
        Panel3.Controls.Add(Button4)
        Panel3.Controls.Add(Button16)
        Panel3.Controls.Add(Button15)
        Panel3.Controls.Add(Button14)
        Panel3.Controls.Add(Button13)
        Panel3.Controls.Add(Button2)
        Panel3.Controls.Add(Button10)
        Panel3.Controls.Add(Button1)
        Panel3.Controls.Add(Button9)
        Panel3.Controls.Add(Label20)
        Panel3.Controls.Add(Button8)
        Panel3.Controls.Add(Button7)
        Panel3.Controls.Add(Button5)
        Panel3.Controls.Add(Label4)
        Panel3.Controls.Add(Button6)
        Panel3.Controls.Add(Label3)
        Panel3.Controls.Add(Label2)
        Panel3.Location = New Point(3, 38)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(620, 440)
        Panel3.TabIndex = 1
        ' 
        ' Button17
        ' 
        Button17.BackColor = Color.SeaGreen
        Button17.ForeColor = Color.White
        Button17.Location = New Point(314, 310)
        Button17.Name = "Button17"
        Button17.Size = New Size(300, 25)
        Button17.TabIndex = 52
        Button17.Text = "17. Changer le système de référence des coordonnées"
        Button17.TextAlign = ContentAlignment.MiddleLeft
        Button17.UseVisualStyleBackColor = False
        ' 
        ' Button12
        ' 
        Button12.BackColor = Color.Firebrick
        Button12.ForeColor = Color.White
        Button12.Location = New Point(315, 410)
        Button12.Name = "Button12"
        Button12.Size = New Size(300, 25)
        Button12.TabIndex = 51
        Button12.Text = "23. Convertir shapefiles vers fichier .geojson"
        Button12.TextAlign = ContentAlignment.MiddleLeft
        Button12.UseVisualStyleBackColor = False
        ' 
        ' Label5
        ' 
        Label5.BackColor = Color.Firebrick
        Label5.Font = New Font("Arial", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label5.ForeColor = Color.White
        Label5.Location = New Point(3, 355)
        Label5.Name = "Label5"
        Label5.Size = New Size(612, 20)
        Label5.TabIndex = 49
        Label5.Text = "GeoPackage | GeoJson"
        Label5.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' PictureBox1
        ' 
        PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), Image)
        PictureBox1.BackgroundImageLayout = ImageLayout.Center
        PictureBox1.InitialImage = Nothing
        PictureBox1.Location = New Point(-1, 0)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(36, 35)
        PictureBox1.TabIndex = 32
        PictureBox1.TabStop = False
        ' 
        ' Form0
        ' 
        AutoScaleMode = AutoScaleMode.Inherit
        BackColor = Color.Teal
        ClientSize = New Size(630, 520)
        ControlBox = False
        Controls.Add(Panel1)
        Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.None
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Name = "Form0"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Eclats"
        Panel1.ResumeLayout(False)
        Panel3.ResumeLayout(False)
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button9 As Button
    Friend WithEvents Button13 As Button
    Friend WithEvents Button14 As Button
    Friend WithEvents Button15 As Button
    Friend WithEvents Button16 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Button11 As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents Button12 As Button
    Friend WithEvents Button17 As Button
End Class
