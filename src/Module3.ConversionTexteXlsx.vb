' Converts delimited text files into Excel workbooks with the SpreadsheetLight library. Each
' choice is read from Form8's check boxes, radio buttons, lists and text boxes, and from the
' shared values FichierAOuvrir, RepertoireTexte and NomCourtFichierEntree. ConvertirTxt2Xlsx
' imports one text file, either into a fresh workbook or as an extra sheet of an existing one.
' ConvertirPlusieursTxtCsv2Excel walks the files of RepertoireTexte whose extension matches
' FichierAOuvrir's. In one mode it sets FichierAOuvrir and Form8's name boxes and hands each file
' to ConvertirUnSeulTxtCsv2Excel; in the other it rewrites each file into temp.txt and imports it
' as a new sheet of one shared workbook, saved after every file. LireNombreEnregistrementsDBF
' separately reads the record count from a DBF header.
Imports DocumentFormat.OpenXml
Imports SpreadsheetLight
Imports System.IO
Imports System.Text

Partial Module Module3

    ''' <summary>
    ''' The input is the .txt file beside FichierAOuvrir with the same base name, whatever
    ''' FichierAOuvrir's own extension is; the output workbook and sheet names depend on Form8's
    ''' check boxes as chosen below.
    ''' </summary>
    Public Sub ConvertirTxt2Xlsx()
        Dim FichierTexteEntree As String
        Dim FichierXlsx As String
        Dim NomCourtFichierXlsx As String
        ' Declared as Object, so the SLDocument calls below are late bound.
        Dim Doc As Object

        FichierTexteEntree = Path.GetDirectoryName(FichierAOuvrir) & "\" & Path.GetFileNameWithoutExtension(FichierAOuvrir) & ".txt"
        NomCourtFichierXlsx = Path.GetFileNameWithoutExtension(FichierAOuvrir)
        Try
            ' CheckBox2 is tested first: the workbook name comes from resource T0270 and the sheet
            ' takes the input's base name. CheckBox1 reuses the input's base name for the
            ' workbook. With neither, TextBox3 gives the workbook name and TextBox2 the sheet
            ' name.
            If My.Forms.Form8.CheckBox2.Checked = True Then
                FichierXlsx = Path.GetDirectoryName(FichierAOuvrir) & "\" & RechercheResource("T0270") & ".xlsx"
                NomCourtFichierXlsx = Path.GetFileNameWithoutExtension(FichierAOuvrir)
            Else
                If My.Forms.Form8.CheckBox1.Checked = True Then
                    FichierXlsx = Path.GetDirectoryName(FichierAOuvrir) & "\" & Path.GetFileNameWithoutExtension(FichierAOuvrir) & ".xlsx"
                    NomCourtFichierXlsx = Path.GetFileNameWithoutExtension(FichierAOuvrir)
                Else
                    FichierXlsx = Path.GetDirectoryName(FichierAOuvrir) & "\" & My.Forms.Form8.TextBox3.Text & ".xlsx"
                    NomCourtFichierXlsx = My.Forms.Form8.TextBox2.Text
                End If
            End If

            ' Only with CheckBox2 is an existing workbook kept and extended; otherwise a fresh
            ' document is built and SaveAs replaces any file already at that path.
            If File.Exists(FichierXlsx) = True Then
                If My.Forms.Form8.CheckBox2.Checked = True Then
                    'Si fichier existe déjà et on veut le conserver
                    Doc = New SLDocument(FichierXlsx)
                    ' The new sheet is added before ImportText, which then writes the text from
                    ' cell A1.
                    Doc.AddWorksheet(NomCourtFichierXlsx)
                    Doc.ImportText(FichierTexteEntree, "A1")
                Else
                    'Si fichier existe déjà et on veut le refaire
                    Doc = New SLDocument()
                    Doc.ImportText(FichierTexteEntree, "A1")
                    ' A new document starts with one default sheet; renaming it after the import
                    ' gives a single sheet named NomCourtFichierXlsx.
                    Doc.RenameWorksheet(SLDocument.DefaultFirstSheetName, NomCourtFichierXlsx)
                End If
            Else
                'si fichier n'existe pas
                Doc = New SLDocument()
                Doc.ImportText(FichierTexteEntree, "A1")
                Doc.RenameWorksheet(SLDocument.DefaultFirstSheetName, NomCourtFichierXlsx)
            End If
            ' Reached from all three branches, writing to the FichierXlsx chosen above.
            Doc.SaveAs(FichierXlsx)
        Catch ex As Exception
            ' An error in the import or in the saving is shown; SaveAs is reached only after a
            ' successful import.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Eclats")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Reads the record count of a dBase (DBF) file. That format stores it as a 32-bit
    ''' little-endian integer at bytes 4 to 7, which ReadInt32 reads after the seek to offset 4;
    ''' bytes 0A 00 00 00 there give 10. No return type is declared, so the Integer comes back as
    ''' Object.
    ''' </summary>
    Public Function LireNombreEnregistrementsDBF(ByVal FichierDbf As String)
        'paramètrer le curseur sur la table
        Dim Fichier As FileStream = New FileStream(FichierDbf, FileMode.Open, FileAccess.Read)
        Dim b = New BinaryReader(Fichier)
        b.BaseStream.Seek(4, SeekOrigin.Begin)
        Dim nombreEnregistrements = b.ReadInt32

        'libérer la mémoire
        b.Close()
        ' Closing both the reader and the stream releases the file handle before the count is
        ' returned.
        b.Dispose()
        Fichier.Close()
        Fichier.Dispose()

        Return nombreEnregistrements
    End Function

    ''' <summary>
    ''' Form8.CheckBox2 chooses between two modes. Unchecked, each matching file is converted
    ''' separately through ConvertirUnSeulTxtCsv2Excel and the method returns early; checked, this
    ''' method's own encoding, delimiter and column settings are applied and every file goes into
    ''' one workbook.
    ''' </summary>
    Public Sub ConvertirPlusieursTxtCsv2Excel()
        'Convertit les cahiers de charges textes (fichiers txt, avec séparateur en virgule, point virgule, tabulation ou autre) en fichiers Excel (xlsx)

        'Initialisation
        Dim ColonneTexte As Boolean = True
        Dim FichierTexteEntree As String
        Dim FichierTexteTemporaireEntree As String
        Dim FichierExcelSortie As String
        Dim LigneFichierTexte As String
        Dim LigneFichierTexteTemporaire As String
        Dim Separateur As String
        Dim Colonnes() As String
        Dim i, j As Long
        Dim NewWorkBook As Boolean
        Dim TexteMessage As String
        Dim ExtensionAOuvrir As String
        Dim NombreColonnes As Long
        Dim ColonneEnTexte() As Boolean
        Dim SeparateurDecimal As String
        Dim encodage As Encoding
        Dim PageDeCodes As String
        Dim FichierTemporaireAttendu As String
        Dim Fichiers As Object
        Dim Element As Object
        Dim NombreElementsCheckListBox As Long
        Dim TableauCases() As Boolean
        Dim TableauNomsColonnes() As String
        Dim NombreFichiersTraites As Long
        Dim NomsFichiers As String

        If My.Forms.Form8.CheckBox2.Checked = False Then
            'S'il s'agit de convertir tous les fichiers textes en fichiers Excel
            Fichiers = Nothing
            ' Only files directly in RepertoireTexte are listed. Extensions are compared
            ' upper-cased, so ".csv" and ".CSV" both match FichierAOuvrir's.
            Fichiers = New System.IO.DirectoryInfo(RepertoireTexte).GetFiles
            ExtensionAOuvrir = UCase(Path.GetExtension(FichierAOuvrir))
            Dim NbFichiers As Long = 0
            Dim MessageSucces As String = ""
            For Each FileInfo In Fichiers
                Form8.Label1.Hide()
                FichierTexteEntree = FileInfo.Name
                FichierTexteEntree = Replace(FichierTexteEntree, "\\", "\")
                Dim ExtensionFichier As String = UCase(Path.GetExtension(FileInfo.Name))
                If ExtensionFichier = ExtensionAOuvrir Then
                    ' The base name is the text before the first occurrence of the extension: for
                    ' "Data.csv", InStr finds ".CSV" at 5, i is 4 and Mid gives "Data".
                    i = InStr(1, UCase(FichierTexteEntree), ExtensionFichier) - 1
                    NomCourtFichierEntree = Mid(FichierTexteEntree, 1, i)
                    FichierTexteEntree = RepertoireTexte & "\" & FichierTexteEntree
                    FichierTexteEntree = Replace(FichierTexteEntree, "\\", "\")
                    NbFichiers = NbFichiers + 1
                    If NbFichiers <= 4 Then
                        MessageSucces = MessageSucces & RechercheResource("T0266") & vbCrLf & NomCourtFichierEntree & vbCrLf
                        MessageSucces = MessageSucces & RechercheResource("T0212") & ": " & vbCrLf & FichierTexteEntree & ".xlsx" & vbCrLf & vbCrLf
                        'si fichier correct, on ne conserve que 4 premiers exemples de succès pour ne pas afficher une fenêtre trop grande
                    End If
                    ' ConvertirUnSeulTxtCsv2Excel takes its input from these shared values, so
                    ' they are set before each call; FichierAOuvrir keeps the last file's path
                    ' afterwards.
                    FichierAOuvrir = FichierTexteEntree
                    Form8.TextBox2.Text = NomCourtFichierEntree
                    Form8.TextBox3.Text = NomCourtFichierEntree
                    ConvertirUnSeulTxtCsv2Excel()
                End If
            Next
            If NbFichiers <= 4 Then ' on affiche tous les résultats de succès 
                MsgBox(MessageSucces, vbInformation, "Eclats")
            Else
                ' With six matching files, four are listed and the tail reads T0267, then 2, then
                ' T0269; with five, the singular form uses T0268.
                If NbFichiers - 4 = 1 Then
                    MessageSucces = MessageSucces & vbCrLf & RechercheResource("T0267") & " 1 " & RechercheResource("T0268") & " ..."
                Else
                    MessageSucces = MessageSucces & vbCrLf & RechercheResource("T0267") & " " & (NbFichiers - 4).ToString & " " & RechercheResource("T0269") & " ..."
                End If
                MsgBox(MessageSucces, vbInformation, "Eclats")
            End If
            ' Returns before the settings below are read, so this mode ignores the encoding,
            ' delimiter and column choices.
            Exit Sub
        End If

        'Si conversion avec les paramètres spécifiques des fichiers .txt ou .csv et avec les changements de paramètres
        System.Text.Encoding.RegisterProvider(CodePagesEncodingProvider.Instance) 'pour accepter des encodages supplémentaires, notamment CP1255
        FichierExcelSortie = "Fichier"
        ' The code page is the text before the first space of the selected list item, so an item
        ' starting "1255 " gives 1255; a value that Val reads as 0 falls back to Encoding.Default.
        PageDeCodes = Form8.ListBox1.Items.Item(Form8.ListBox1.SelectedIndex)
        i = InStr(1, PageDeCodes, " ")
        PageDeCodes = Mid(PageDeCodes, 1, i - 1)
        encodage = If(Val(PageDeCodes) = 0, Encoding.Default, Encoding.GetEncoding(CInt(Val(PageDeCodes))))
        ' Used below: when the culture writes decimals with a comma, commas inside non-text fields
        ' are turned into dots.
        SeparateurDecimal = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        Separateur = ""
        If Form8.RadioButton1.Checked = True Then Separateur = ","
        If Form8.RadioButton2.Checked = True Then Separateur = ";"
        If Form8.RadioButton3.Checked = True Then Separateur = vbTab
        If Form8.RadioButton4.Checked = True Then Separateur = " "
        ' The custom separator is TextBox1's whole text when building temp.txt, while the import
        ' options below use only its first character.
        If Form8.RadioButton5.Checked = True Then Separateur = Form8.TextBox1.Text

        Fichiers = Nothing
        Fichiers = New System.IO.DirectoryInfo(RepertoireTexte).GetFiles
        ExtensionAOuvrir = UCase(Path.GetExtension(FichierAOuvrir))
        ' Count minus one is the upper bound, so an empty list gives -1 and arrays with no
        ' elements.
        NombreElementsCheckListBox = Form8.CheckedListBox1.Items.Count() - 1
        ReDim TableauCases(NombreElementsCheckListBox)
        ReDim TableauNomsColonnes(NombreElementsCheckListBox)
        j = -1
        For Each Element In Form8.CheckedListBox1.Items
            j = j + 1
            ' Any state other than Unchecked, Indeterminate included, marks the column to keep as
            ' text; both arrays share the list's index j.
            If Form8.CheckedListBox1.GetItemCheckState(j) = CheckState.Unchecked Then
                TableauCases(j) = False
            Else
                TableauCases(j) = True
            End If
            TableauNomsColonnes(j) = Element
        Next

        FichierTexteTemporaireEntree = ""
        NomsFichiers = ""
        NombreFichiersTraites = 0

        'Lecture de chaque fichier du répertoire d'entrée
        For Each FileInfo In Fichiers
            Form8.Label1.Hide()
            FichierTexteEntree = FileInfo.Name
            FichierTexteEntree = Replace(FichierTexteEntree, "\\", "\")
            Dim ExtensionFichier As String = UCase(Path.GetExtension(FileInfo.Name))
            If ExtensionFichier = ExtensionAOuvrir Then
                i = InStr(1, UCase(FichierTexteEntree), ExtensionFichier) - 1
                NomCourtFichierEntree = Mid(FichierTexteEntree, 1, i)
                FichierTexteEntree = RepertoireTexte & "\" & FichierTexteEntree
                FichierTexteEntree = Replace(FichierTexteEntree, "\\", "\")

                'création d'un fichier temporaire pour construire un fichier que Excel peut importer facilement:
                'on va y conserver seulement les colonnes sélectionnées par l'utilisateur
                FichierTexteTemporaireEntree = RepertoireTexte & "\temp.txt"
                FichierTexteTemporaireEntree = Replace(FichierTexteTemporaireEntree, "\\", "\")
                Try
                    ' temp.txt is reused for every input, so a leftover copy is removed first; if
                    ' that fails, the StreamWriter below overwrites it anyway.
                    If File.Exists(FichierTexteTemporaireEntree) Then File.Delete(FichierTexteTemporaireEntree)
                Catch
                    'blocage d'Eclats, inutile d'en dire plus ...
                End Try

                'Création d'un nouveau fichier texte temporaire et lecture du fichier d'entrée
                Using SW = New StreamWriter(FichierTexteTemporaireEntree), SR = New StreamReader(FichierTexteEntree, encodage)
                    ' An empty file gives an empty header, which has a single field.
                    LigneFichierTexte = If(SR.ReadLine, "")
                    ' NombreColonnes is the upper bound, one less than the field count: a header
                    ' "a;b;c" split on ";" gives 2.
                    Colonnes = LigneFichierTexte.Split(Separateur)
                    NombreColonnes = UBound(Colonnes)

                    'Cas ou il existe une erreur dans le fichier d'entrée (pas de séparateur trouvé, un seul champ)
                    If NombreColonnes <= 0 Then
                        TexteMessage = RechercheResource("T0216") & vbCrLf & FichierTexteEntree & vbCrLf & RechercheResource("T0218") & vbCrLf & vbCrLf
                        TexteMessage = TexteMessage & RechercheResource("T0217")
                        MsgBox(TexteMessage, MsgBoxStyle.Exclamation, "Eclats")
                        Try
                            SR.Close() : SR.Dispose()
                            SW.Close() : SW.Dispose()
                        Catch
                        End Try
                        Try
                            If File.Exists(FichierTexteTemporaireEntree) Then File.Delete(FichierTexteTemporaireEntree)
                            ' Jumping to PassageSuivant leaves the Using block, skips this file
                            ' and goes on with the next one.
                            GoTo PassageSuivant
                        Catch
                            GoTo PassageSuivant
                        End Try
                    End If

                    'écriture de la ligne d'entête dans le fichier temporaire
                    SW.WriteLine(LigneFichierTexte)
                    ' The header is copied unchanged. Each header field then gets a flag: True
                    ' when it equals the text of a checked list item, and False when the item is
                    ' unchecked or no item matches. If a name appears twice in the list, the later
                    ' entry wins.
                    ReDim ColonneEnTexte(NombreColonnes)
                    For i = 0 To NombreElementsCheckListBox
                        For j = 0 To NombreColonnes
                            If TableauNomsColonnes(i) = Colonnes(j) Then
                                If TableauCases(i) = True Then
                                    ColonneEnTexte(j) = True
                                Else
                                    ColonneEnTexte(j) = False
                                End If
                            End If
                        Next
                    Next
                    'écriture du reste du fichier dans le fichier temporaire
                    Do Until SR.EndOfStream()
                        LigneFichierTexte = SR.ReadLine
                        Colonnes = LigneFichierTexte.Split(Separateur)
                        ' A line with fewer fields than the header, such as a blank line, gets
                        ' empty ones; fields past the header's count are dropped.
                        ReDim Preserve Colonnes(NombreColonnes)
                        ' Each field is appended with a separator after it; the trailing one is
                        ' cut off when the line is written.
                        LigneFichierTexteTemporaire = ""
                        For j = 0 To NombreColonnes
                            'Cas particulier : certaines colonnes sont conservées en texte, en fonction de la sélection de l'utilisateur
                            Select Case ColonneEnTexte(j)
                                ' ColonneTexte is always True, so this case handles the columns
                                ' kept as text by writing a leading apostrophe before the field.
                                Case ColonneTexte
                                    LigneFichierTexteTemporaire = LigneFichierTexteTemporaire & "'" & Colonnes(j) & Separateur
                                Case False
                                    If SeparateurDecimal = "," Then
                                        ' With separator ";" in a culture whose decimal separator
                                        ' is a comma, the field "3,5" becomes "3.5"; when the
                                        ' separator is itself a comma, the split has already
                                        ' removed every comma.
                                        LigneFichierTexteTemporaire = LigneFichierTexteTemporaire & Replace(Colonnes(j), ",", ".") & Separateur
                                    Else
                                        LigneFichierTexteTemporaire = LigneFichierTexteTemporaire & Colonnes(j) & Separateur
                                    End If
                            End Select
                        Next
                        ' Drops the last character, the trailing separator: "'a;3.5;" is written
                        ' as "'a;3.5".
                        SW.WriteLine(Mid(LigneFichierTexteTemporaire, 1, Len(LigneFichierTexteTemporaire) - 1))
                    Loop
                    ' Closing SW here flushes temp.txt before the import reads it.
                    SW.Close() : SW.Dispose()
                End Using

                'affichage d'un message d'information
                Try
                    'création du fichier XLSX
                    TexteMessage = RechercheResource("T0271")
                    ' The workbook name comes from resource T0271, so every file of the run lands
                    ' in the same workbook, each on its own sheet.
                    FichierExcelSortie = TexteMessage & ".xlsx"
                    FichierExcelSortie = RepertoireTexte & "\" & FichierExcelSortie
                    FichierExcelSortie = Replace(FichierExcelSortie, "\\", "\")

                    Dim NouveauDoc
                    ' An existing workbook, including the one saved for the previous file of this
                    ' run, is reopened and gets a sheet named after the current file; otherwise
                    ' the default first sheet is renamed after the import.
                    If File.Exists(FichierExcelSortie) = True Then
                        NouveauDoc = New SLDocument(FichierExcelSortie)
                        NouveauDoc.AddWorksheet(NomCourtFichierEntree)
                        NewWorkBook = False
                    Else
                        NouveauDoc = New SLDocument()
                        NewWorkBook = True
                    End If
                    NombreFichiersTraites = NombreFichiersTraites + 1
                    Form8.Label1.Text = RechercheResource("T0196") & vbCrLf & RechercheResource("T0215") & "n°" & NombreFichiersTraites.ToString & " : " & NomCourtFichierEntree
                    Form8.Label1.Show()
                    ' DoEvents lets the label repaint before the one-second pause blocks the
                    ' thread.
                    Application.DoEvents()

                    'pour laisser le temps à l'utilisateur de lire
                    System.Threading.Thread.Sleep(1000)

                    'Remplissage du fichier XLSX : lecture des paramètres de l'utilisateur
                    Try
                        Dim Options As SLTextImportOptions

                        Options = New SLTextImportOptions()

                        ' These delimiter flags follow the same radio buttons used to build
                        ' temp.txt, so the import splits fields the same way.
                        If Form8.RadioButton1.Checked = True Then
                            Options.UseCommaDelimiter = True
                        End If
                        If Form8.RadioButton2.Checked = True Then
                            Options.UseSemicolonDelimiter = True
                        End If
                        If Form8.RadioButton3.Checked = True Then
                            Options.UseTabDelimiter = True
                        End If
                        If Form8.RadioButton4.Checked = True Then
                            Options.UseSpaceDelimiter = True
                        End If
                        If Form8.RadioButton5.Checked = True Then
                            ' An empty custom delimiter beeps and leaves the whole method, so no
                            ' later file is converted and no summary is shown.
                            If Form8.TextBox1.Text = "" Then
                                Beep()
                                Exit Sub
                            Else
                                Options.UseCustomDelimiter = True
                                ' CChar keeps only the first character of TextBox1.
                                Options.CustomDelimiter = CChar(Form8.TextBox1.Text)
                            End If
                        End If

                        NouveauDoc.ImportText(FichierTexteTemporaireEntree, "A1", Options)
                        Try
                            FichierTemporaireAttendu = RepertoireTexte & "\temp.txt"
                            FichierTemporaireAttendu = Replace(FichierTemporaireAttendu, "\\", "\")
                            ' Both paths are built the same way, so temp.txt is deleted once the
                            ' import has read it; the next file recreates it.
                            If FichierTexteTemporaireEntree = FichierTemporaireAttendu Then
                                Call File.Delete(FichierTemporaireAttendu)
                            End If
                        Catch
                            'laisser le fichier dans le répertoire: ce n'est pas grave
                        End Try

                        If NewWorkBook = True Then
                            NouveauDoc.RenameWorksheet(SLDocument.DefaultFirstSheetName, Path.GetFileNameWithoutExtension(NomCourtFichierEntree))
                        End If
                        ' Only the first five converted names are kept for the summary; the count
                        ' of the rest is added at the end.
                        If NombreFichiersTraites < 6 Then
                            NomsFichiers = NomsFichiers & vbCrLf & Path.GetFileNameWithoutExtension(NomCourtFichierEntree)
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Eclats")
                        ' An import failure ends the method, skipping the remaining files and the
                        ' summary.
                        Exit Sub
                    End Try
                    'enregistrer le fichier xlsx
                    NouveauDoc.SaveAs(FichierExcelSortie)
                Catch ex As Exception
                    ' A failure opening or saving the workbook is reported, and the loop goes on
                    ' with the next file.
                    TexteMessage = RechercheResource("T0131") & vbCrLf
                    TexteMessage = TexteMessage & ex.Message & vbCrLf & vbCrLf
                    TexteMessage = TexteMessage & RechercheResource("T0158")
                    MsgBox(TexteMessage, MsgBoxStyle.Critical, "Eclats")
                End Try
            End If
' Target of the jump taken when a file's header holds a single field.
PassageSuivant:
        Next

        'affichage d'un message d'information
        Form8.GroupBox6.Hide()
        Application.DoEvents()
        ' Removes temp.txt if the delete after an import could not.
        If File.Exists(FichierTexteTemporaireEntree) Then File.Delete(FichierTexteTemporaireEntree)
        ' NomsFichiers stays empty when no file reached the import, and then only message T0219 is
        ' shown.
        If NomsFichiers <> "" Then
            TexteMessage = RechercheResource("T0211") & vbCrLf & NomsFichiers & vbCrLf & vbCrLf
            ' Up to five files are all listed. With seven, five are listed and the tail reads
            ' T0267, 2 and T0274; with six, the singular form uses T0273.
            If NombreFichiersTraites <= 5 Then
                TexteMessage = TexteMessage & RechercheResource("T0212") & """" & FichierExcelSortie & """ ."
                TexteMessage = Replace(TexteMessage, "\\", "\")
                MsgBox(TexteMessage, MsgBoxStyle.Information, "Eclats")
            Else
                TexteMessage = TexteMessage & RechercheResource("T0267")
                If NombreFichiersTraites - 5 = 1 Then
                    TexteMessage = TexteMessage & " 1 " & RechercheResource("T0273")
                Else
                    TexteMessage = TexteMessage & " " & (NombreFichiersTraites - 5).ToString & " " & RechercheResource("T0274")
                End If
                TexteMessage = TexteMessage & vbCrLf & vbCrLf & RechercheResource("T0212") & """" & FichierExcelSortie & """ ."
                TexteMessage = Replace(TexteMessage, "\\", "\")
                MsgBox(TexteMessage, MsgBoxStyle.Information, "Eclats")
            End If
        Else
            TexteMessage = RechercheResource("T0219")
            MsgBox(TexteMessage, MsgBoxStyle.Information, "Eclats")
        End If
    End Sub

End Module
