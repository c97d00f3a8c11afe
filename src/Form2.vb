' Shows the version of the bundled GDAL ogr2ogr tool, a two-line title and a licence text in the
' saved language, then uses ogr2ogr to convert the files of a folder the user picks. Button1
' follows one of two paths chosen by the shared value TypeConversionGPKG: GeoPackage and GeoJSON
' files become shapefiles, or the folder's shapefiles become one GeoPackage or a set of GeoJSON
' files. Each conversion runs ogr2ogr.exe from the application's GDAL\bin folder as a hidden child
' process and waits for it to finish. Success is judged by whether the expected output exists
' afterwards. Finishing, cancelling and most errors dispose this form and show Form0, but a
' missing GeoPackage or GeoJSON output ends the whole application.
Imports System.IO
Imports System.Threading

Public Class Form2
    ''' <summary>
    ''' Fills the labels, button captions and licence box before the form is shown. A failure while
    ''' reading the language or loading the licence closes this form and returns to Form0.
    ''' </summary>
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Arg As String
        Dim TitreDeuxLignes As String
        Dim PositionCoupure As Long
        Dim Lang As String
        Try
            ' The whole Arg string is passed as arguments to ogr2ogr.exe, and whatever the tool
            ' prints becomes the version label. Any exception, such as a missing executable, shows
            ' the fallback text instead.
            Arg = "ogr2ogr --version"
            Dim ProcessusVersion As New Process
            TitreDeuxLignes = ""

            ProcessusVersion.StartInfo.FileName = Application.StartupPath & "\GDAL\bin\ogr2ogr.exe"
            ProcessusVersion.StartInfo.UseShellExecute = False
            ProcessusVersion.StartInfo.CreateNoWindow = True
            ProcessusVersion.StartInfo.Arguments = Arg
            ProcessusVersion.StartInfo.RedirectStandardOutput = True
            ProcessusVersion.Start()
            ' Standard output is read to the end before WaitForExit, so the child process can
            ' never block on a full output pipe while this form waits for it to exit.
            Label1.Text = "Version : " & ProcessusVersion.StandardOutput.ReadToEnd
            ProcessusVersion.WaitForExit()
            ProcessusVersion.Close()
            ProcessusVersion = Nothing
        Catch
            Label1.Text = "Version inconnue"
        End Try

        Label20.Text = "Eclats  " & Splash.Label1.Text

        Button1.Text = RechercheResource("T0235")
        Button2.Text = RechercheResource("T0013")

        ' Finds the first space at or after the middle of TraitementEnCours and breaks the title
        ' there. For "Conversion des fichiers" (23 characters), CInt(11.5) rounds to 12, the next
        ' space is at 15, and PositionCoupure is 14.
        PositionCoupure = InStr(CInt(Len(TraitementEnCours) / 2), TraitementEnCours, " ") - 1
        ' Continuing the example, the first line is "Conversion des" and the second is "
        ' fichiers", which keeps its leading space because Mid starts at the space itself.
        TitreDeuxLignes = Mid(TraitementEnCours, 1, PositionCoupure) & vbNewLine & Mid(TraitementEnCours, PositionCoupure + 1)
        Label9.Text = TitreDeuxLignes
        ' Moves the label so that its right edge lines up with the width of Panel1.
        Label9.Left = Panel1.Width - Label9.Width
        Application.DoEvents()

        Try
            Lang = "Français"
            ' When the settings folder is missing, it is created and French is saved as the
            ' language, so later runs find it with LireLangue.
            Select Case Directory.Exists(CheminMesDocumentsRennodex)
                Case True ' Le répertoire existe
                    Lang = LireLangue()
                Case False ' Le répertoire n'existe pas et doit être créé
                    Directory.CreateDirectory(CheminMesDocumentsRennodex)
                    Lang = "Français"
                    EcrireLangue(Lang)
            End Select
            ' Each known language name loads its own RTF licence file. An unrecognised name
            ' matches no case and leaves the box empty.
            Select Case Lang
                Case "Français"
                    RichTextBox1.LoadFile(Application.StartupPath & "\GDAL\Licences\ogr2ogr Licence_fr.rtf", RichTextBoxStreamType.RichText)
                Case "Anglais"
                    RichTextBox1.LoadFile(Application.StartupPath & "\GDAL\Licences" & "\ogr2ogr Licence_en.rtf", RichTextBoxStreamType.RichText)
                Case "Espagnol"
                    RichTextBox1.LoadFile(Application.StartupPath & "\GDAL\Licences" & "\ogr2ogr Licence_es.rtf", RichTextBoxStreamType.RichText)
                Case "Portugais"
                    RichTextBox1.LoadFile(Application.StartupPath & "\GDAL\Licences" & "\ogr2ogr Licence_pt.rtf", RichTextBoxStreamType.RichText)
                Case "Allemand"
                    RichTextBox1.LoadFile(Application.StartupPath & "\GDAL\Licences" & "\ogr2ogr Licence_de.rtf", RichTextBoxStreamType.RichText)
                Case "Italien"
                    RichTextBox1.LoadFile(Application.StartupPath & "\GDAL\Licences" & "\ogr2ogr Licence_it.rtf", RichTextBoxStreamType.RichText)
                Case "Roumain"
                    RichTextBox1.LoadFile(Application.StartupPath & "\GDAL\Licences" & "\ogr2ogr Licence_ro.rtf", RichTextBoxStreamType.RichText)
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal)
            Me.Hide()
            Me.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()
        End Try

    End Sub
    ''' <summary>
    ''' TypeConversionGPKG selects the path. The two shapefile modes jump to label 100, and any
    ''' other value converts GeoPackage and GeoJSON files to shapefiles. Every path that does not
    ''' exit early ends at label 150.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Ext As String
        Dim NbFichiersCrees As Long
        Dim DossierChoisi As String
        Dim Folder, Folder0 As Windows.Forms.FolderBrowserDialog
        Dim CheminNomNouveauFichier As String
        Dim NomTotalFileIn As String
        Dim NomFileIn As String
        Dim DossierFileOut As String
        Dim NomFullFileOut As String
        Dim ChainePourArgs As String
        Dim TestExistDirectory As Boolean
        Dim FichiersDossier As String()
        Dim i As Integer
        Dim ProcessusVersShp As Process
        Dim CheminNomNouveauFichierGpkg, CheminNomNouveauFichierGeoJson, ChPourArgs As String
        Dim DossierGeoJson As String
        Dim CheminSHP As String

        ' Both buttons are hidden at once, so a second click cannot start another run while this
        ' one is working.
        Button1.Hide()
        Button2.Hide()
        If TypeConversionGPKG = "ShapefilesVersGpkg" Or TypeConversionGPKG = "ShapefilesVersGeoJson" Then
            GoTo 100
        End If
        DossierChoisi = ""
        Folder = New Windows.Forms.FolderBrowserDialog
        With Folder
            .ShowNewFolderButton = False
            .RootFolder = System.Environment.SpecialFolder.Desktop
            .Description = RechercheResource("T0236")
        End With
        ' Cancelling the folder dialog shows a message and returns to Form0 without converting
        ' anything.
        If Folder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            DossierChoisi = Folder.SelectedPath
        Else
            MsgBox(RechercheResource("T0240") & vbNewLine & vbNewLine & RechercheResource("T0063"), MsgBoxStyle.Critical, "Eclats")
            Me.Hide()
            Me.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()
            Exit Sub
        End If
        TestExistDirectory = False
        NbFichiersCrees = 0
        ChainePourArgs = ""
        CheminNomNouveauFichier = ""
        Ext = ""
        ' Only files directly in the chosen folder are listed; subfolders are not searched.
        FichiersDossier = IO.Directory.GetFiles(DossierChoisi)
        For i = 0 To FichiersDossier.Length - 1
            NomTotalFileIn = FichiersDossier(i).ToString
            ' UCase makes the extension test case-insensitive, so ".gpkg" and ".GeoJSON" both
            ' count. Every other file is skipped.
            If UCase(Path.GetExtension(NomTotalFileIn)) <> ".GPKG" And UCase(Path.GetExtension(NomTotalFileIn)) <> ".GEOJSON" Then
                Continue For
            End If
            Ext = Path.GetExtension(NomTotalFileIn)
            NomFileIn = Path.GetFileNameWithoutExtension(NomTotalFileIn)
            ' A GeoPackage gets its own output folder next to it, named after the file. For
            ' example, roads.gpkg gives roadsExport_Shapefiles.
            DossierFileOut = Path.GetDirectoryName(NomTotalFileIn) & "\" & NomFileIn & "Export_Shapefiles"
            ' Every GeoJSON file writes into one shared Export_Shapefiles folder. For example,
            ' a.geojson gives Export_Shapefiles\a.shp.
            NomFullFileOut = Path.GetDirectoryName(NomTotalFileIn) & "\Export_Shapefiles\" & NomFileIn & ".shp"

            Select Case UCase(Ext)
                Case ".GPKG"
                    Try
                        ' An old output folder is removed before converting. Errors, such as the
                        ' folder not existing, are ignored.
                        Directory.Delete(DossierFileOut, True)
                    Catch
                    End Try
                    ChainePourArgs = " -f " & Chr(34) & "ESRI Shapefile" & Chr(34) & " " & Chr(34) & DossierFileOut & Chr(34) & " " & Chr(34) & NomTotalFileIn & Chr(34)
                Case ".GEOJSON"
                    CheminSHP = Path.GetDirectoryName(NomFullFileOut)
                    Try
                        If (Directory.Exists(CheminSHP)) Then
                            ' TestExistDirectory is set after the first GeoJSON file, so the
                            ' shared folder is cleared only once per run. With a.geojson and
                            ' b.geojson, the first clears and recreates Export_Shapefiles, and the
                            ' second keeps a.shp and adds b.shp.
                            If TestExistDirectory = False Then
                                Directory.Delete(Path.GetDirectoryName(NomFullFileOut), True)
                            End If
                        End If
                        TestExistDirectory = True
                        ' This one-second pause runs for every GeoJSON file, whether or not a
                        ' folder was deleted.
                        Thread.Sleep(1000)
                        If Not Directory.Exists(CheminSHP) Then
                            Directory.CreateDirectory(Path.GetDirectoryName(NomFullFileOut))
                        End If

                    Catch
                    End Try
                    ' Each argument is wrapped in Chr(34) quotes, so paths that contain spaces
                    ' reach ogr2ogr as a single argument.
                    ChainePourArgs = " -f " & Chr(34) & "ESRI Shapefile" & Chr(34) & " " & Chr(34) & NomFullFileOut & Chr(34) & " " & Chr(34) & NomTotalFileIn & Chr(34)
            End Select

            ProcessusVersShp = New Process
            Try
                With ProcessusVersShp
                    .StartInfo.FileName = Application.StartupPath & "\GDAL\bin\ogr2ogr.exe"
                    .StartInfo.UseShellExecute = False
                    .StartInfo.CreateNoWindow = True
                    .StartInfo.Arguments = ChainePourArgs
                    .Start()
                    .WaitForExit()
                    .Close()

                    ' The exit code is not read. A file counts as converted only if the folder
                    ' (for GeoPackage) or the .shp file (for GeoJSON) exists after ogr2ogr exits,
                    ' and each success adds its path to the summary list.
                    Select Case UCase(Ext)
                        Case ".GPKG"
                            If Directory.Exists(DossierFileOut) Then
                                NbFichiersCrees += 1
                                CheminNomNouveauFichier += DossierFileOut & vbNewLine
                            End If
                        Case ".GEOJSON"
                            If File.Exists(NomFullFileOut) Then
                                NbFichiersCrees += 1
                                CheminNomNouveauFichier += NomFullFileOut & vbNewLine
                            End If

                    End Select
                End With
            Catch ex As Exception
                ' A failure to start or run ogr2ogr stops the loop. The cleanup done at label 150
                ' is repeated here because Exit Sub skips it.
                MsgBox(ex.Message & vbNewLine & vbNewLine & RechercheResource("T0063"), MsgBoxStyle.Critical, "Eclats")
                Me.Hide()
                Me.Dispose()
                Application.DoEvents()
                Form0.Show()
                Application.DoEvents()
                Exit Sub
            End Try
        Next
        ' NbFichiersCrees counts only outputs that were found on disk, so zero means nothing was produced, even
        ' if GeoJSON or GeoPackage files were present.
        If NbFichiersCrees = 0 Then
            MsgBox(RechercheResource("T0241") & vbNewLine & vbNewLine & RechercheResource("T0242") & vbNewLine & vbNewLine & RechercheResource("T0283") & vbNewLine & vbNewLine & RechercheResource("T0284"), MsgBoxStyle.Exclamation, "Eclats")
            GoTo 150
        End If
        ' Ext still holds the extension of the last GeoPackage or GeoJSON file scanned, and that
        ' value selects the summary text.
        Select Case UCase(Ext)
            ' With both kinds of file in the folder, only the last one scanned decides which count
            ' text is shown, although the count includes both kinds.
            Case ".GPKG"
                MsgBox(RechercheResource("T0237") & vbNewLine & vbNewLine & RechercheResource("T0238") & NbFichiersCrees.ToString & vbNewLine & CheminNomNouveauFichier, MsgBoxStyle.Information, "Eclats")
            Case ".GEOJSON"
                MsgBox(RechercheResource("T0237") & vbNewLine & vbNewLine & RechercheResource("T0289") & NbFichiersCrees.ToString & vbNewLine & CheminNomNouveauFichier, MsgBoxStyle.Information, "Eclats")
        End Select
        GoTo 150
100:
        ' This is the shapefile path. It picks the source folder with its own dialog description,
        ' and cancelling returns to Form0 as before.
        DossierChoisi = ""
        Folder0 = New Windows.Forms.FolderBrowserDialog
        With Folder0
            .ShowNewFolderButton = False
            .RootFolder = System.Environment.SpecialFolder.Desktop
            .Description = RechercheResource("T0278")
        End With
        If Folder0.ShowDialog() = Windows.Forms.DialogResult.OK Then
            DossierChoisi = Folder0.SelectedPath
        Else
            MsgBox(RechercheResource("T0240") & vbNewLine & vbNewLine & RechercheResource("T0063"), MsgBoxStyle.Critical, "Eclats")
            Me.Hide()
            Me.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()
            Exit Sub
        End If
        GoTo 200
200:
        ' Sends control to the GeoPackage block at 250 or the GeoJSON block at 300.
        If TypeConversionGPKG = "ShapefilesVersGpkg" Then
            GoTo 250
        End If
        If TypeConversionGPKG = "ShapefilesVersGeoJson" Then
            GoTo 300
        End If

250:
        Dim ProcessusVersGpkg As Process
        ProcessusVersGpkg = New Process
        Try
            With ProcessusVersGpkg
                ' The GeoPackage is written inside the chosen folder as Export_GPKG.gpkg. The
                ' folder itself is given as the ogr2ogr source, not each file one by one.
                CheminNomNouveauFichierGpkg = DossierChoisi & "\" & "Export_GPKG" & ".gpkg"
                ChPourArgs = " -f " & Chr(34) & "GPKG" & Chr(34) & " " & Chr(34) & CheminNomNouveauFichierGpkg & Chr(34) & " " & Chr(34) & DossierChoisi & Chr(34)
                .StartInfo.FileName = Application.StartupPath & "\GDAL\bin\ogr2ogr.exe"
                .StartInfo.UseShellExecute = False
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = ChPourArgs
                .Start()
                .WaitForExit()
                .Close()

                ' A missing GeoPackage, or any exception in the block below, shows a message and
                ' then End, which stops the whole application instead of returning to Form0.
                If File.Exists(CheminNomNouveauFichierGpkg) = False Then
                    MsgBox(RechercheResource("T0279") & vbNewLine & vbNewLine & CheminNomNouveauFichierGpkg & vbNewLine & vbNewLine & RechercheResource("T0280"), MsgBoxStyle.Critical, "Lanlero")   ' Fichier *.gpkg n'existe pas
                    End
                End If

            End With
        Catch ex As Exception
            MsgBox(RechercheResource("T0279") & vbNewLine & vbNewLine & RechercheResource("T0280") & vbNewLine & ex.Message & vbNewLine & vbNewLine & RechercheResource("T0280"), MsgBoxStyle.Critical, "Lanlero")  ' ERREUR GDAL
            End
        End Try
        ' This is reached only when the GeoPackage exists, and it is followed by the usual return
        ' through label 150.
        MsgBox(RechercheResource("T0237") & vbNewLine & vbNewLine & RechercheResource("T0281") & vbNewLine & CheminNomNouveauFichierGpkg & vbNewLine, MsgBoxStyle.Information, "Eclats")  ' Résumé final

        GoTo 150

300:
        ' Export_GeoJson is deleted and recreated on every run, so files from an earlier run do
        ' not mix with new ones. Errors in either step are ignored.
        DossierGeoJson = DossierChoisi & "\" & "Export_GeoJson"
        Try
            Directory.Delete(DossierGeoJson, True)
        Catch
        End Try
        Try
            ' Création du répertoire GeoJson
            Directory.CreateDirectory(DossierGeoJson)
        Catch
        End Try
        ' Only top-level .shp files are converted, compared without regard to case. The other
        ' files of a shapefile set are skipped as inputs here.
        For Each NomTotalFileIn In Directory.GetFiles(DossierChoisi)
            NomFileIn = ""
            Ext = ""
            NomFileIn = Path.GetFileNameWithoutExtension(NomTotalFileIn)
            Ext = Path.GetExtension(NomTotalFileIn)

            If UCase(Ext) <> ".SHP" Then
                Continue For
            End If
            ' For example, rivers.shp becomes Export_GeoJson\rivers.geojson.
            CheminNomNouveauFichierGeoJson = DossierGeoJson & "\" & NomFileIn & ".geojson"
            Dim ProcessusVersGeoJson As New Process
            Try
                With ProcessusVersGeoJson
                    ChainePourArgs = ""
                    ChainePourArgs = " -f " & Chr(34) & "GEOJSON" & Chr(34) & " " & Chr(34) & CheminNomNouveauFichierGeoJson & Chr(34) & " " & Chr(34) & NomTotalFileIn & Chr(34)
                    .StartInfo.FileName = Application.StartupPath & "\GDAL\bin\ogr2ogr.exe"
                    .StartInfo.UseShellExecute = False
                    .StartInfo.CreateNoWindow = True
                    .StartInfo.Arguments = ChainePourArgs
                    .Start()
                    .WaitForExit()
                    .Close()

                    ' The first shapefile whose GeoJSON is missing, or which throws, ends the
                    ' application. Files converted before it stay on disk.
                    If File.Exists(CheminNomNouveauFichierGeoJson) = False Then
                        MsgBox(RechercheResource("T0287") & vbNewLine & vbNewLine & CheminNomNouveauFichierGeoJson & vbNewLine & vbNewLine & RechercheResource("T0280"), MsgBoxStyle.Critical, "Lanlero")   ' Fichier *.geojson n'existe pas
                        End
                    End If
                End With
            Catch ex As Exception
                MsgBox(RechercheResource("T0287") & vbNewLine & vbNewLine & RechercheResource("T0280") & vbNewLine & ex.Message & vbNewLine & vbNewLine & RechercheResource("T0280"), MsgBoxStyle.Critical, "Lanlero")   ' ERREUR GDAL
                End
            End Try
        Next
        ' This summary names the output folder, not a count, because any failed file would already
        ' have ended the application.
        MsgBox(RechercheResource("T0237") & vbNewLine & vbNewLine & RechercheResource("T0288") & vbNewLine & DossierGeoJson & vbNewLine, MsgBoxStyle.Information, "Eclats")  ' Résumé final

150:

        ' All paths of Button1 that do not exit early share this ending: hide and dispose this
        ' form, then show Form0.
        Me.Hide()
        Me.Dispose()
        Application.DoEvents()
        Form0.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Button2 leaves without converting anything, using the same return to Form0.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Hide()
        Me.Dispose()
        Application.DoEvents()
        Form0.Show()
        Application.DoEvents()
    End Sub
End Class
