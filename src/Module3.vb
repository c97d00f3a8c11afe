' Lets the user pick a text, CSV or dBase file from Form8 and converts it: text and CSV files
' become an .xlsx workbook, and DBF files become a tab-separated .txt. OuvrirTxtOuCsv and
' OuvrirDBF each show a file dialog, return the path through their ByRef parameter, which shadows
' the module field of the same name, set RepertoireTexte, and preselect an entry in
' Form8.ListBox1. Both conversions read the module fields FichierAOuvrir and RepertoireTexte and
' take the code page from the selected ListBox1 item. The text conversion rewrites the source into
' temp.txt, imports that with SpreadsheetLight, then deletes it.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports SpreadsheetLight


Partial Module Module3

    Public Encodeurs(2, 0) As String
    Public PageCode(0) As Long
    Public FichierDbfAConvertir As String
    Public NomFichierTexte As String
    Public NombreEnregistrementsDBFModule3 As Long

    Public ConversionDBF As Boolean = False
    ''' <summary>
    ''' Folder of the last chosen file, cleared at each open; temp.txt and the .xlsx are built
    ''' inside it.
    ''' </summary>
    Public RepertoireTexte As String
    ''' <summary>
    ''' Source path read by both conversions; the open routines' parameter of the same name hides
    ''' this field inside them.
    ''' </summary>
    Public FichierAOuvrir As String

    ''' <summary>
    ''' Returns the chosen path through the parameter, or "" after a message when the dialog is
    ''' cancelled. A .csv preselects the comma button and a .txt the tab button; any other extension
    ''' leaves the buttons as they were. ListBox1 must hold at least one item, since item 0 is
    ''' always selected.
    ''' </summary>
    Public Sub OuvrirTxtOuCsv(ByRef FichierAOuvrir As String)

        ' Registers the provider so that Encoding.GetEncoding accepts Windows code pages such as
        ' 1252 in the conversion routines.
        Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)

        ' Clearing first means a cancelled dialog leaves "" here, which the check below turns into
        ' a message and an early exit.
        FichierAOuvrir = ""
        RepertoireTexte = ""

        Dim OpenFileDialog2 As New OpenFileDialog()

        OpenFileDialog2.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        OpenFileDialog2.FileName = ""
        OpenFileDialog2.Filter = RechercheResource("T0257") & "|*.txt;*.csv"
        OpenFileDialog2.Title = RechercheResource("T0207")

        With OpenFileDialog2
            If .ShowDialog() = DialogResult.OK Then
                FichierAOuvrir = .FileName
                RepertoireTexte = Path.GetDirectoryName(FichierAOuvrir)
            End If
        End With

        If FichierAOuvrir = "" Then
            MsgBox(RechercheResource("T0161") & vbCrLf & vbCrLf _
            & RechercheResource("T0158") & vbCrLf & vbCrLf, vbCritical, "Eclats")
            Exit Sub
        End If

        Dim Extension As String
        ' Upper-casing lets ".Csv" or ".csv" match the cases below.
        Extension = UCase(Path.GetExtension(FichierAOuvrir))
        Select Case Extension
            Case ".TXT" : Form8.RadioButton3.Checked = True
            Case ".CSV" : Form8.RadioButton1.Checked = True
        End Select

        ' Lets the form process the radio button change before the encoding list is touched.
        Application.DoEvents()

        Form8.ListBox1.SetSelected(0, True)

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Same dialog flow, restricted to .dbf. Then looks beside the file for a .cpg of the same base
    ''' name and selects the first encoding item whose text contains the name found there. It falls
    ''' back to item 0 when no name is found or none matches.
    ''' </summary>
    Public Sub OuvrirDBF(ByRef FichierAOuvrir As String)

        Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)

        FichierAOuvrir = ""
        RepertoireTexte = ""

        Dim OpenFileDialog2 As New OpenFileDialog()

        OpenFileDialog2.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        OpenFileDialog2.FileName = ""
        OpenFileDialog2.Filter = RechercheResource("T0260") & "|*.dbf"
        OpenFileDialog2.Title = RechercheResource("T0259")

        With OpenFileDialog2
            If .ShowDialog() = DialogResult.OK Then
                FichierAOuvrir = .FileName
                RepertoireTexte = Path.GetDirectoryName(FichierAOuvrir)
            End If
        End With

        If FichierAOuvrir = "" Then
            MsgBox(RechercheResource("T0161") & vbCrLf & vbCrLf _
            & RechercheResource("T0158") & vbCrLf & vbCrLf, vbCritical, "Eclats")
            Exit Sub
        End If

        Dim FichierCPG As String

        ' Holds only the folder; the .cpg path is assembled in the LireCPG call.
        ' NomCourtFichierEntree keeps the base name for other code.
        FichierCPG = Path.GetDirectoryName(FichierAOuvrir)
        NomCourtFichierEntree = Path.GetFileNameWithoutExtension(FichierAOuvrir)

        LireCPG(FichierCPG & "\" & NomCourtFichierEntree & ".cpg", EncodageDBF)
        ' An empty EncodageDBF after LireCPG means no code page name was obtained, so the default
        ' item 0 is used.
        If EncodageDBF = "" Then
            Form8.ListBox1.SetSelected(0, True)
            Application.DoEvents()
            Exit Sub
        End If

        ' Starts at -1 so that the first item gets index 0. The match is a case-insensitive
        ' substring test: EncodageDBF "1252" selects "1252 Western".
        Dim n As Long = -1

        For Each itm In Form8.ListBox1.Items
            n = n + 1
            If InStr(1, UCase(itm), UCase(EncodageDBF), CompareMethod.Binary) > 0 Then
                Form8.ListBox1.SetSelected(n, True)
                Application.DoEvents()
                Exit Sub
            End If
        Next

        Form8.ListBox1.SetSelected(0, True)
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Copies the source line by line into temp.txt. Along the way it marks columns checked in
    ''' CheckedListBox1 as text and, on comma-decimal cultures, turns decimal commas into dots. It
    ''' then imports temp.txt into a new workbook or a new sheet of an existing one, named from
    ''' TextBox3 and TextBox2.
    ''' </summary>
    Public Sub ConvertirUnSeulTxtCsv2Excel()

        Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)

        Dim entry, SeparationDecimale As String
        Dim PositionEspace As Object
        Dim ligne As String
        Dim VariablesAConserver() As Boolean
        Dim NomChampsAImporter() As String
        Dim Choix As Integer
        Dim DernierIndexListe As Long, s As Long, t As Long, u As Long
        Dim NbVarCsv As Long, ColonneEnTexte() As Boolean
        Dim NomChampsCsv() As String

        Dim EncodageTexte As Encoding

        ' Each encoding list item must start with its code page number followed by a space.
        ' Without a space, InStr returns 0 and Mid gets a length of -1. For example, "1252
        ' Western" gives Choix = 1252. Code 0 never reaches GetEncoding, whose code-pages provider
        ' asks Windows for its ANSI code page.
        entry = Form8.ListBox1.Items(Form8.ListBox1.SelectedIndex)
        PositionEspace = InStr(1, entry, " ", CompareMethod.Binary)
        entry = Mid(entry, 1, PositionEspace - 1)
        Choix = CInt(Val(entry))
        If Choix <> 0 Then EncodageTexte = Encoding.GetEncoding(Choix)
        If Choix = 0 Then EncodageTexte = Encoding.Default


        ' The label shows the target workbook name taken from TextBox3.
        Form8.Label1.Text = RechercheResource("T0196") & vbCrLf _
        & RechercheResource("T0215") & ": " & Form8.TextBox3.Text & ".xlsx"
        Form8.Label1.Show()
        Form8.GroupBox6.Show()

        Application.DoEvents()
        ' Blocks the UI thread for one second after repainting, so the progress group stays on
        ' screen at least that long.
        System.Threading.Thread.Sleep(1000)

        SeparationDecimale = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        ' Builds two arrays with the same indexes: the field names listed and whether each is
        ' kept. Any state other than Unchecked, including Indeterminate, counts as kept.
        DernierIndexListe = Form8.CheckedListBox1.Items.Count() - 1
        ReDim VariablesAConserver(DernierIndexListe)
        ReDim NomChampsAImporter(DernierIndexListe)
        s = -1
        For Each itm In Form8.CheckedListBox1.Items
            s = s + 1
            If Form8.CheckedListBox1.GetItemCheckState(s) = CheckState.Unchecked Then
                VariablesAConserver(s) = False
            Else
                VariablesAConserver(s) = True
            End If
            NomChampsAImporter(s) = itm
        Next

        Dim Delimiteur As String
        Delimiteur = ""
        ' Later buttons override earlier ones. Split below uses only the first character of a
        ' custom delimiter, so "||" splits on "|".
        If Form8.RadioButton1.Checked Then Delimiteur = ","
        If Form8.RadioButton2.Checked Then Delimiteur = ";"
        If Form8.RadioButton3.Checked Then Delimiteur = vbTab
        If Form8.RadioButton4.Checked Then Delimiteur = " "
        If Form8.RadioButton5.Checked Then Delimiteur = Form8.TextBox1.Text

        Dim FichierTexteTemporaire As String
        FichierTexteTemporaire = RepertoireTexte & "\temp.txt"
        ' Collapses the doubled backslash left when the folder is a drive root: "C:\" &
        ' "\temp.txt" gives "C:\\temp.txt", which becomes "C:\temp.txt".
        FichierTexteTemporaire = Replace(FichierTexteTemporaire, "\\", "\")
        Try
            If File.Exists(FichierTexteTemporaire) Then File.Delete(FichierTexteTemporaire)
        Catch
        End Try

        ' The reader decodes with the selected code page, while the writer uses StreamWriter's
        ' default UTF-8. The temporary copy is therefore re-encoded before import.
        Using TextWriterTexte As New StreamWriter(FichierTexteTemporaire), TextReaderTexte As New StreamReader(FichierAOuvrir, EncodageTexte)
            ' An empty file gives an empty header, which has a single field.
            ligne = If(TextReaderTexte.ReadLine, "")
            NomChampsCsv = ligne.Split(CChar(Delimiteur))

            ' A header without the delimiter yields an upper bound of 0, meaning a wrong delimiter
            ' or a single column. The user is warned, both streams are closed and temp.txt is
            ' removed before leaving.
            If UBound(NomChampsCsv) <= 0 Then
                entry = RechercheResource("T0216") & vbCrLf _
                & FichierAOuvrir & vbCrLf & RechercheResource("T0218") & vbCrLf & vbCrLf
                entry = entry & RechercheResource("T0217")
                MsgBox(entry, vbExclamation, "Eclats")
                Try
                    TextReaderTexte.Close()
                    TextReaderTexte.Dispose()

                    TextWriterTexte.Close()
                    TextWriterTexte.Dispose()
                Catch
                End Try

                Try
                    entry = RepertoireTexte & "\temp.txt"
                    entry = Replace(entry, "\\", "\")
                    If FichierTexteTemporaire = entry Then File.Delete(FichierTexteTemporaire)
                Catch
                End Try
                Exit Sub
            End If

            ' The header line is copied unchanged, so the import keeps the original column names.
            TextWriterTexte.WriteLine(ligne)

            ' This is the upper bound, not the count: a header "a;b;c" gives 2.
            NbVarCsv = UBound(NomChampsCsv)
            ReDim ColonneEnTexte(NbVarCsv)

            ' A CSV column is marked as text when its header exactly matches, case-sensitively, a
            ' kept list name. Unmatched columns stay False. When a name appears twice in the list,
            ' the later entry decides.
            For t = 0 To DernierIndexListe
                For u = 0 To NbVarCsv
                    If NomChampsAImporter(t) = NomChampsCsv(u) Then
                        If VariablesAConserver(t) Then
                            ColonneEnTexte(u) = True
                        Else
                            ColonneEnTexte(u) = False
                        End If
                    End If
                Next
            Next

            Do While TextReaderTexte.EndOfStream = False
                ligne = TextReaderTexte.ReadLine()
                NomChampsCsv = ligne.Split(CChar(Delimiteur))
                ' A row with fewer fields than the header, such as a blank line, gets empty ones.
                ' Fields past the header's count are dropped.
                ReDim Preserve NomChampsCsv(NbVarCsv)
                entry = ""
                ' Text columns get a leading apostrophe. Other columns, when the culture's decimal
                ' separator is a comma, have commas swapped for dots: "3,5" becomes "3.5".
                For s = 0 To NbVarCsv
                    Select Case ColonneEnTexte(s)
                        Case True
                            entry = entry & "'" & NomChampsCsv(s) & Delimiteur
                        Case Else
                            If SeparationDecimale = "," Then
                                entry = entry & Replace(NomChampsCsv(s), ",", ".") & Delimiteur
                            Else
                                entry = entry & NomChampsCsv(s) & Delimiteur
                            End If
                    End Select
                Next s
                ' Drops the trailing delimiter; there is always at least one, since NbVarCsv is 1
                ' or more here.
                TextWriterTexte.WriteLine(Mid(entry, 1, Len(entry) - 1))
            Loop
            ' Closing here flushes temp.txt to disk before ImportText reads it.
            TextWriterTexte.Close()
            TextWriterTexte.Dispose()
        End Using

        Try
            Dim FichierFinal As String
            Dim sl As Object

            FichierFinal = RepertoireTexte & "\" & Form8.TextBox3.Text & ".xlsx"
            FichierFinal = Replace(FichierFinal, "\\", "\")

            If Form8.TextBox3.Text = "" Then
                entry = Path.GetFileNameWithoutExtension(FichierFinal)
            Else
                entry = Form8.TextBox3.Text
            End If

            ' The final path is rebuilt from entry, so the name from TextBox3 decides the workbook
            ' file. The doubled backslash is collapsed as for temp.txt.
            FichierFinal = entry & ".xlsx"
            FichierFinal = RepertoireTexte & "\" & FichierFinal
            FichierFinal = Replace(FichierFinal, "\\", "\")

            Dim Creation As Boolean

            ' An existing workbook is opened and gets a new sheet named from TextBox2. A new
            ' workbook instead has its default first sheet renamed after the import.
            If File.Exists(FichierFinal) Then
                sl = New SLDocument(FichierFinal)

                sl.AddWorksheet(Form8.TextBox2.Text)
                Creation = False
            Else
                sl = New SLDocument()
                Creation = True
            End If

            Dim OptionsImport As SLTextImportOptions

            Try
                OptionsImport = New SLTextImportOptions()
                ' The import options mirror the delimiter buttons. An empty custom delimiter beeps
                ' and leaves before anything is saved.
                If Form8.RadioButton1.Checked Then OptionsImport.UseCommaDelimiter = True
                If Form8.RadioButton2.Checked Then OptionsImport.UseSemicolonDelimiter = True
                If Form8.RadioButton3.Checked Then OptionsImport.UseTabDelimiter = True
                If Form8.RadioButton4.Checked Then OptionsImport.UseSpaceDelimiter = True
                If Form8.RadioButton5.Checked Then
                    If Form8.TextBox1.Text = "" Then
                        Beep()
                        Exit Sub
                    Else
                        OptionsImport.UseCustomDelimiter = True
                        OptionsImport.CustomDelimiter = CChar(Form8.TextBox1.Text)
                    End If
                End If

                ' Data starts at cell A1, with the header line as the first row.
                sl.ImportText(FichierTexteTemporaire, "A1", OptionsImport)

                If Creation Then
                    sl.RenameWorksheet(SLDocument.DefaultFirstSheetName, Path.GetFileNameWithoutExtension(Form8.TextBox2.Text))
                End If

            Catch ex As Exception
                MsgBox(ex.Message, vbExclamation, "Eclats")
                Exit Sub
            End Try

            sl.SaveAs(FichierFinal)

            Form8.GroupBox6.Hide()
            Application.DoEvents()

            ' The summary message is shown only when CheckBox1 is unchecked.
            If Form8.CheckBox1.Checked = False Then
                entry = RechercheResource("T0213") & Chr(34) & Form8.TextBox2.Text & Chr(34) _
                & RechercheResource("T0214") & vbCrLf & vbCrLf
                entry = entry & RechercheResource("T0212") & Chr(34) & RepertoireTexte & "\" _
                & Form8.TextBox3.Text & ".xlsx" & Chr(34) & " ."
                entry = Replace(entry, "\\", "\")
                MsgBox(entry, vbInformation, "Eclats")
            End If

        Catch ex As Exception
            entry = RechercheResource("T0131") & vbCrLf
            entry = entry & ex.Message & vbCrLf & vbCrLf
            entry = entry & RechercheResource("T0158")
            MsgBox(entry, vbCritical, "Eclats")
        End Try

        Try
            ' Recomputes the temp path the same way it was built, so only that file is deleted;
            ' errors are ignored.
            entry = RepertoireTexte & "\temp.txt"
            entry = Replace(entry, "\\", "\")
            If FichierTexteTemporaire = entry Then File.Delete(FichierTexteTemporaire)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads a dBase file and writes a tab-separated .txt with the same base name beside it. It
    ''' reads the record count, then the 32-byte field descriptors up to the 0x0D terminator, then
    ''' each fixed-length record. Field names and values are decoded with EncodageDBF through
    ''' DecoderDBF.
    ''' </summary>
    Public Sub ConvertirDbf2Txt()

        Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)

        ' Fields are indexed from 1; index 0 of these arrays stays unused.
        ReDim NomVarDbf(1)
        ReDim TypeVarDbf(1)
        ReDim LongueurVarDbf(1)

        Dim entry1 As String
        Dim EncodageTexte As Encoding

        ' Parses the selected encoding item the same way as the text conversion.
        entry1 = Form8.ListBox1.Items(Form8.ListBox1.SelectedIndex)
        Dim PositionEspace As Object = InStr(1, entry1, " ", CompareMethod.Binary)
        entry1 = Mid(entry1, 1, PositionEspace - 1)
        Dim Choix As Integer
        Choix = CInt(Val(entry1))
        If Choix <> 0 Then EncodageTexte = Encoding.GetEncoding(Choix)
        If Choix = 0 Then EncodageTexte = Encoding.Default

        Dim TextWriterDbf As Object
        ' Output uses Encoding.Default, which is UTF-8 on .NET Core and later, whatever the source
        ' code page.
        TextWriterDbf = New StreamWriter(Path.GetDirectoryName(FichierAOuvrir) & "\" & Path.GetFileNameWithoutExtension _
        (FichierAOuvrir) & ".txt", False, Encoding.Default)

        Dim s As Long
        Dim Fi As New FileInfo(FichierAOuvrir)
        Dim TailleFichier As Long = Fi.Length

        Dim NombreEnregistrements As Long
        Dim NomChamp, LigneEntete, CaractereSuivant, LigneSortie, ValeurChamp As String

        Dim fs1 As New FileStream(FichierAOuvrir, FileMode.Open, FileAccess.Read)
        Dim BR As BinaryReader
        BR = New BinaryReader(fs1)
        Try
            ' The dBase header stores the record count as a little-endian Int32 at byte offset 4.
            BR.BaseStream.Seek(4, SeekOrigin.Begin)
            NombreEnregistrements = BR.ReadInt32
            BR.Dispose()
            fs1.Close()
            fs1.Dispose()

            fs1 = New FileStream(FichierAOuvrir, FileMode.Open, FileAccess.Read)
            ' One byte per character, so that the fixed offsets of the header hold whatever the
            ' encoding; field names and values are decoded with EncodageDBF.
            BR = New BinaryReader(fs1, Encoding.GetEncoding(28591))
            ' Skips the 32-byte file header, so the loop starts on the first field descriptor.
            entry1 = New String(BR.ReadChars(32))

            NombreDeVariablesDbf = 0


            LigneEntete = ""
            Do
                ' Each descriptor is 32 bytes, read as 16 characters, 1 length byte and 15
                ' characters. The name occupies characters 1 to 11 and the type letter character
                ' 12.
                entry1 = New String(BR.ReadChars(16))
                NombreDeVariablesDbf = NombreDeVariablesDbf + 1
                ReDim Preserve NomVarDbf(NombreDeVariablesDbf)
                ReDim Preserve TypeVarDbf(NombreDeVariablesDbf)
                ReDim Preserve LongueurVarDbf(NombreDeVariablesDbf)

                ' Latin-1 maps each byte to one character and back unchanged, so the original name
                ' bytes are recovered for DecoderDBF.
                NomChamp = DecoderDBF(UCase(EncodageDBF), Encoding.GetEncoding(28591).GetBytes(Mid$(entry1, 1, 11)))
                NomChamp = NettoyerNomVarDBF(NomChamp)
                NomVarDbf(NombreDeVariablesDbf) = NomChamp
                TypeVarDbf(NombreDeVariablesDbf) = Mid$(entry1, 12, 1)

                ' Character fields get an "_N_" suffix in the header unless their name is one of
                ' those listed; other types keep their plain name.
                If TypeVarDbf(NombreDeVariablesDbf) = "C" Then
                    Select Case UCase(NomChamp)
                        Case "NOM", "NAME", "NOMBRE", "NOME", "NUME"
                            LigneEntete = LigneEntete & NomChamp & vbTab
                        Case Else
                            LigneEntete = LigneEntete & NomChamp & "_N_" & vbTab
                    End Select
                Else
                    LigneEntete = LigneEntete & NomChamp & vbTab
                End If

                Dim OctetLongueur() As Byte
                OctetLongueur = BR.ReadBytes(1)
                ' Read as a raw byte, so field lengths run from 0 to 255.
                LongueurVarDbf(NombreDeVariablesDbf) = OctetLongueur(0)
                entry1 = New String(BR.ReadChars(15))
                ' PeekChar returns the next byte as a number; when it is the 0x0D terminator it
                ' converts to the string "13" and ends the loop.
                CaractereSuivant = BR.PeekChar
            Loop Until CaractereSuivant = "13"

            ' Skips the 0x0D terminator and the deletion flag byte of the first record.
            BR.ReadChars(2)
            TextWriterDbf.writeline(Mid(LigneEntete, 1, Len(LigneEntete) - 1))
            For s = 1 To NombreEnregistrements
                LigneSortie = ""
                Dim t As Long
                For t = 1 To NombreDeVariablesDbf
                    Dim OctetsChamp() As Byte
                    ' Each value is read with its declared length. Spaces at both ends and any NUL
                    ' characters are then removed, so "  ABC " becomes "ABC".
                    OctetsChamp = BR.ReadBytes(LongueurVarDbf(t))
                    ValeurChamp = ""

                    EncodageDBF = UCase(EncodageDBF)
                    ValeurChamp = DecoderDBF(EncodageDBF, OctetsChamp)

                    ValeurChamp = LTrim(ValeurChamp)

                    ValeurChamp = RTrim(ValeurChamp)

                    ValeurChamp = Replace(ValeurChamp, Chr(0), "")
                    ' Character values get a leading apostrophe, mirroring the header's handling
                    ' of character fields.
                    If TypeVarDbf(t) = "C" Then
                        LigneSortie = LigneSortie & "'" & ValeurChamp & vbTab
                    Else
                        LigneSortie = LigneSortie & ValeurChamp & vbTab
                    End If
                Next t
                LigneSortie = Mid(LigneSortie, 1, Len(LigneSortie) - 1)
                ' Skips the flag byte before the next record; after the last record this consumes
                ' the following byte.
                BR.ReadChars(1)
                TextWriterDbf.writeline(LigneSortie)
            Next s

        Finally
            TextWriterDbf.close()
            TextWriterDbf.dispose()
            BR.Close()
            BR.Dispose()
        End Try

    End Sub

End Module
