Imports ClosedXML.Excel
Imports SpreadsheetLight

''' <summary>
''' Tasks 04 (Form7: typing the columns of a sheet), 05 (Form8: .txt or .csv to .xlsx) and 06
''' (Form8: .dbf to .txt and .xlsx), through the module procedures the forms' buttons call. The
''' values the dialogs and lists would hold are set on fresh instances of the program's forms, as
''' Form0's buttons give them. A message box would wait for a click: EnregistrerVariablesTypees
''' ends with one, so it is replaced by its writing steps; ConvertirPlusieursTxtCsv2Excel runs
''' with its messages answered.
''' </summary>
Public Class Form7Form8Tests

    Public Sub New()
        Text.Encoding.RegisterProvider(Text.CodePagesEncodingProvider.Instance)
    End Sub

    Private Shared Function NouveauDossier(Nom As String) As String
        Dim Dossier = Path.Combine(Path.GetTempPath(), "eclats_form7form8_" & Nom)
        If Directory.Exists(Dossier) Then Directory.Delete(Dossier, True)
        Directory.CreateDirectory(Dossier)
        Return Dossier
    End Function

    ''' <summary>A dBase III table: character fields padded with spaces, numbers right-aligned.</summary>
    Private Shared Sub EcrireDbf(Chemin As String, Champs As (Nom As String, Type As Char, Longueur As Byte)(), Enregistrements As Byte()())
        Using Flux As New FileStream(Chemin, FileMode.Create), W As New BinaryWriter(Flux)
            Dim LongueurEnregistrement = 1 + Champs.Sum(Function(c) CInt(c.Longueur))
            W.Write(CByte(3)) : W.Write(New Byte() {126, 1, 1})
            W.Write(Enregistrements.Length)
            W.Write(CShort(32 + 32 * Champs.Length + 1)) : W.Write(CShort(LongueurEnregistrement))
            W.Write(New Byte(19) {})
            For Each c In Champs
                Dim Descripteur(31) As Byte
                Text.Encoding.UTF8.GetBytes(c.Nom).CopyTo(Descripteur, 0)
                Descripteur(11) = AscW(c.Type) : Descripteur(16) = c.Longueur
                W.Write(Descripteur)
            Next
            W.Write(CByte(13))
            For Each e In Enregistrements
                W.Write(CByte(32)) : W.Write(e)
            Next
            W.Write(CByte(26))
        End Using
    End Sub

    Private Shared Function Champ(Texte As String, Longueur As Integer, Encodage As Text.Encoding, Optional ADroite As Boolean = False) As Byte()
        Dim Octets = Encodage.GetBytes(Texte)
        Dim Blancs = Enumerable.Repeat(CByte(32), Longueur - Octets.Length).ToArray()
        Return If(ADroite, Blancs.Concat(Octets), Octets.Concat(Blancs)).ToArray()
    End Function

    <Fact>
    Public Sub Tache04TypeLesColonnesColorieEtRelitLesTypes()
        Dim Chemin = Path.Combine(NouveauDossier("t04"), "stats.xlsx")
        ' A first sheet named like a new workbook's, then the sheet to type.
        Dim Doc As New SLDocument()
        Doc.SetCellValue(1, 1, "NOM") : Doc.SetCellValue(2, 1, "Bourg")
        Doc.AddWorksheet("Feuil1")
        Dim Entetes = {"CODE", "POP", "TAUX", "AUTRE"}
        For c = 0 To 3
            Doc.SetCellValue(1, c + 1, Entetes(c))
        Next
        Doc.SetCellValue(2, 1, "01001") : Doc.SetCellValue(2, 2, 776.0) : Doc.SetCellValue(2, 3, 3.5) : Doc.SetCellValue(2, 4, 1.5)
        Doc.SetCellValue(3, 1, "01002") : Doc.SetCellValue(3, 2, 2.5) : Doc.SetCellValue(3, 3, -1.25) : Doc.SetCellValue(3, 4, 2.0)
        ' Rows without a code, the last one too, and a column after a blank header.
        Doc.SetCellValue(4, 2, 5.0) : Doc.SetCellValue(5, 1, "01004") : Doc.SetCellValue(6, 3, 7.5)
        Doc.SetCellValue(1, 6, "NOTE") : Doc.SetCellValue(2, 6, "n1")
        Doc.SaveAs(Chemin)

        ' SelectDataAtyper: the chosen file, its document and its sheets in ListBox2.
        Eclats.My.MyProject.Forms.Form7 = Nothing
        Dim F7 = Eclats.My.MyProject.Forms.Form7
        FichierStatistiques = Chemin
        FichierStats = New SLDocument(Chemin)
        F7.ListBox2.Items.Add("Feuil1") : F7.ListBox2.SelectedIndex = 0
        TyperVariables()
        Assert.Equal(Entetes, F7.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        Assert.All(F7.ListView1.Items.Cast(Of ListViewItem), Sub(i) Assert.Equal(Color.Ivory, i.BackColor))

        ' What the radio buttons leave on the three typed rows; AUTRE stays untyped.
        Dim Types = {("_N_", Color.MistyRose), ("_Q_", Color.PaleGreen), ("_R_", Color.LightCyan)}
        For i = 0 To 2
            F7.ListView1.Items(i).Text &= Types(i).Item1
            F7.ListView1.Items(i).BackColor = Types(i).Item2
        Next
        ColorierVariablesTypees()
        ' EnregistrerVariablesTypees writes the names in the header row, saves and rebuilds the
        ' file, then ends with a message box: its writing steps.
        For i = 0 To F7.ListView1.Items.Count - 1
            FichierStats.SetCellValue(LigneDebutStats, i + 1, F7.ListView1.Items(i).Text)
        Next
        FichierStats.SaveAs(Chemin)
        ExcelCopyFile(Chemin, Chemin)

        Using Classeur As New XLWorkbook(Chemin)
            Assert.Equal({"Feuil1", "Sheet1"}, Classeur.Worksheets.Select(Function(w) w.Name).OrderBy(Function(n) n))
            Assert.Equal("Bourg", Classeur.Worksheet("Sheet1").Cell(2, 1).GetText())
            Dim Feuille = Classeur.Worksheet("Feuil1")
            Assert.Equal(5.0, Feuille.Cell(4, 2).GetDouble())
            Assert.Equal("01004", Feuille.Cell(5, 1).GetText())
            Assert.Equal(7.5, Feuille.Cell(6, 3).GetDouble())
            Assert.Equal("n1", Feuille.Cell(2, 6).GetText())
            Assert.Equal({"CODE_N_", "POP_Q_", "TAUX_R_", "AUTRE"}, Enumerable.Range(1, 4).Select(Function(c) Feuille.Cell(1, c).GetString()))
            For c = 1 To 3
                Assert.Equal(Types(c - 1).Item2.ToArgb(), Feuille.Cell(2, c).Style.Fill.BackgroundColor.Color.ToArgb())
            Next
            Assert.Equal(Color.Ivory.ToArgb(), Feuille.Cell(2, 4).Style.Fill.BackgroundColor.Color.ToArgb())
            Assert.Equal("01001", Feuille.Cell(2, 1).GetText())
            ' Counts are whole numbers rounded away from zero, ratios stay as they are, and an
            ' untyped column becomes text with the culture's decimal separator.
            Assert.Equal(776.0, Feuille.Cell(2, 2).GetDouble())
            Assert.Equal(3.0, Feuille.Cell(3, 2).GetDouble())
            Assert.Equal(-1.25, Feuille.Cell(3, 3).GetDouble())
            Assert.Equal(XLDataType.Text, Feuille.Cell(2, 4).DataType)
            Assert.Equal(Replace("1.5", ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), Feuille.Cell(2, 4).GetText())
        End Using

        ' Opening the file again lists the columns with their types.
        FichierStats = New SLDocument(Chemin)
        TyperVariables()
        Assert.Equal({"CODE_N_", "POP_Q_", "TAUX_R_", "AUTRE"}, F7.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        Assert.Equal({Color.MistyRose, Color.PaleGreen, Color.LightCyan, Color.Ivory}, F7.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.BackColor))
    End Sub

    <Fact>
    Public Sub Tache05ConvertitUnFichierPointVirguleEtUnFichierTabulationEnMemesCellules()
        Dim Dossier = NouveauDossier("t05")
        Dim Lignes = {({"CODE", "NOM", "POP", "TAUX"}), ({"01001", "Abergement-Clémenciat", "776", "3.5"}), ({"01002", "Ambérieux", "248", "-1.25"})}
        ' Each file ends with a blank line.
        File.WriteAllText(Path.Combine(Dossier, "pv.csv"), String.Join(vbCrLf, Lignes.Select(Function(l) String.Join(";", l))) & vbCrLf & vbCrLf)
        File.WriteAllText(Path.Combine(Dossier, "tab.txt"), String.Join(vbCrLf, Lignes.Select(Function(l) String.Join(vbTab, l))) & vbCrLf & vbCrLf)

        ' Form8 after "Valider l'encodage": the default encoding, the header's columns with CODE
        ' and NOM ticked as text. CheckBox1 is ticked as ConvertirPlusieursTxtCsv2Excel runs it,
        ' which leaves out the closing message box.
        Eclats.My.MyProject.Forms.Form8 = Nothing
        Dim F8 = Eclats.My.MyProject.Forms.Form8
        F8.ListBox1.Items.Add("00000 " & RechercheResource("T0254")) : F8.ListBox1.SelectedIndex = 0
        F8.CheckedListBox1.Items.AddRange(Lignes(0))
        F8.CheckedListBox1.SetItemChecked(0, True) : F8.CheckedListBox1.SetItemChecked(1, True)
        F8.CheckBox1.Checked = True
        For Each Fichier In {"pv.csv", "tab.txt"}
            FichierAOuvrir = Path.Combine(Dossier, Fichier)
            RepertoireTexte = Dossier
            F8.RadioButton2.Checked = Fichier.EndsWith(".csv")
            F8.RadioButton3.Checked = Fichier.EndsWith(".txt")
            F8.TextBox2.Text = Path.GetFileNameWithoutExtension(Fichier)
            F8.TextBox3.Text = F8.TextBox2.Text
            ConvertirUnSeulTxtCsv2Excel()
        Next

        Assert.False(File.Exists(Path.Combine(Dossier, "temp.txt")))
        Using PointVirgule As New XLWorkbook(Path.Combine(Dossier, "pv.xlsx")), Tabulation As New XLWorkbook(Path.Combine(Dossier, "tab.xlsx"))
            Assert.Equal("pv", PointVirgule.Worksheet(1).Name)
            Dim A = PointVirgule.Worksheet(1)
            Dim B = Tabulation.Worksheet(1)
            For l = 1 To 3
                For c = 1 To 4
                    Assert.Equal(A.Cell(l, c).Value, B.Cell(l, c).Value)
                Next
            Next
            Assert.Equal("01001", A.Cell(2, 1).GetText())
            Assert.Equal("Abergement-Clémenciat", A.Cell(2, 2).GetText())
            Assert.Equal(776.0, A.Cell(2, 3).GetDouble())
            Assert.Equal(-1.25, A.Cell(3, 4).GetDouble())
            Assert.True(A.Cell(4, 1).IsEmpty())
        End Using

        ' Every .csv of the folder into one workbook (CheckBox2): an empty file is passed over
        ' with a message.
        File.WriteAllText(Path.Combine(Dossier, "vide.csv"), "")
        FichierAOuvrir = Path.Combine(Dossier, "pv.csv")
        F8.RadioButton2.Checked = True : F8.RadioButton3.Checked = False
        F8.CheckBox2.Checked = True
        FermerMessages(AddressOf ConvertirPlusieursTxtCsv2Excel)
        Using Classeur As New XLWorkbook(Path.Combine(Dossier, RechercheResource("T0271") & ".xlsx"))
            Assert.Equal({"pv"}, Classeur.Worksheets.Select(Function(w) w.Name))
            Assert.Equal(-1.25, Classeur.Worksheet(1).Cell(3, 4).GetDouble())
        End Using
        ' "Valider" on the empty file lists one empty column.
        FichierAOuvrir = Path.Combine(Dossier, "vide.csv")
        GetType(Form8).GetMethod("Button4_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F8, {Nothing, EventArgs.Empty})
        Assert.Equal({"X"}, F8.CheckedListBox1.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub Tache06ConvertitUnDbfEnTexteEtEnClasseurAvecSesAccents()
        Dim Dossier = NouveauDossier("t06")
        Dim Dbf = Path.Combine(Dossier, "communes.dbf")
        Dim W1252 = Text.Encoding.GetEncoding(1252)
        EcrireDbf(Dbf, {("CODE", "C"c, CByte(5)), ("NOM", "C"c, CByte(25)), ("POP", "N"c, CByte(8)), ("TAUX", "N"c, CByte(6))},
                  {Champ("01001", 5, W1252).Concat(Champ("Abergement-Clémenciat", 25, W1252)).Concat(Champ("776", 8, W1252, True)).Concat(Champ("3.50", 6, W1252, True)).ToArray(),
                   Champ("01002", 5, W1252).Concat(Champ("Ambérieux", 25, W1252)).Concat(Champ("248", 8, W1252, True)).Concat(Champ("-1.25", 6, W1252, True)).ToArray()})

        ' Form8 after the .dbf is opened and 1252 chosen in the encoding list.
        Eclats.My.MyProject.Forms.Form8 = Nothing
        Dim F8 = Eclats.My.MyProject.Forms.Form8
        F8.ListBox1.Items.Add("00000 " & RechercheResource("T0254"))
        F8.ListBox1.Items.Add("1252 Windows-1252") : F8.ListBox1.SelectedIndex = 1
        EncodageDBF = "1252"
        FichierAOuvrir = Dbf
        RepertoireTexte = Dossier
        F8.TextBox2.Text = "communes" : F8.TextBox3.Text = "communes"
        ConvertirDbf2Txt()
        ConvertirTxt2Xlsx()

        ' Character fields get "_N_" unless named like NOM, and their values a leading apostrophe.
        Assert.Equal({"CODE_N_" & vbTab & "NOM" & vbTab & "POP" & vbTab & "TAUX",
                      "'01001" & vbTab & "'Abergement-Clémenciat" & vbTab & "776" & vbTab & "3.50",
                      "'01002" & vbTab & "'Ambérieux" & vbTab & "248" & vbTab & "-1.25"},
                     File.ReadAllLines(Path.Combine(Dossier, "communes.txt"), Text.Encoding.Default))
        Using Classeur As New XLWorkbook(Path.Combine(Dossier, "communes.xlsx"))
            Dim Feuille = Classeur.Worksheet("communes")
            Assert.Equal("CODE_N_", Feuille.Cell(1, 1).GetText())
            Assert.Equal("01001", Feuille.Cell(2, 1).GetText())
            Assert.Equal("Abergement-Clémenciat", Feuille.Cell(2, 2).GetText())
            Assert.Equal("Ambérieux", Feuille.Cell(3, 2).GetText())
            Assert.Equal(776.0, Feuille.Cell(2, 3).GetDouble())
            Assert.Equal(-1.25, Feuille.Cell(3, 4).GetDouble())
        End Using
    End Sub

    ''' <summary>
    ''' The first entry of the encoding list ("00000", code 0) stands for the system's encoding; code
    ''' 0 must not reach Encoding.GetEncoding, which asks Windows for its code page.
    ''' </summary>
    <Fact>
    Public Sub EntreeParDefautDecodeAvecLEncodageDuSysteme()
        Dim Dossier = NouveauDossier("t06d")
        Dim Dbf = Path.Combine(Dossier, "noms.dbf")
        Dim Octets = Champ("Ambérieux", 12, Text.Encoding.UTF8)
        ' A field name of two-byte UTF-8 characters keeps the header's fixed offsets.
        EcrireDbf(Dbf, {("LIBELLÉ", "C"c, CByte(12))}, {Octets})

        Eclats.My.MyProject.Forms.Form8 = Nothing
        Dim F8 = Eclats.My.MyProject.Forms.Form8
        F8.ListBox1.Items.Add("00000 " & RechercheResource("T0254")) : F8.ListBox1.SelectedIndex = 0
        EncodageDBF = "00000"
        FichierAOuvrir = Dbf
        ConvertirDbf2Txt()

        Assert.Equal({"LIBELLÉ_N_", "'" & Text.Encoding.Default.GetString(Octets).Trim()},
                     File.ReadAllLines(Path.Combine(Dossier, "noms.txt"), Text.Encoding.Default))
        ' The preview of the records reads the same header.
        GetType(Form8).GetMethod("LireDicoVariablesDBF", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F8, {"00000"})
        Assert.Equal({"LIBELLÉ"}, NomVarDbf.Skip(1))
        Assert.Equal(Text.Encoding.Default.GetString(Octets).Trim(), F8.CheckedListBox1.Items(1))
    End Sub

End Class
