Imports System.IO
Imports System.Environment
Imports System.Math
Imports System.Security.Cryptography
Imports System.Drawing.Imaging

Public Class Form9
    Private Sub Form9_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Ce formulaire est le 9ème de la série
        'Il permet de changer le système de référence des coordonnées
        'Le processus utilisé est Ogr2Ogr de la collection GDAL :
        ' https://www.gdal.org/download.html
        '(Il s'agit d'une version complète et binaire séparée GDAL_Ecl)


        'Mise en forme de la page
        Panel2.Hide()
        ' Lets the form repaint with Panel2 hidden before ogr2ogr is called and blocks the thread.
        Application.DoEvents()

        'Récupération de la version de Ogr2Ogr
        Dim Commande As String
        Try
            Commande = "ogr2ogr --version"
            Dim ProcessusVersion = New Process
            With ProcessusVersion
                .StartInfo.FileName = Application.StartupPath + "\GDAL\bin\ogr2ogr.exe"
                .StartInfo.UseShellExecute = False
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = Commande
                .StartInfo.RedirectStandardOutput = True
                .Start()
                ' ReadToEnd returns only when ogr2ogr closes its output. Reading before
                ' WaitForExit keeps a full pipe from blocking both processes.
                Label1.Text = "Version : " + .StandardOutput.ReadToEnd()
                .WaitForExit()
                .Close()
            End With
        Catch
            Label1.Text = "Version inconnue"
        End Try

        'Chargement de la liste des codes EPSG
        Dim SRef As String
        Dim sr_EPSG As New StreamReader(Application.StartupPath + "\EPSG\Liste_EPSG.txt")
        Using sr_EPSG
            SRef = ""
            While sr_EPSG.EndOfStream <> True
                SRef = sr_EPSG.ReadLine
                ComboBox1.Items.Add(SRef)
                ComboBox2.Items.Add(SRef)
            End While
        End Using
        ' These are set as Text rather than selected, so they apply even if absent from
        ' Liste_EPSG.txt. They must keep the "code (" form that Button1_Click cuts on.
        ComboBox1.Text = "2154 (Lambert-93 France mainland)"
        ComboBox2.Text = "4326 (WGS 84 World Geodetic System 1984)"


        'Travail multilingue
        Label2.Text = RechercheResource("T0292")
        Label3.Text = RechercheResource("T0293")
        Label4.Text = RechercheResource("T0294")
        Label5.Text = RechercheResource("T0299")

        '*******************************************************************************

        Label20.Text = "Eclats  " + Splash.Label1.Text
        Button1.Text = RechercheResource("T0235")
        Button2.Text = RechercheResource("T0013")
        Label9.Text = TraitementEnCours
        ' Label9 is AutoSize, so its width already matches the new text, and this aligns it to the
        ' right edge of Panel1.
        Label9.Left = Panel1.Width - Label9.Width

        '*******************************************************************************

        Dim Langue As String
        Try
            Langue = "Français"

            ' On first run the settings folder is created and French is stored as the language.
            Select Case Directory.Exists(CheminMesDocumentsRennodex)
                Case True
                    Langue = LireLangue()
                Case False
                    Directory.CreateDirectory(CheminMesDocumentsRennodex)
                    Langue = "Français"
                    EcrireLangue(Langue)
            End Select

            ' Any other stored language loads no licence, and RichTextBox1 stays empty.
            Select Case Langue
                Case "Français"
                    RichTextBox1.LoadFile(Application.StartupPath + "\GDAL\Licences\ogr2ogr Licence_fr.rtf", RichTextBoxStreamType.RichText)
                Case "Anglais"
                    RichTextBox1.LoadFile(Application.StartupPath + ("\GDAL\Licences") + ("\ogr2ogr Licence_en.rtf"), RichTextBoxStreamType.RichText)
                Case "Espagnol"
                    RichTextBox1.LoadFile(Application.StartupPath + ("\GDAL\Licences") + ("\ogr2ogr Licence_es.rtf"), RichTextBoxStreamType.RichText)
                Case "Portugais"
                    RichTextBox1.LoadFile(Application.StartupPath + "\GDAL\Licences\ogr2ogr Licence_pt.rtf", RichTextBoxStreamType.RichText)
                Case "Allemand"
                    RichTextBox1.LoadFile(Application.StartupPath + "\GDAL\Licences\ogr2ogr Licence_de.rtf", RichTextBoxStreamType.RichText)
                Case "Italien"
                    RichTextBox1.LoadFile(Application.StartupPath + "\GDAL\Licences\ogr2ogr Licence_it.rtf", RichTextBoxStreamType.RichText)
                Case "Roumain"
                    RichTextBox1.LoadFile(Application.StartupPath + "\GDAL\Licences\ogr2ogr Licence_ro.rtf", RichTextBoxStreamType.RichText)
            End Select

            'Fin de mise en forme de la page
            Panel2.Show()
            Application.DoEvents()

        Catch ex As Exception
            ' Any failure while loading the settings or licence closes this form and returns to
            ' Form0.
            MsgBox(ex.Message)
            Me.Hide()
            Me.Dispose()
            Application.DoEvents()

            Form0.Show()
            Application.DoEvents()
        End Try


    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'On prépare la page
        Button1.Hide()
        Button2.Hide()
        Panel2.Hide()
        ' Repaints with the buttons hidden before the folder dialog and the conversions block the
        ' form.
        Application.DoEvents()


        'On liste les fichiers .SHP dans le répertoire de travail
        'On va trouver un nombre à désigner

        'On cherche un répertoire multishape sur le disque
        'Problème de choix d'un répertoire sous Windows7
        Dim Repertoire As String = ""
        With New FolderBrowserDialog
            .ShowNewFolderButton = False
            .RootFolder = System.Environment.SpecialFolder.Desktop
            .Description = RechercheResource("T0295")
            ' Cancelling the folder choice returns to Form0 without converting anything.
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Repertoire = .SelectedPath
            Else
                MsgBox(RechercheResource("T0240") & vbCrLf & vbCrLf & RechercheResource("T0063"), MsgBoxStyle.Critical, "Eclats")
                Me.Hide()
                Me.Dispose()
                Application.DoEvents()
                Form0.Show()
                Application.DoEvents()

                Exit Sub
            End If
        End With

        'On cree le répertoire d'accueil des fichiers obtenus
        Dim NbreShapeAvant As Long = 0
        Dim FichierShape As String
        Dim NomFichier As String
        Dim NomShapeAvant As String
        Dim NomShapeApres As String

        'On prépare les instructions de conversion avec ogr2ogr
        Dim OptionConv As String = ""
        Dim ShapeReference As String = UCase(ComboBox2.Text)
        Dim pos As Long = InStr(1, ShapeReference, "(")
        If pos > 0 Then
            'on ne retient que le code EPSG à partir de la chaine de caractères EPSG proposée
            'on raccourcit la chaine de caractères au nombre de lettres nécessaires
            ShapeReference = Mid(ShapeReference, 1, pos - 1)
        End If

        Dim RepertoireSortie As String = Repertoire + "\EPSG_" + ShapeReference
        ' Trim removes that trailing space, e.g. "C:\Cartes\EPSG_4326 " becomes
        ' "C:\Cartes\EPSG_4326", so the folder name ends with the code.
        RepertoireSortie = Trim(RepertoireSortie)

        Try
            ' Deleting earlier output keeps old files out of the count made after conversion. A
            ' folder that does not exist yet is no error; one that cannot be emptied or made stops
            ' the run.
            If Directory.Exists(RepertoireSortie) Then Directory.Delete(RepertoireSortie, True)
            Directory.CreateDirectory(RepertoireSortie)
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf & vbCrLf & RechercheResource("T0063"), MsgBoxStyle.Critical, "Eclats")
            ' Back to Form0 as the quit button does.
            Button2_Click(sender, e)
            Exit Sub
        End Try


        ' GetFiles does not recurse, so the EPSG_ subfolder created inside Repertoire is not read
        ' back as input.
        Dim ListeFichierShape As String() = Directory.GetFiles(Repertoire)
        For Each FichierShape In ListeFichierShape
            NomFichier = FichierShape.ToString
            ' The extension is compared in upper case, so ".shp" and ".SHP" both match. Only the
            ' .shp file is passed to ogr2ogr.
            If UCase(Path.GetExtension(NomFichier)) = ".SHP" Then
                'on a trouvé un fichier Shape
                NbreShapeAvant = NbreShapeAvant + 1
                NomShapeAvant = Path.GetFileNameWithoutExtension(NomFichier)
                NomShapeApres = RepertoireSortie + "\" + NomShapeAvant + ".shp"

                OptionConv = " -f ""ESRI Shapefile"" "

                'on crée la chaine du code EPSG pour le fichier de départ
                ShapeReference = UCase(ComboBox1.Text)
                pos = InStr(1, ShapeReference, "(")
                If pos > 0 Then
                    'on ne retient que le code EPSG à partir de la chaine de caractères EPSG proposée
                    'on raccourcit la chaine de caractères au nombre de lettres nécessaires
                    ShapeReference = Mid(ShapeReference, 1, pos - 1)
                End If
                ' The trailing space separates this option from the next one appended.
                OptionConv = OptionConv + "-s_srs EPSG:" + ShapeReference + " "

                'on crée la chaine du code EPSG du fichier d'arrivée
                ShapeReference = UCase(ComboBox2.Text)
                pos = InStr(1, ShapeReference, "(")
                If pos > 0 Then
                    'on ne retient que le code EPSG à partir de la chaine de caractères EPSG proposée
                    'on raccourcit la chaine de caractères au nombre de lettres nécessaires
                    ShapeReference = Mid(ShapeReference, 1, pos - 1)
                End If

                OptionConv = OptionConv + "-t_srs EPSG:" + ShapeReference + " "
                ' ogr2ogr takes the destination before the source, so NomShapeApres must stay
                ' ahead of NomFichier. The TextBox1 text is appended directly after this, so any
                ' extra options are typed by the user with their own leading space.
                OptionConv = OptionConv + """" + NomShapeApres + """" + " " + """" + NomFichier + """"

                'on complète les options de conversion par les informations du TextBox1 pour finir la ligne de commande
                OptionConv = OptionConv + TextBox1.Text

                Dim Ogr2Ogr As New Process
                Try
                    With Ogr2Ogr
                        .StartInfo.FileName = Application.StartupPath + "\GDAL\bin\ogr2ogr.exe"
                        .StartInfo.UseShellExecute = False
                        .StartInfo.CreateNoWindow = True
                        .StartInfo.Arguments = OptionConv
                        .Start()
                        ' Files are converted one at a time. The exit code is not read, so a
                        ' failed conversion shows up only as a missing file in the count below.
                        .WaitForExit()
                        .Close()
                    End With
                Catch ex As Exception
                    MsgBox(ex.Message + vbCrLf & vbCrLf & RechercheResource("T0063"), MsgBoxStyle.Critical, "Eclats")
                    'Mise en forme de la page
                    Me.Hide()
                    Me.Dispose()
                    Application.DoEvents()

                    Form0.Show()
                    Application.DoEvents()
                    Exit Sub
                End Try
            End If
        Next

        Dim NbreShapeApres As Long = 0
        Dim ListeFichierShapeSortie As String() = Directory.GetFiles(RepertoireSortie)
        For Each FichierShape In ListeFichierShapeSortie
            NomFichier = FichierShape.ToString
            If UCase(Path.GetExtension(NomFichier)) = ".SHP" Then
                'on a trouvé un fichier Shape
                NbreShapeApres = NbreShapeApres + 1
            End If
        Next

        'on a fini de convertir des fichiers SHP et on réalise le contrôle des résultats obtenus

        Dim diff As Long = NbreShapeApres - NbreShapeAvant

        Select Case diff
            ' Every file found has a converted counterpart, including the case where no .shp file
            ' was found.
            Case 0
                'on n'a pas trouvé de fichier SHP et on affiche un message à l'utilisateur
                ShapeReference = RechercheResource("T0241") + vbCrLf + vbCrLf
                ShapeReference = ShapeReference + CStr(NbreShapeApres) + " " + RechercheResource("T0296") + " : " + vbCrLf + RepertoireSortie
                MsgBox(ShapeReference, MsgBoxStyle.Information, "Eclats")

            Case Is < 0
                'qu'est-ce qui ne va pas?
                ShapeReference = RechercheResource("T0241") + vbCrLf + vbCrLf
                ShapeReference = ShapeReference + CStr(Abs(diff)) + " " + RechercheResource("T0297") + " : " + vbCrLf + Repertoire + vbCrLf + vbCrLf
                ShapeReference = ShapeReference + RechercheResource("T0298") + " : " + RepertoireSortie
                MsgBox(ShapeReference, MsgBoxStyle.Exclamation, "Eclats")

        End Select

        'Mise en forme de la page
        Me.Hide()
        Me.Dispose()
        Application.DoEvents()

        Form0.Show()
        Application.DoEvents()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        'Mise en forme de la page
        Me.Hide()
        Me.Dispose()
        Application.DoEvents()

        Form0.Show()
        Application.DoEvents()
    End Sub
End Class
