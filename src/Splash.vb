' Shows the start-up licence window, where the user picks one of seven interface languages, reads
' the licence in that language, and then either accepts it to open Form0 or refuses it to end the
' program. On load the form reads the translation table. On first run it creates the documents
' folder; otherwise it reads the saved language. It then checks the matching radio button, whose
' CheckedChanged handler sets the shared LangueShort suffix, refreshes labels through
' ShapeSelection.RechercheResource, loads the licence RTF and image, and saves the choice with
' EcrireLangue. Clickable pictures select a language, several labels open web pages through
' AfficherURL, and GetWinVersion queries WMI to fill an information label and the shared
' VersionDeWindows.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class Splash
    ''' <summary>
    ''' Full operating system text returned by GetWinVersion, shown in Label9 together with the OS
    ''' platform and the runtime description.
    ''' </summary>
    Public WinProductIden As String
    Public ImagesCartes As String()

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' Accepting hides the splash instead of closing it, so this instance and its fields stay
        ' alive while Form0 takes over.
        Me.Hide()
        Form0.Show()
        Form0.Cursor = Cursors.Arrow

        ' Processes pending window messages so Form0 can paint before this handler returns.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' End stops the whole program at once: form closing events are not raised and no further code
    ''' runs.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        End
    End Sub

    Private Sub Label5_Click(sender As Object, e As EventArgs) Handles Label5.Click
        AfficherURL("http://spreadsheetlight.com/")
    End Sub

    Private Sub Label6_Click(sender As Object, e As EventArgs) Handles Label6.Click
        AfficherURL("https://rennodex.eu/")
    End Sub

    'mise à jour 2024
    Private Sub Label10_Click(sender As Object, e As EventArgs) Handles Label10.Click
        AfficherURL("https://www.drapeaux-shop.com/Pins-de-l-amitie-Gif-Drapeau-Anime.html")
    End Sub

    ''' <summary>
    ''' Each picture only checks its language's radio button, and that button's CheckedChanged
    ''' handler does the actual switching; note that PictureBox8 maps to RadioButton6 and
    ''' PictureBox10 to RadioButton7.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        RadioButton1.Checked = True
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        RadioButton2.Checked = True
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        RadioButton3.Checked = True
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        RadioButton4.Checked = True
    End Sub

    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        RadioButton5.Checked = True
    End Sub

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        RadioButton6.Checked = True
    End Sub

    Private Sub PictureBox10_Click(sender As Object, e As EventArgs) Handles PictureBox10.Click
        RadioButton7.Checked = True
    End Sub

    Private Sub PictureBox27_Click(sender As Object, e As EventArgs) Handles PictureBox27.Click
        AfficherURL("https://rennodex.eu/")
    End Sub

    ''' <summary>
    ''' A language handler does its work only when its button becomes checked and does nothing when
    ''' the button is unchecked, so one click runs one handler body. All seven handlers repeat these
    ''' steps with a different button text, LangueShort suffix, file suffix and stored language
    ''' name.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            Button2.Text = "J'accepte"
            Button3.Text = "Je refuse"

            ' The suffix is stored in the shared LangueShort before the label texts are fetched;
            ' keep that order when adding a language.
            LangueShort = "_A"
            Label3.Text = ShapeSelection.RechercheResource("Z_Date")
            Label8.Text = ShapeSelection.RechercheResource("T0183")
            Label11.Text = ShapeSelection.RechercheResource("T0285")

            ' Chargement fichier licence - nécessite une ligne spécifique
            RichTextBox1.ReadOnly = True
            ' The licence and image paths are built from Application.StartupPath, so the Licences
            ' folder must sit beside the executable; LoadFile replaces the whole content of the
            ' box with the RTF file.
            RichTextBox1.LoadFile(Application.StartupPath & "\Licences\Licence Eclats V2 FR.rtf", RichTextBoxStreamType.RichText)
            RichTextBox1.ReadOnly = True  '20240416

            ' Image.FromFile keeps the jpg file open for as long as the image is in use.
            PictureBox11.Image = Image.FromFile(Application.StartupPath & "/Licences/Eclats2026_FR.jpg")

            ' This name is the one Splash_Load compares against, so it must be spelled exactly as
            ' in that Select Case for the choice to be restored on the next start.
            Call ShapeSelection.EcrireLangue("Français")
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            Button2.Text = "I accept"
            Button3.Text = "I refuse"

            LangueShort = "_B"
            Label3.Text = ShapeSelection.RechercheResource("Z_Date")
            Label8.Text = ShapeSelection.RechercheResource("T0183")
            Label11.Text = ShapeSelection.RechercheResource("T0285")

            ' Chargement fichier licence - nécessite une ligne spécifique
            RichTextBox1.ReadOnly = True
            RichTextBox1.LoadFile(Application.StartupPath & "\Licences\Licence Eclats V2 EN.rtf", RichTextBoxStreamType.RichText)
            RichTextBox1.ReadOnly = True

            PictureBox11.Image = Image.FromFile(Application.StartupPath & "/Licences/Eclats2026_EN.jpg")

            Call ShapeSelection.EcrireLangue("Anglais")
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked Then
            Button2.Text = "Acepto"
            Button3.Text = "Rechazo"

            LangueShort = "_C"
            Label3.Text = ShapeSelection.RechercheResource("Z_Date")
            Label8.Text = ShapeSelection.RechercheResource("T0183")
            Label11.Text = ShapeSelection.RechercheResource("T0285")

            ' Chargement fichier licence - nécessite une ligne spécifique
            RichTextBox1.ReadOnly = True
            RichTextBox1.LoadFile(Application.StartupPath & "\Licences\Licence Eclats V2 SP.rtf", RichTextBoxStreamType.RichText)
            RichTextBox1.ReadOnly = True

            PictureBox11.Image = Image.FromFile(Application.StartupPath & "/Licences/Eclats2026_SP.jpg")

            Call ShapeSelection.EcrireLangue("Espagnol")
        End If
    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged
        If RadioButton4.Checked Then
            Button2.Text = "Aceito"
            Button3.Text = "Recuso"

            LangueShort = "_D"
            Label3.Text = ShapeSelection.RechercheResource("Z_Date")
            Label8.Text = ShapeSelection.RechercheResource("T0183")
            Label11.Text = ShapeSelection.RechercheResource("T0285")

            ' Chargement fichier licence - nécessite une ligne spécifique
            RichTextBox1.ReadOnly = True
            RichTextBox1.LoadFile(Application.StartupPath & "\Licences\Licence Eclats V2 PT.rtf", RichTextBoxStreamType.RichText)
            RichTextBox1.ReadOnly = True

            PictureBox11.Image = Image.FromFile(Application.StartupPath & "/Licences/Eclats2026_PT.jpg")

            Call ShapeSelection.EcrireLangue("Portugais")
        End If
    End Sub

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton5.CheckedChanged
        If RadioButton5.Checked Then
            Button2.Text = "Ich akzeptiere"
            Button3.Text = "Ich lehne ab"

            LangueShort = "_E"
            Label3.Text = ShapeSelection.RechercheResource("Z_Date")
            Label8.Text = ShapeSelection.RechercheResource("T0183")
            Label11.Text = ShapeSelection.RechercheResource("T0285")

            ' Chargement fichier licence - nécessite une ligne spécifique
            RichTextBox1.ReadOnly = True
            RichTextBox1.LoadFile(Application.StartupPath & "\Licences\Licence Eclats V2 DE.rtf", RichTextBoxStreamType.RichText)
            RichTextBox1.ReadOnly = True

            PictureBox11.Image = Image.FromFile(Application.StartupPath & "/Licences/Eclats2026_DE.jpg")

            Call ShapeSelection.EcrireLangue("Allemand")
        End If
    End Sub

    Private Sub RadioButton6_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton6.CheckedChanged
        If RadioButton6.Checked Then
            Button2.Text = "Accetto"
            Button3.Text = "Rifiuto"

            ' Suffixes are not consecutive letters (_E, then _G here and _J for the last
            ' language), so reuse the existing ones as they stand.
            LangueShort = "_G"
            Label3.Text = ShapeSelection.RechercheResource("Z_Date")
            Label8.Text = ShapeSelection.RechercheResource("T0183")
            Label11.Text = ShapeSelection.RechercheResource("T0285")

            ' Chargement fichier licence - nécessite une ligne spécifique
            RichTextBox1.ReadOnly = True
            RichTextBox1.LoadFile(Application.StartupPath & "\Licences\Licence Eclats V2 IT.rtf", RichTextBoxStreamType.RichText)
            RichTextBox1.ReadOnly = True

            PictureBox11.Image = Image.FromFile(Application.StartupPath & "/Licences/Eclats2026_IT.jpg")

            Call ShapeSelection.EcrireLangue("Italien")
        End If
    End Sub

    Private Sub RadioButton7_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton7.CheckedChanged
        If RadioButton7.Checked Then
            Button2.Text = "Accept"
            Button3.Text = "Refuz"

            LangueShort = "_J"
            Label3.Text = ShapeSelection.RechercheResource("Z_Date")
            Label8.Text = ShapeSelection.RechercheResource("T0183")
            Label11.Text = ShapeSelection.RechercheResource("T0285")

            ' Chargement fichier licence - nécessite une ligne spécifique
            RichTextBox1.ReadOnly = True
            RichTextBox1.LoadFile(Application.StartupPath & "\Licences\Licence Eclats V2 RO.rtf", RichTextBoxStreamType.RichText)
            RichTextBox1.ReadOnly = True  '20240416

            PictureBox11.Image = Image.FromFile(Application.StartupPath & "/Licences/Eclats2026_RO.jpg")

            Call ShapeSelection.EcrireLangue("Roumain")
        End If
    End Sub

    Private Sub Splash_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Recherche de la version de Windows en cours -------------------------------------
        WinProductIden = GetWinVersion()
        GetWinVersion()

        ' Version Framework
        Try
            ' Any failure while building this text is ignored, and Label9 then keeps its
            ' design-time text.
            Label9.Text = WinProductIden & " " & My.Computer.Info.OSPlatform & " " & RuntimeInformation.FrameworkDescription.ToString
        Catch
        End Try
        ' ----------------------------------------------------------------------------------

        Dim Langue = "Français" ' Valeur par défaut = Français

        Me.Visible = False

        ' Chargement fichier licence - nécessite une ligne spécifique
        RichTextBox1.ReadOnly = True
        ' The French licence and image are shown before the saved language is known; checking a
        ' radio button below replaces them.
        RichTextBox1.LoadFile(Application.StartupPath & "\Licences\Licence Eclats V2 FR.rtf", RichTextBoxStreamType.RichText)
        RichTextBox1.ReadOnly = True  '20240416

        PictureBox11.Image = Image.FromFile(Application.StartupPath & "/Licences/Eclats2026_FR.jpg")

        RichTextBox1.ReadOnly = True  '20240416

        ' Chargement tableau des traductions
        Call ShapeSelection.LireTraduction()

        ' Vérifie si le répertoire MesDocumentsRennodex existe
        Select Case Directory.Exists(CheminMesDocumentsRennodex)
            ' An existing folder is taken to mean that a language was saved before, so that
            ' language is read back.
            Case True
                Langue = ShapeSelection.LireLangue() ' Met à jour la langue d'après celle contenue dans le fichier langue.txt
            Case False
                ' Crée le répertoire MesDocumentsRennodex
                Directory.CreateDirectory(CheminMesDocumentsRennodex)
                ' On first run the folder is created before the default language is written with
                ' EcrireLangue.
                Langue = "Français" ' Valeur par défaut = Français
                Call ShapeSelection.EcrireLangue(Langue)
        End Select

        ' Checking a button that was not already checked fires its CheckedChanged handler, which
        ' calls RechercheResource; that is why LireTraduction has to run earlier. A value that
        ' matches none of the cases leaves every button in its design-time state.
        Select Case Langue
            Case "Français"
                RadioButton1.Checked = True
            Case "Anglais"
                RadioButton2.Checked = True
            Case "Espagnol"
                RadioButton3.Checked = True
            Case "Portugais"
                RadioButton4.Checked = True
            Case "Allemand"
                RadioButton5.Checked = True
            Case "Italien"
                RadioButton6.Checked = True
            Case "Roumain"
                RadioButton7.Checked = True
        End Select

        'Traduction des éléments texte
        Label3.Text = ShapeSelection.RechercheResource("Z_Date") '20240201
        ' These labels, and Label8 in Splash_Shown, are set again here because no handler runs
        ' when the stored language matches no case or when its button was already checked.
        Label11.Text = ShapeSelection.RechercheResource("T0285") '20240201

        ' Indispensable :
        Application.DoEvents()
    End Sub

    Private Sub Splash_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Label8 is filled only once the form has been shown.
        Label8.Text = ShapeSelection.RechercheResource("T0183") '20230815
        ' With focus on the accept button, pressing Enter accepts at once.
        Button2.Focus()
        ' Indispensable :
        Application.DoEvents()
    End Sub

#Region "Version de Windows"

    ' Lecture des données sur la version de Windows

    Private Function GetWinVersion() As String
        Dim WinVersion = ""
        Dim objWMIService As Object
        Dim ObjWMI As Object
        Dim PosDep As Long

        ' Any WMI failure is swallowed, which leaves WinVersion as an empty string.
        Try
            ' Late-bound COM call, which relies on Option Strict being off. Only the first
            ' Win32_OperatingSystem row is used, giving text shaped like "<Caption> - Version:
            ' <Version>".
            objWMIService = GetObject("winmgmts:\\.\root\cimv2")
            For Each ObjWMI In objWMIService.ExecQuery("Select * from Win32_OperatingSystem")
                WinVersion = ObjWMI.Caption & " - Version: " & ObjWMI.Version
                Exit For
            Next ObjWMI

        Catch
        End Try

        ' ----- Nous testons le nom et la plate forme de Windows ---------------------------------
        VersionDeWindows = WinVersion
        VersionDeWindows = UCase$(VersionDeWindows)

        ' VersionDeWindows keeps a short upper-case tag of ten characters starting at the first
        ' WINDOWS. For example, in "MICROSOFT WINDOWS 11 PRO - VERSION: …" WINDOWS starts at
        ' position 11, so Mid returns "WINDOWS 11". When WINDOWS is absent, including after a
        ' failed query, the tag is empty.
        PosDep = InStr(1, VersionDeWindows, "WINDOWS")
        If PosDep > 0 Then
            VersionDeWindows = Mid$(VersionDeWindows, CInt(PosDep), 10)
        Else
            VersionDeWindows = ""
        End If
        ' The caller receives the full text in its original case, not the shortened tag.
        GetWinVersion = WinVersion
    End Function
#End Region

#Region "Affichage URL"

    ''' <summary>
    ''' Opens an address by passing it to explorer.exe, which hands it to the default browser. Shell
    ''' is called with Wait set to False, so it returns at once.
    ''' </summary>
    Private Sub AfficherURL(URL As String)

        ' The message is built before Shell so it is ready if Shell throws; it is the text
        ' RechercheResource returns for T0033 followed by the address.
        Dim MsgText = ShapeSelection.RechercheResource("T0033") & URL

        'Page d'accueil
        Try
            Shell("explorer.exe " & URL, AppWinStyle.MaximizedFocus, False)
        Catch
            MsgBox(MsgText, MsgBoxStyle.Exclamation, "Eclats")
        End Try
    End Sub

#End Region

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click
        AfficherURL("https://gdal.org/")
    End Sub

End Class
