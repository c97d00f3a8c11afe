Imports SpreadsheetLight

''' <summary>
''' Tasks 01, 02 and 03 through Module1 as Form1's handlers drive it: the dialogs' values are set
''' by hand, the lists are chosen on the program's default Form1 instance (whose handlers then
''' run), and the written workbooks are read back.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder under the temp path, since xUnit builds a new instance of the
    ''' class for every test; the module globals set below point the run at this folder, so written
    ''' workbooks land here.
    ''' </summary>
    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "eclats_form1_" & Guid.NewGuid().ToString("N"))
    Private F As Form1

    ''' <summary>
    ''' Translations must be loaded before any test, because Module1 and the tests themselves look
    ''' texts up through RechercheResource.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Dossier)
        ' Module1 looks texts up (T0054 names the columns to drop).
        ChargerTraductions()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A recursive delete removes every workbook a run wrote, the REG_ files included, so
        ' nothing leaks into the next test's folder.
        Directory.Delete(Dossier, True)
    End Sub

    ''' <summary>Writes a one-sheet workbook; a cell is a number when it parses as one, except codes.</summary>
    Private Function Classeur(Nom As String, Feuille As String, ParamArray Lignes As String()) As String
        ' Row i of Lignes becomes sheet row i + 1, since SpreadsheetLight counts from 1; cells are
        ' split on semicolons.
        Dim Chemin = Path.Combine(Dossier, Nom)
        Dim Doc As New SLDocument()
        ' A new SLDocument holds one sheet named Sheet1; renaming it gives the sheet name that
        ' later appears in the outputs.
        Doc.RenameWorksheet("Sheet1", Feuille)
        For i = 0 To Lignes.Length - 1
            Dim Cellules = Lignes(i).Split(";"c)
            For j = 0 To Cellules.Length - 1
                Dim Nombre As Double
                ' Header row (i = 0), code column (j = 0) and any cell starting with 0 stay text,
                ' so "01001" and DEP "01" keep their leading zero while "84" and "10" become
                ' numbers.
                If i > 0 AndAlso j > 0 AndAlso Cellules(j).Length > 0 AndAlso Cellules(j)(0) <> "0"c AndAlso Double.TryParse(Cellules(j), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Nombre) Then
                    Doc.SetCellValue(i + 1, j + 1, Nombre)
                ElseIf Cellules(j) <> "" Then
                    Doc.SetCellValue(i + 1, j + 1, Cellules(j))
                End If
            Next
        Next
        Doc.SaveAs(Chemin)
        Return Chemin
    End Function

    Private Function Statistiques() As String
        ' Commune 01003 has no rate, which the aggregation test uses to show blanks are left out
        ' of a mean.
        Return Classeur("stats.xlsx", "Donnees",
                        "CODGEO;NOM;POPULATION;TAUXCHOM",
                        "01001;Ambérieu;100;10",
                        "01002;Ambronay;300;20",
                        "01003;Arbent;50;",
                        "75056;Paris;2000;8",
                        "13055;Marseille;800;12",
                        "13001;Aix;200;6")
    End Function

    ''' <summary>A fresh default Form1, set as Form0 sets it for the task.</summary>
    Private Sub OuvrirForm1(CodesEnPlus As Boolean, Agregation As Boolean)
        ' Disposing the default instance makes the next My.Forms access build a new Form1, so no
        ' selection from an earlier test survives.
        Eclats.My.MyProject.Forms.Form1.Dispose()
        F = Eclats.My.MyProject.Forms.Form1
        YaFichierCodes = CodesEnPlus
        ' Module globals outlive the form, so they are reset here before each run.
        Stopper = False
        ' RadioButton2 chooses aggregation (task 01, one REG_.xlsx) and RadioButton1 splitting
        ' (one file per value).
        F.RadioButton1.Checked = Not Agregation
        F.RadioButton2.Checked = Agregation
        F.CheckBox4.Visible = Agregation
    End Sub

    ''' <summary>Task 02 or 01 up to the run: codes workbook, sheet, REG, ticks, statistics workbook, sheet.</summary>
    Private Sub PreparerAvecCodes(Agregation As Boolean, Codes As String, ParamArray Cochees As String())
        ' Order matters: each list is filled by the handler of the one chosen before it, from
        ' sheet to column to values.
        OuvrirForm1(True, Agregation)
        FichierCodification = Codes
        RepertoireCodification = Dossier
        ListeFeuillesCodes()
        F.ListBox1.SelectedIndex = 0
        ' Choosing REG fills CheckedListBox6 with REG's distinct values, here 11, 84 and 93.
        F.ListBox2.SelectedItem = "REG"
        For Each Modalite In Cochees
            ' IndexOf gives -1 for a value not in the list, so every Cochees value must be one of
            ' REG's values.
            F.CheckedListBox6.SetItemChecked(F.CheckedListBox6.Items.IndexOf(Modalite), True)
        Next
        FichierStatistiques = Statistiques()
        RepertoireStatistiques = Dossier
        ListeFeuillesStatistiques()
        F.ListBox3.SelectedIndex = 0
        ' The ticked column is treated as a ratio: its output header ends in _R_, while the
        ' unticked POPULATION gets _Q_.
        F.CheckedListBox2.SetItemChecked(F.CheckedListBox2.Items.IndexOf("TAUXCHOM"), True)
    End Sub

    Private Function CodesCommunes() As String
        ' The first code row is the only one of region 11. A column without a header comes before
        ' REG and PMUN.
        Return Classeur("codes.xlsx", "Communes", "CODGEO;DEP;;REG;PMUN",
                        "75056;75;;11;2000", "01001;01;;84;100", "01002;01;;84;300", "01003;01;;84;50",
                        "13055;13;;93;800", "13001;13;;93;200")
    End Function

    ''' <summary>Column 1 of rows 2.. of the workbook's first sheet.</summary>
    Private Function CodesLus(Nom As String) As List(Of String)
        Dim Doc As New SLDocument(Path.Combine(Dossier, Nom))
        Dim Liste As New List(Of String)
        Dim Ligne = 2
        ' Reading stops at the first empty cell in column 1; the list is then sorted, so the
        ' written row order does not matter.
        While Doc.GetCellValueAsString(Ligne, 1) <> ""
            Liste.Add(Doc.GetCellValueAsString(Ligne, 1))
            Ligne += 1
        End While
        Liste.Sort()
        Return Liste
    End Function

    <Fact>
    Public Sub Tache02EcritUnClasseurParRegionCocheeAvecSesSeulesLignes()
        PreparerAvecCodes(False, CodesCommunes(), "11", "84")
        Assert.Equal({"11", "84", "93"}, F.CheckedListBox6.Items.Cast(Of Object).Select(Function(o) o.ToString))
        ' CODGEO is preselected in ListBox5, the column both workbooks are matched on.
        Assert.Equal("CODGEO", F.ListBox5.SelectedItem)
        FermerMessages(AddressOf FusionCodes_puis_Eclatement_ou_Agregation)

        ' Commune 75056 is the only one of region 11.
        Assert.Equal({"75056"}, CodesLus("REG_11_.xlsx"))
        Assert.Equal({"01001", "01002", "01003"}, CodesLus("REG_84_.xlsx"))
        ' Region 93 was not ticked, so it gets no file.
        Assert.False(File.Exists(Path.Combine(Dossier, "REG_93_.xlsx")))
        Assert.False(File.Exists(Path.Combine(Dossier, "Temp.xlsx")))
        Dim Doc As New SLDocument(Path.Combine(Dossier, "REG_84_.xlsx"))
        Assert.Equal({"Donnees"}, Doc.GetSheetNames())
        Assert.Equal("POPULATION_Q_", Doc.GetCellValueAsString(1, 3))
        Assert.Equal("TAUXCHOM_R_", Doc.GetCellValueAsString(1, 4))
    End Sub

    <Fact>
    Public Sub UnSecondLancementDansLaMemeSessionEcritLesMemesFichiers()
        ' Files are deleted after each pass, so the second pass passes only if it writes all three
        ' files again.
        For Passage = 1 To 2
            PreparerAvecCodes(False, CodesCommunes(), "11", "84", "93")
            FermerMessages(AddressOf FusionCodes_puis_Eclatement_ou_Agregation)
            For Each Modalite In {"11", "84", "93"}
                Dim Nom = Path.Combine(Dossier, "REG_" & Modalite & "_.xlsx")
                Assert.True(File.Exists(Nom), "passage " & Passage & " : " & Nom)
                File.Delete(Nom)
            Next
        Next
    End Sub

    ''' <summary>
    ''' LIBGEO is moved to column 2 and renamed NOM, and the two columns whose header holds the
    ''' T0054 word are dropped, before REG is chosen.
    ''' </summary>
    <Fact>
    Public Sub Tache03EcritUnClasseurParModaliteDUneColonneDeLaFeuille()
        ' No codes workbook: task 03 splits the statistics sheet by one of its own columns.
        OuvrirForm1(False, False)
        FichierStatistiques = Classeur("stats03.xlsx", "Donnees",
                                       "CODGEO;REG;" & RechercheResource("T0054") & "_2023;LIBGEO;" & RechercheResource("T0054") & "_2024;POPULATION;TAUXCHOM",
                                       "01001;84;x;Ambérieu;x;100;10",
                                       "75056;11;x;Paris;x;2000;8",
                                       "01002;84;x;Ambronay;x;300;20",
                                       "13055;93;x;Marseille;x;800;12")
        RepertoireStatistiques = Dossier
        ListeFeuillesStatistiques()
        F.ListBox3.SelectedIndex = 0
        F.ListBox2.SelectedItem = "REG"
        Assert.Equal({"11", "84", "93"}, F.CheckedListBox6.Items.Cast(Of Object).Select(Function(o) o.ToString))
        ' Indexes 0 and 1 are 11 and 84, in the sorted order asserted just above.
        F.CheckedListBox6.SetItemChecked(0, True)
        F.CheckedListBox6.SetItemChecked(1, True)
        ' CheckBox2 adds a .txt beside each workbook, checked further down with REG_84_.txt.
        F.CheckBox2.Checked = True
        FermerMessages(AddressOf FusionCodes_puis_Eclatement_ou_Agregation)

        Assert.Equal({"75056"}, CodesLus("REG_11_.xlsx"))
        Assert.Equal({"01001", "01002"}, CodesLus("REG_84_.xlsx"))
        ' With no column ticked as a ratio, POPULATION comes out with _Q_.
        Assert.Equal({"CODGEO", "NOM", "REG", "POPULATION_Q_"}, Enumerable.Range(1, 4).Select(Function(c) New SLDocument(Path.Combine(Dossier, "REG_84_.xlsx")).GetCellValueAsString(1, c)))
        Assert.True(File.Exists(Path.Combine(Dossier, "REG_84_.txt")))
        Assert.False(File.Exists(Path.Combine(Dossier, "REG_93_.xlsx")))
    End Sub

    <Fact>
    Public Sub Tache01EcritUneLigneParRegionCocheeAvecLaPopulationSommee()
        ' Aggregation with regions 11 and 84 gives one workbook with one row per ticked region.
        PreparerAvecCodes(True, CodesCommunes(), "11", "84")
        FermerMessages(AddressOf FusionCodes_puis_Eclatement_ou_Agregation)

        Assert.False(File.Exists(Path.Combine(Dossier, "Temp.csv")))
        Dim Doc As New SLDocument(Path.Combine(Dossier, "REG_.xlsx"))
        Assert.Equal({"Donnees"}, Doc.GetSheetNames())
        ' The empty fifth header shows no column follows TAUXCHOM_R_.
        Assert.Equal({"REG", "NOM", "POPULATION_Q_", "TAUXCHOM_R_", ""}, Enumerable.Range(1, 5).Select(Function(c) Doc.GetCellValueAsString(1, c)))
        ' Region 11 holds only Paris, so its name is kept and its values pass through unchanged.
        Assert.Equal({"11", "Paris", "2000", "8"}, Enumerable.Range(1, 4).Select(Function(c) Doc.GetCellValueAsString(2, c)))
        ' Names differ within region 84; the empty rate of 01003 is left out of the mean.
        Assert.Equal({"84", "", "450", "15"}, Enumerable.Range(1, 4).Select(Function(c) Doc.GetCellValueAsString(3, c)))
        ' Region 93 was not ticked, so no third data row exists.
        Assert.Equal("", Doc.GetCellValueAsString(4, 1))
    End Sub

    <Fact>
    Public Sub AgregationPondereLesRatiosParLeChampDeListBox4EtRetireLesColonnesCochees()
        PreparerAvecCodes(True, CodesCommunes(), "84", "93")
        ' PMUN becomes the weight for ratio columns in place of a plain mean.
        F.ListBox4.SelectedItem = "PMUN"
        ' Ticking NOM in CheckedListBox3 removes that column from the output.
        F.CheckedListBox3.SetItemChecked(F.CheckedListBox3.Items.IndexOf("NOM"), True)
        FermerMessages(AddressOf FusionCodes_puis_Eclatement_ou_Agregation)

        Dim Doc As New SLDocument(Path.Combine(Dossier, "REG_.xlsx"))
        Assert.Equal({"REG", "POPULATION_Q_", "TAUXCHOM_R_", ""}, Enumerable.Range(1, 4).Select(Function(c) Doc.GetCellValueAsString(1, c)))
        ' 84: (10 x 100 + 20 x 300) / 400; 93: (12 x 800 + 6 x 200) / 1000.
        Assert.Equal({"84", "450", "17.5"}, Enumerable.Range(1, 3).Select(Function(c) Doc.GetCellValueAsString(2, c)))
        ' Population 93 sums to 800 + 200 = 1000; the sum is unaffected by the weighting.
        Assert.Equal({"93", "1000", "10.8"}, Enumerable.Range(1, 3).Select(Function(c) Doc.GetCellValueAsString(3, c)))
    End Sub

End Class
