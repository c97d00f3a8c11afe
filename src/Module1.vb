Imports System.IO

Module Module1
    '
    '   PROGRAMME ECLATS
    '

    Public ControleBoutonQuitter As Long = 0
    Public CheminMesDocuments As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments 'Le chemin vers documents sera utilisé plusieurs fois
    Public CheminMesDocumentsRennodex As String = CheminMesDocuments & "\Eclats alias\"

    Public TraitementEnCours As String 'Nom du traitement en cours

    'Variables de travail pour la procédure Eclatement
    Public LongueurVarTxt() As Long
    ''' <summary>
    ''' Codes rows start at 1: column 1 holds the code, 2 the category, 3 the value of the second
    ''' chosen column.
    ''' </summary>
    Public Codes(,) As String
    Public FichierCodes As SpreadsheetLight.SLDocument
    Public FichierStats As SpreadsheetLight.SLDocument
    Public FichierSortie As SpreadsheetLight.SLDocument
    Public FichierCopie As SpreadsheetLight.SLDocument 'Utilisé pour effectuer des copies mais aussi pour des nuages de points
    Public LigneDebutCodes As Integer
    Public nLignesCodes As Integer
    Public ListeModal As New List(Of String)
    Public kModal As Integer
    Public nLignesStats As Integer
    Public LigneDebutStats As Integer
    Public NumColFichierStat As Integer
    Public NomColFichierStat() As String
    Public FichierCodification As String
    Public FichierStatistiques As String
    Public RepertoireStatistiques As String
    Public RepertoireCodification As String
    Public Stopper As Boolean
    Public NumLignesFichierStat As Long
    ''' <summary>
    ''' TabMerge is indexed by statistics row number; each entry is the category of that row, or
    ''' empty.
    ''' </summary>
    Public TabMerge() As String


    Public TabDbf(,) As String  'Sauvegarde encodage en utf8 pour conserver les accents
    Public NombreEnregistrementsDBF As Long
    Public NombreDeVariablesDbf As Long
    Public Modalites() As String
    Public nModalites As Long
    Public HeaderDBF() As Byte
    Public nBytesHeaderDbf As Long
    Public LongueurVarDbf() As Long
    Public NomVarDbf() As String
    Public TypeVarDbf() As String

    ''' <summary>
    ''' Declared without a type, so it is an Object. The code compares it with False.
    ''' </summary>
    Public YaFichierCodes
    Public YaFichierDBF As Boolean


    'Variables spécifiques à la procédure Coder
    Public GeoMinX As Double
    Public GeoMaxX As Double
    Public GeoMinY As Double
    Public GeoMaxY As Double
    Public ModeSelection As String 'Intersection, Inclusion, Barycentre
    Public ConversionAIDirecte As Boolean
    Public ListeCodes() As String
    Public ListeMulti() As String
    Public NbElementsListeMulti As Long
    Public NomFichierListeCode As String
    Public YaMulti As Boolean

    Public TypeVarTxt() As String
    Public NomVarTxt() As String

    Public NomFichierShp As String
    Public NomFichierDbf As String
    Public NomFichierShx As String
    Public NomFichierPrj As String
    Public RepertoireDestination As String
    Public NomCourtFichierEntree As String
    Public NomCouvertureACreer As String


    'Variables officielles pour le raccord shape / modalités
    Public RepertoireOrigine As String
    Public NomFichierOrigine As String
    Public FichierSHP As String
    Public NomCouverture As String
    Public nRessource As Long

    'Langue de l'application Short Culture Name fr-FR, sp-ES etc...
    Public LangueShort As String

    'Répertoire de sortie pour traitement AI
    Public DossierSortieAI As String

    Public VersionDeWindows As String 'Version du système d'exploitation

    Public TypeConversionGPKG As String 'choix entre aucune, QML ou SLD pour la conversion en GPKG


    ''' <summary>
    ''' Bounds 0 to 10000 give 10001 slots.
    ''' </summary>
    Public ResourceTraduction(10000) As String 'Donne le texte de la resource souhaitée suivant la langue choisie

    ''' <summary>
    ''' Opens the code workbook and lists its sheets. On failure it shows the error, closes Form1
    ''' and shows Form0 again.
    ''' </summary>
    Public Sub ListeFeuillesCodes()
        ' Faire une liste des feuilles de calcul
        Try
            FichierCodes = New SpreadsheetLight.SLDocument(FichierCodification)
        Catch ex As Exception
            MsgBox(ex.Message, vbCritical, "Eclats")
            ' The error path used everywhere in this module hides and disposes Form1, then returns
            ' to Form0; DoEvents lets both forms repaint.
            Form1.Hide()
            Form1.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()
            Exit Sub
        End Try
        Dim ListeCodes As List(Of String) = FichierCodes.GetSheetNames()

        For Each item In ListeCodes
            Form1.ListBox1.Items.Add(item.ToString)
        Next

        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Precondition: FichierCodes is open and a sheet is selected in ListBox1. Header row
    ''' LigneDebutCodes (1) holds the column names.
    ''' </summary>
    Public Sub LireNomsVariablesDansFeuilleCodes()
        ' Cette procédure remplit les listBox des noms de variables pour les modalités du fichier codage
        '
        FichierCodes.SelectWorksheet(Form1.ListBox1.SelectedItem.ToString)

        ' Trouver le nombre de colonnes puis le nombre de lignes n'est pas obligatoire
        nLignesCodes = Nothing
        Dim nColsCodes As Integer = Nothing
        LigneDebutCodes = 1
        Excel_nCols_nLignes(nLignesCodes, nColsCodes, FichierCodes)

        Dim StatsII, RefCodeII As String
        Form1.ListBox2.Items.Clear()
        Form1.ListBox4.Items.Clear()
        Form1.ListBox5.Items.Clear()
        Form1.CheckedListBox6.Items.Clear()

        Dim inullcount As Integer = 0
        ' DerniereColonneEntete is the column of the last non-empty header found from column 2, or 1. ListBox5
        ' then reads columns 1 through it. Example: headers in columns 1 to 4 give DerniereColonneEntete = 4.
        Dim DerniereColonneEntete As Integer = 1

        For i = 2 To nColsCodes
            ' Remplir les listes codes des statistiques (LB2) et celles des couvertures (LB4)
            StatsII = FichierCodes.GetCellValueAsString(LigneDebutCodes, i)
            ' ListBox2 and ListBox4 always get the same items.
            If StatsII <> "" Then
                Form1.ListBox2.Items.Add(StatsII)
                Form1.ListBox4.Items.Add(StatsII)
                DerniereColonneEntete = i
                inullcount = 0
            Else
                inullcount += 1
            End If
            ' The header scan stops after five empty header cells in a row. A non-empty cell
            ' resets the count.
            If inullcount = 5 Then
                Exit For
            End If
        Next

        ' Remplir la liste codes des couvertures (LB5)
        For i = 1 To DerniereColonneEntete
            RefCodeII = FichierCodes.GetCellValueAsString(LigneDebutCodes, i)
            If RefCodeII <> "" Then
                Form1.ListBox5.Items.Add(RefCodeII)
            End If
        Next

    End Sub

    Public Sub ListeFeuillesStatistiques()
        ' Cette procédure remplit le ListBox des noms des feuilles d'un classeur
        '
        ' Faire une liste des feuilles de calcul
        Try
            FichierStats = New SpreadsheetLight.SLDocument(FichierStatistiques)
        Catch ex As Exception
            MsgBox(ex.Message, vbCritical, "Eclats")
            Form1.Hide()
            Form1.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()
            Exit Sub
        End Try
        Dim ListeStats As List(Of String) = FichierStats.GetSheetNames()

        For Each item In ListeStats
            Form1.ListBox3.Items.Add(item.ToString)
        Next
        Application.DoEvents()

        Form1.Label6.Hide() 'Label6 est le message : pas de fichier de polygones
        If Form1.RadioButton2.Checked Then
            Form1.Label28.Top = Form1.Label16.Top 'label28 est le message : fichier de polygones OK mais champ manquant
            Form1.Label28.Left = Form1.Label16.Left
            Form1.Panel7.Top = Form1.Panel5.Top
            Form1.Panel7.Left = Form1.Panel5.Left
            Form1.Panel7.Visible = True
            Form1.Label28.Visible = True
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Precondition: FichierStats is open and a sheet is selected in ListBox3. It edits the sheet
    ''' in memory (moves LIBGEO to column 2, drops columns, renames LIBGEO to NOM) and fills the
    ''' column lists.
    ''' </summary>
    Public Sub LireNomsVariablesDansFeuilleStatistiques()
        ' Cette procédure remplit les listBox des noms de variables présents dans le fichier statistiques

        FichierStats.SelectWorksheet(Form1.ListBox3.SelectedItem.ToString)

        ' Trouver le nombre de colonnes puis le nombre de lignes n'est pas obligatoire
        nLignesStats = Nothing
        Dim nColsStats As Integer = Nothing
        Excel_nCols_nLignes(nLignesStats, nColsStats, FichierStats)

        Dim NomColStats As String
        ' TabColumns is indexed from 1 to match sheet columns; slot 0 stays empty.
        Dim TabColumns(nColsStats) As String

        'Charger les noms de colonnes dans un tableau
        LigneDebutStats = 1
        For j = 1 To nColsStats
            NomColStats = FichierStats.GetCellValueAsString(LigneDebutStats, j)
            TabColumns(j) = NomColStats
        Next

        'Sélectionner Code seulement (colonne 1) dans la liste 5
        For i = 0 To Form1.ListBox5.Items.Count - 1
            ' Preselects in ListBox5 the entry equal to the first header of the statistics sheet.
            If Form1.ListBox5.Items(i).ToString = TabColumns(1) Then
                Form1.ListBox5.SetSelected(i, True)
                Exit For
            End If
        Next
        Application.DoEvents()

        ' * déplacer la colonne LIBGEO en deuxième position
        ' * supprimer les colonnes dont le nom contient le mot valider ou similaire

        For j = 1 To nColsStats
            ' si le nom de colonne est LIBGEO, le placer en deuxième colonne
            If TabColumns(j) = "LIBGEO" And Not j = 2 Then
                ' InsertColumn shifts the old column j to j + 1, so that is the one copied into
                ' column 2 and then deleted. Example: LIBGEO at column 5 moves to 6, is copied to
                ' 2, and column 6 is removed.
                FichierStats.InsertColumn(2, 1)
                FichierStats.CopyColumn(j + 1, 2)
                FichierStats.DeleteColumn(j + 1, 1)
            End If
        Next

        ' Removes every column whose header contains the localized text of resource T0054. The
        ' headers are read as the move above left them, from the right so that a removal does not
        ' shift the columns still to test.
        For j = nColsStats To 1 Step -1
            ' si le nom de colonne contient le mot valider (ou validé ou encore valid éé) il est supprimé
            If InStr(1, FichierStats.GetCellValueAsString(LigneDebutStats, j), ShapeSelection.RechercheResource("T0054")) > 0 Then
                FichierStats.DeleteColumn(j, 1)
            End If
        Next

        ' Headers are read again because the insert and delete steps above shifted column
        ' positions.
        For j = 1 To nColsStats
            TabColumns(j) = FichierStats.GetCellValueAsString(LigneDebutStats, j)
        Next

        ' Trouver la dernière colonne non vide - en partant de la fin
        Dim nColsStatsJ As Integer = 0

        ' The last non-empty header is searched from the right, so the lists stop at that column.
        For j = nColsStats To 1 Step -1
            If TabColumns(j) <> "" Then
                nColsStatsJ = j
                Exit For
            End If
        Next

        ' Remplir la ListBox des noms de variables des statistiques et le control listBox
        For j = 2 To nColsStatsJ
            If TabColumns(j) = "LIBGEO" Then
                ' Modifier le libellé LIBGEO en NOM
                TabColumns(j) = "NOM"
                ' The rename to NOM is made in memory only; the file on disk keeps LIBGEO.
                FichierStats.SetCellValue(LigneDebutStats, j, "NOM")
            End If
            Form1.CheckedListBox1.Items.Add(TabColumns(j))
            Form1.CheckedListBox2.Items.Add(TabColumns(j))
            Form1.CheckedListBox3.Items.Add(TabColumns(j))
            ' Without a code file, ListBox2 is filled from the statistics headers, giving the
            ' index mapping used when splitting without codes.
            If YaFichierCodes = False Then
                Form1.ListBox2.Items.Add(TabColumns(j))
            End If
        Next
        Application.DoEvents()

        ' Headers already carrying a tag are pre-ticked: _N_ in the first list, _R_ in the second.
        For j = 0 To Form1.CheckedListBox1.Items.Count - 1
            ' Charger les colonnes des valeurs numériques de Nxx
            Dim stat As String = Form1.CheckedListBox1.Items.Item(j).ToString
            If InStr(stat, "_N_") > 0 Then
                Form1.CheckedListBox1.SetItemChecked(j, True)
            End If
        Next
        For j = 0 To Form1.CheckedListBox2.Items.Count - 1
            ' Charger les colonnes des valeurs Ration et diverses de R_xx
            Dim stat As String = Form1.CheckedListBox2.Items.Item(j).ToString
            If InStr(stat, "_R_") > 0 Then
                Form1.CheckedListBox2.SetItemChecked(j, True)
            End If
        Next

        ' In this mode, CheckedListBox3 pre-ticks every column tagged _N_ or _R_.
        If Form1.RadioButton2.Checked Then
            For j = 0 To Form1.CheckedListBox3.Items.Count - 1
                ' Charger les colonnes des valeurs numériques de Nxx
                ' Charger les colonnes des valeurs Ration et diverses de R_xx
                ' pour les couvertures de polygones pas de code REG ou DEP numériques
                Dim stat As String = Form1.CheckedListBox3.Items.Item(j).ToString
                If InStr(stat, "_N_") > 0 Then
                    Form1.CheckedListBox3.SetItemChecked(j, True)
                End If
                If InStr(stat, "_R_") > 0 Then
                    Form1.CheckedListBox3.SetItemChecked(j, True)
                End If
            Next
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Without a code file this hands over to EclatementSansFichierCodes. Otherwise it tags
    ''' columns, maps each code to a category, and writes one workbook per ticked category.
    ''' </summary>
    Public Sub FusionCodes_puis_Eclatement_ou_Agregation()
        'Création d'un tableau de modalités et correspondance(Code_Modalite)
        ReDim Codes(nLignesCodes + 1, 3)

        ' Codes is sized before this test so it exists in both paths. Rows and columns are used
        ' from index 1.
        If YaFichierCodes = False Then
            EclatementSansFichierCodes()
            Exit Sub
        End If

        ' Code 2
        '
        ' Etape préliminaire
        ' Suffixer de _N chaque variable numérique
        ' Suffixer de _R chaque colonne de ration ou moyenne
        ' Somme = N
        ' Moyenne par population = NH
        ' Moyenne par unité = NU
        ' Moyenne avec arrondi par unité UNI
        ' Moyenne médiane MED
        ' Moyenne pondérée par la population (s'arrêter là pour les ration)
        ' Moyenne pondérée : RTSPH (ration du taux de salarié à temps partiel pondéré par l'effectif total des ménages)
        ' Somme pondérée : NRPH (nombre de retraités et pensionnés pondérés par l'effectif total des ménages)
        '
        nLignesStats = Nothing
        Dim nColsStats As Integer
        nColsStats = Nothing
        Excel_nCols_nLignes(nLignesStats, nColsStats, FichierStats)

        ' ColonneFichierStats starts at 2 and gains one per tag decision, so three tagged columns
        ' leave it at 5. It later bounds the formula check and the header style search.
        Dim ColonneFichierStats As Integer = 2 ' Pointe la première colonne de statistique (la deuxième) dans le fichier stat
        Dim NomColStats As String

        Dim stat As String

        For k = 2 To nColsStats
            NomColStats = FichierStats.GetCellValueAsString(LigneDebutStats, k)
            If NomColStats <> "" Then
                ' Here only "NOM" keeps its header untagged; the path without codes also spares
                ' NAME, NOMBRE, NOME and NUME.
                If NomColStats <> "NOM" Then   'Eliminer le libellé
                    Dim StatII As String = NomColStats
                    ' A name ticked in CheckedListBox1 gets _N_ here. After that it no longer
                    ' equals any CheckedListBox2 item, so a column ticked in both lists ends up
                    ' tagged _N_ only.
                    For Each item In Form1.CheckedListBox1.CheckedItems
                        ' demander si la variable est une des variables numériques
                        If StatII = item.ToString Then
                            'Vérifier que la stat ne contienne pas déjà la lettre de fonction
                            Dim iLen As Integer = Len(StatII) - 3
                            ' The tag search starts at position Len - 3, so only the last four
                            ' characters are checked. For "POP_N_" (6 characters) it starts at 3
                            ' and finds the tag, so the tag is not added twice. Names of three
                            ' characters or fewer give iLen <= 0 and are never tagged.
                            If iLen > 0 Then
                                If InStr(iLen, StatII, "_N_") = 0 Then StatII = StatII & "_N_" ' on rajoute la lettre N à la fin 
                            End If
                            ColonneFichierStats = ColonneFichierStats + 1
                        End If
                    Next

                    'Vérifier que la colonne ne figure pas déja dans la liste des ratios
                    For Each item In Form1.CheckedListBox2.CheckedItems
                        ' demander si la variable est une des variables de ration
                        If StatII = item.ToString Then
                            'Vérifier que la stat ne contienne pas déjà la lettre de fonction
                            Dim iLen As Integer = Len(StatII) - 3
                            If iLen > 0 Then
                                If InStr(iLen, StatII, "_R_") = 0 Then StatII = StatII & "_R_"
                            End If
                            ColonneFichierStats = ColonneFichierStats + 1
                        End If
                    Next

                    ' A column whose name holds neither _N_ nor _R_ anywhere becomes a quantity
                    ' column (_Q_). The test runs on the name as the two loops above left it.
                    If InStr(StatII, "_N_") = 0 And InStr(StatII, "_R_") = 0 Then
                        'Vérifier que la stat ne contienne pas déjà la lettre de fonction
                        Dim iLen As Integer = Len(StatII) - 3
                        If iLen > 0 Then
                            If InStr(iLen, StatII, "_Q_") = 0 Then StatII = StatII & "_Q_"
                        End If
                        ColonneFichierStats = ColonneFichierStats + 1
                    End If

                    ' The tagged names are written back into the header row of FichierStats, in
                    ' memory only.
                    FichierStats.SetCellValue(LigneDebutStats, k, StatII)
                End If
            End If
        Next

        Form1.Label11.Text = ShapeSelection.RechercheResource("T0164")
        Form1.Label11.Visible = True
        Application.DoEvents()
        ' Pauses two seconds with the status text showing.
        System.Threading.Thread.Sleep(2000)

        ' Initialiser les variables ListBox2
        Dim StatsI As String = ""
        ' A selection in ListBox2 is required; with none, SelectedItem is Nothing and ToString
        ' throws.
        StatsI = Form1.ListBox2.SelectedItem.ToString

        'Lecture de la ligne des codes et repérage de la colonne concernée
        '
        Dim RefCodeI As String = ""
        Dim ColInsee01Index As Integer = -1 'Indice de colonne des codes INSEE - fichier de codes INSEE
        Dim ColInsee02Index As Integer = -1 'Indice de colonne des codes INSEE pour le champ de ratio (cas des fichiers sans distinction femmes hommes)

        ' ListBox4 is read only in this mode. Otherwise RefCodeI stays empty.
        If Form1.RadioButton2.Checked Then
            If Form1.ListBox4.SelectedItems.Count > 0 Then
                RefCodeI = Form1.ListBox4.SelectedItem.ToString
            End If
        End If

        nLignesCodes = Nothing
        Dim nColsCodes As Integer = Nothing
        Excel_nCols_nLignes(nLignesCodes, nColsCodes, FichierCodes)

        For j = 2 To nColsCodes
            Dim stat1 As String = FichierCodes.GetCellValueAsString(LigneDebutCodes, j)
            ' Déterminer le numéro de colonne pour la première stat (la première colonne de statistiques)
            If stat1 = StatsI Then
                ColInsee01Index = j
                ' The search ends as soon as both column indexes are known.
                If Not ColInsee01Index = -1 And Not ColInsee02Index = -1 Then Exit For
            End If

            'Déterminer le numéro de colonne pour les statistiques de rations
            If stat1 = RefCodeI Then                 'Si un champ de rations a été sélectionné...
                ColInsee02Index = j
                If Not ColInsee01Index = -1 And Not ColInsee02Index = -1 Then Exit For
            End If
        Next

        ' TabIntermediaire rempli dans une boucle au lieu du triple de taille de la tableau final
        '
        Dim TabIntermediaire(nLignesCodes) As String
        ' cptr counts the distinct codes kept. It becomes nLignesCodes, so Codes rows 1 to cptr
        ' hold the deduplicated entries.
        Dim cptr As Integer = 0
        Dim ligne As Integer
        Dim Stat01, Stat02, CodeII As String
        ' ListBox5 leaves out empty headers, so the code column is found by its header.
        Dim ColCodeIndex As Integer = 1
        For j = 1 To nColsCodes
            If FichierCodes.GetCellValueAsString(LigneDebutCodes, j) = Form1.ListBox5.SelectedItem.ToString Then
                ColCodeIndex = j
                Exit For
            End If
        Next

        'Créer une boucle pour la création d'un tableau de modalités et correspondance
        For ligne = LigneDebutCodes + 1 To nLignesCodes
            If Stopper Then Exit Sub
            'Lecture de la colonne de manière à éliminer les lignes sans code commune (domaine maritime par exemple)
            CodeII = FichierCodes.GetCellValueAsString(ligne, ColCodeIndex)
            Stat01 = FichierCodes.GetCellValueAsString(ligne, ColInsee01Index)
            Stat02 = FichierCodes.GetCellValueAsString(ligne, ColInsee02Index)

            ' Vérifier que le libellé ne soit pas déjà existant
            For a = 1 To ligne - 1
                ' Only the first row for each code is kept. With codes A, B, A, Codes gets rows A
                ' and B, and the category on the second A row is ignored.
                If TabIntermediaire(a) = CodeII Then GoTo SkipThisLine
            Next

            ' Codes columns: 1 is the code, 2 the category from the ListBox2 column, 3 the value
            ' from the ListBox4 column.
            cptr = cptr + 1
            Codes(cptr, 1) = CodeII
            Codes(cptr, 2) = Stat01
            Codes(cptr, 3) = Stat02
            TabIntermediaire(cptr) = CodeII
SkipThisLine:
        Next

        ' Fin du remplissage de la tableau
        '
        Form1.Label11.Text = ShapeSelection.RechercheResource("T0035") 'Remplissage du tableau 
        Form1.Label11.Visible = True
        Application.DoEvents()
        System.Threading.Thread.Sleep(2000)

        'Nombre exact de lignes du tableau des codes
        nLignesCodes = cptr

        'Remplissage tableau MERGE
        ReDim TabMerge(nLignesStats)


        'Remplissage tableau depuis fichier stats
        '----------------------------------------
        Dim kj As Integer = 0
        ' TabMerge is indexed by statistics row number and holds the category for that row.
        Dim CodeTableau, ModaliteTableau, CodeLigneStats As String

        Dim NomColJointure As String = Form1.ListBox5.SelectedItem

        ' The join column is looked up by name in header row 1 of the statistics sheet.
        For k = 1 To nColsStats
            ' Déterminer le numéro de colonne pour le champ dans lequel le MERGE va s'effectuer
            If NomColJointure = FichierStats.GetCellValueAsString(1, k) Then
                kj = k
                Exit For
            End If
        Next


        ' Vérifier si le merge existe bien
        If kj = 0 Then
            ' kj of 0 means no statistics header matches the ListBox5 selection, so the run stops.
            stat = ShapeSelection.RechercheResource("T0253") & vbNewLine & vbNewLine & ShapeSelection.RechercheResource("T0040")
            MsgBox(stat, vbCritical, "Eclats")
            Form1.Hide()
            Form1.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()
            Exit Sub
        End If

        'Lire le fichier stat fichier ouvert.xlsx
        For l = LigneDebutStats + 1 To nLignesStats
            If Stopper Then Exit Sub
            CodeLigneStats = FichierStats.GetCellValueAsString(l, kj)

            ' True only when l is a multiple of 100, so the status text is refreshed every hundred
            ' rows.
            If l / 100 = Int(l / 100) Then
                ' Str puts a leading space before a positive number, so Mid keeps that space plus
                ' two characters: at row 250 of 1000, Str(25) is " 25".
                stat = ShapeSelection.RechercheResource("T0036") & l.ToString & " / " & nLignesStats.ToString & "  " & Mid(Str(l / nLignesStats * 100), 1, 3) & "%"
                Form1.Label11.Text = stat
                Application.DoEvents()
                System.Threading.Thread.Sleep(100)
            End If

            'Chercher la modalité dans le tableau pour la rapporter dans la colonne merge
            For b = LigneDebutCodes To nLignesCodes
                ' Codes is deduplicated on column 1, so at most one entry matches. Rows with no
                ' match leave TabMerge empty for that row and go to no output file.
                CodeTableau = Codes(b, 1)
                ModaliteTableau = Codes(b, 2)
                If CodeTableau = CodeLigneStats Then
                    TabMerge(l) = ModaliteTableau
                End If
            Next

        Next

        ' Vérifier qu'aucune cellule du fichier statistiques ne contient de formule
        nLignesStats = FichierStats.GetWorksheetStatistics.EndRowIndex
        ' The formula check covers columns 1 to ColonneFichierStats only. Any formula found aborts
        ' the whole run and returns to Form0.
        nColsStats = ColonneFichierStats

        For i = 2 To nLignesStats
            If Stopper Then Exit Sub
            For j = 1 To nColsStats
                Dim value As String = FichierStats.GetCellFormula(i, j)
                If value <> "" Then
                    Dim Text As String = ShapeSelection.RechercheResource("T0133") & vbCrLf & vbCrLf
                    Text = Text & ShapeSelection.RechercheResource("T0134") & vbCrLf & vbCrLf
                    Text = Text & ShapeSelection.RechercheResource("T0135") & vbCrLf & vbCrLf
                    Text = Text & ShapeSelection.RechercheResource("T0136") & vbCrLf & vbCrLf
                    Text = Text & ShapeSelection.RechercheResource("T0063")
                    MsgBox(Text, vbCritical, "Eclats")
                    Form1.Hide()
                    Form1.Dispose()
                    Application.DoEvents()
                    Form0.Show()
                    Application.DoEvents()
                    Exit Sub
                End If
            Next
        Next

        ' In this mode the sheet is reloaded, then AgregationParModalite writes one workbook with
        ' a row per ticked category; no per-category files are written here.
        If Form1.RadioButton2.Checked Then
            FichierStats.SaveAs(RepertoireStatistiques & "\Temp.csv")    'supprimer FichierStats  chargé précédemment
            FichierStats = New SpreadsheetLight.SLDocument(RepertoireStatistiques & "\Temp.csv")
            AgregationParModalite()
        Else
            '
            ' Créer une liste des modalités dans un tableau
            ListerModalites(Codes, LigneDebutCodes, nLignesCodes)

            ' Boucle de création des fichiers des statistiques par modalité de la liste codes (ListBox5) 
            Dim FichierTemp
            Try
                ' Output is built from a saved copy, Temp.xlsx, so the row and column deletions
                ' below never reach the source file. The copy is deleted at the end.
                FichierStats.SaveAs(RepertoireStatistiques & "\Temp.xlsx")    'supprimer FichierStats  chargé précédemment
                FichierTemp = New SpreadsheetLight.SLDocument(RepertoireStatistiques & "\Temp.xlsx")
            Catch ex As Exception
                MsgBox(ex.Message, vbCritical, "Eclats")
                Form1.Hide()
                Form1.Dispose()
                Application.DoEvents()
                Form0.Show()
                Application.DoEvents()
                Exit Sub
            End Try
            'Supprimer les premières lignes du fichier statistiques avant l'entête de colonnes
            FichierTemp.DeleteRow(1, LigneDebutStats - 1)

            stat = ShapeSelection.RechercheResource("T0037") & Form1.CheckedListBox6.CheckedItems.Count.ToString & ShapeSelection.RechercheResource("T0038") & TimeString  '"2. Lecture du fichier stat;  " 
            Form1.Label11.Text = stat
            Form1.Label11.Visible = True
            Application.DoEvents()
            System.Threading.Thread.Sleep(2000)

            'Lecture des colonnes à extraire
            Dim ColTransfA(Form1.CheckedListBox3.CheckedIndices.Count) As Integer
            Dim ColListeFichier As Integer = 0

            ' ColTransfA is filled from index 1 with the ticked indexes in ascending order, which
            ' the reverse delete below relies on.
            For Each Col In Form1.CheckedListBox3.CheckedIndices
                ColListeFichier += 1
                ColTransfA(ColListeFichier) = Col

            Next
            ' With nothing ticked, no column is removed.
            If ColListeFichier = 0 Then
                ' Vérifier si la liste n'est pas vide
            Else
                ' CheckedListBox3 item i stands for sheet column i + 2, because its items start at
                ' column 2, so ticked columns are removed here. Deleting from the highest index
                ' down keeps the positions of the columns still to delete unchanged.
                For iCol As Integer = ColListeFichier To 1 Step -1
                    FichierTemp.DeleteColumn(ColTransfA(iCol) + 2, 1)
                Next
            End If

            ' Recherche nombre de colonnes du fichier stat à évaluer après la destruction des colonnes inutiles
            Dim FichierStatsColonnes As Integer = FichierTemp.GetWorksheetStatistics.EndColumnIndex
            'Rechercher le nombre de colonnes - sans calculer la matrice entière
            Dim nbcol As Long = 0
            ' Columns are counted up to the first empty header. Headers in A to E with F empty
            ' give 5.
            For j = 1 To FichierStatsColonnes
                stat = FichierTemp.GetCellValueAsString(1, j)
                If stat = "" Then Exit For
                nbcol = nbcol + 1
            Next
            FichierStatsColonnes = nbcol

            'Sélectionner l'activ cell en première case de tableau
            FichierTemp.SetActiveCell("A1")

            ' Déterminer la liste des colonnes dont les données ont un type Q, R, N
            Dim TabQRN(FichierStatsColonnes + 1) As String
            ' The slot after the last column is tagged too, as "" (text). _Q_ is tested before _R_
            ' and _N_, so a name holding several tags takes the first in that order.
            For I = 1 To FichierStatsColonnes + 1
                stat = FichierTemp.GetCellValueAsString(1, I)
                If InStr(1, stat, "_Q_") > 0 Then
                    TabQRN(I) = "Q"
                ElseIf InStr(1, stat, "_R_") > 0 Then
                    TabQRN(I) = "R"
                ElseIf InStr(1, stat, "_N_") > 0 Then
                    TabQRN(I) = "N"
                Else ' cas des variables non numériques comme le libellé
                    TabQRN(I) = ""
                End If
            Next

            stat = ShapeSelection.RechercheResource("T0039") & Form1.CheckedListBox6.CheckedItems.Count.ToString & ShapeSelection.RechercheResource("T0038") & TimeString  '"3.  Création des fichiers de stats par COVADIS" 
            Form1.Label11.Text = stat
            Form1.Label11.Visible = True
            Application.DoEvents()
            System.Threading.Thread.Sleep(2000)

            ' Créer les nouveaux fichiers de sortie par modalité de substitution de codeINSEE existant dans ListeCode de la listbox5
            Dim LigneCelluleVide As Long

            ' TabMsgFin holds at most one warning per category, indexed like ListeModal.
            Dim TabMsgFin(kModal) As String

            Dim kComptModal As Integer = 0

            ' Categories are processed, and their files written, in sorted order.
            ListeModal.Sort()

            For kModal01 = 0 To kModal - 1
                If Stopper Then Exit Sub ' quitter la procédure exécutée dans un Task
                '-------------- à inclure en cas de choix des couvertures seulement
                Dim ModaliteEnCours As String = ListeModal(kModal01)
                ' Only categories ticked in CheckedListBox6 are written; any other jumps to Skip1.
                For Each item In Form1.CheckedListBox6.CheckedItems
                    'Avec seulement les  modalités dont la case est cochée du control CheckBoxList6
                    stat = item.ToString
                    If stat = ModaliteEnCours Then GoTo ModaliteCochee
                Next

                GoTo Skip1
                'Cette étiquette sert à "sauter" toute valeur non cochée de la liste des valeurs de CheckedListBox6
ModaliteCochee:

                ' A new SLDocument starts with one sheet named Sheet1, renamed further down.
                FichierSortie = New SpreadsheetLight.SLDocument

                For I = 1 To FichierStatsColonnes
                    stat = FichierTemp.GetCellValueAsString(1, I)
                    FichierSortie.SetCellValue(1, I, stat)
                Next

                'Colorier les cellules de l'entête
                Dim StyleCode01 As New SpreadsheetLight.SLStyle
                StyleCode01 = FichierSortie.CreateStyle
                StyleCode01.Alignment.WrapText = True
                ' Width and header style are set one column past the last one, matching the extra
                ' TabQRN slot.
                For I04 As Integer = 1 To FichierStatsColonnes + 1
                    stat = FichierTemp.GetCellValueAsString(1, I04)
                    StyleCode01 = FichierSortie.GetCellStyle(1, I04)
                    Dim taille As Object
                    Select Case I04
                        Case 1
                            taille = 20
                        Case 2  'colonne des libellés
                            If stat = "NOM" OrElse stat = "NAME" OrElse stat = "NOMBRE" _
                                              OrElse stat = "NOME" OrElse stat = "NUME" Then
                                taille = 40
                            Else
                                taille = 15
                            End If
                        Case Else
                            taille = 15
                    End Select
                    FichierSortie.SetColumnWidth(I04, taille)
                    For i2 = 1 To ColonneFichierStats + 1
                        Stat01 = FichierSortie.GetCellValueAsString(1, i2)
                        If stat = Stat01 Then
                            ' The header style starts from the source header cell of the same
                            ' column, then gets the fill of its tag.
                            Dim cell = FichierTemp.GetCellStyle(1, I04)
                            StyleCode01 = DirectCast(cell, SpreadsheetLight.SLStyle)
                            Select Case TabQRN(I04)
                                Case "Q"
                                    'vert clair Creer une famille de couleurs SLColor Yellow1 Y Dark to Y light 
                                    StyleCode01.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.PaleGreen, Color.Black)
                                    StyleCode01.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
                                    ' Quantity columns are shown with no decimals.
                                    StyleCode01.FormatCode = "### ### ### ### ##0"
                                Case "R"
                                    'Bleu clair    
                                    StyleCode01.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.LightCyan, Color.Black)
                                    StyleCode01.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
                                    ' Ratio columns are shown with two decimals.
                                    StyleCode01.FormatCode = "### ##0.00"
                                Case "N"
                                    'Jaune clair 
                                    StyleCode01.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.MistyRose, Color.Black)
                                    StyleCode01.FormatCode = "@"
                                    StyleCode01.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
                                Case Else
                                    'Beige
                                    StyleCode01.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.Ivory, Color.Black)
                            End Select

                            FichierSortie.SetCellStyle(1, i2, StyleCode01)
                            FichierSortie.SetColumnWidth(i2, taille)
                        End If
                    Next
                Next
                '
                ' Coloriage de couleur
                '
                Dim StyleCode02 As New SpreadsheetLight.SLStyle
                StyleCode02 = FichierSortie.CreateStyle
                Dim StyleTab(FichierStatsColonnes + 1) As SpreadsheetLight.SLStyle

                For i4 = 1 To FichierStatsColonnes + 1
                    stat = FichierTemp.GetCellValueAsString(1, i4)
                    For i5 = 1 To ColonneFichierStats + 1
                        Stat01 = FichierSortie.GetCellValueAsString(1, i5)
                        If stat = Stat01 Then
                            ' Data cell styles start from row 2, the first data row of the source,
                            ' before the tag fill is applied.
                            Dim cell = FichierTemp.GetCellStyle(2, i4)
                            StyleCode02 = DirectCast(cell, SpreadsheetLight.SLStyle)
                            Select Case TabQRN(i4)
                                Case "Q"
                                    'vert clair Creer une famille de couleurs SLColor Yellow1 Y Dark to Y light 
                                    StyleCode02.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.PaleGreen, Color.Black)
                                    StyleCode02.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
                                    StyleCode02.FormatCode = "### ### ### ### ##0"
                                Case "R"
                                    'Bleu clair    
                                    StyleCode02.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.LightCyan, Color.Black)
                                    StyleCode02.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
                                    StyleCode02.FormatCode = "### ##0.00"
                                Case "N"
                                    'Jaune clair 
                                    StyleCode02.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.MistyRose, Color.Black)
                                    StyleCode02.FormatCode = "@"
                                    StyleCode02.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
                                Case Else
                                    'Beige
                                    StyleCode02.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.Ivory, Color.Black)
                            End Select

                            ' StyleTab stays Nothing for a column whose header has no match. The
                            ' Try around SetCellStyle below then leaves that cell unstyled.
                            StyleTab(i4) = StyleCode02
                        End If
                    Next
                Next

                'Determiner la hauteur des lignes
                Dim rowHauteur As Double = FichierTemp.GetHeight(3, 2)
                ' Row height for the output is taken from the working copy, less 0.25.
                rowHauteur = rowHauteur - 0.25


                'Sans migraine inutile : chercher le nombre de lignes de FichierStats
                nLignesStats = FichierTemp.GetWorksheetStatistics.EndrowIndex
                ' ExistModal limits the empty-cell warning to one per category: the first empty
                ' cell met.
                Dim ExistModal As Boolean = False

                Dim iModal As Integer = 0
                ' TabMerge was filled by row number of the statistics sheet. This lookup lines up
                ' only while the working copy keeps those same row numbers, which holds while
                ' LigneDebutStats is 1 and the DeleteRow call above removes no rows.
                For i3 = 2 To nLignesStats
                    ' Copier la ligne du fichier stat dans la feuille de sortie si MERGE = ModaliteEnCours

                    If TabMerge(i3) = ModaliteEnCours Then
                        iModal += 1
                        For i4 = 1 To FichierStatsColonnes
                            stat = FichierTemp.GetCellValueAsString(i3, i4)
                            If stat = "" Then
                                If Not ExistModal Then
                                    ' LigneCelluleVide is the output row of that first empty
                                    ' cell; output row 1 is the header.
                                    LigneCelluleVide = iModal + 1

                                    Dim MsgModal As String = ShapeSelection.RechercheResource("T0137") & LigneCelluleVide.ToString & ShapeSelection.RechercheResource("T0138") _
                                            & i4.ToString & " !" & vbCrLf & Form1.ListBox2.SelectedItem.ToString & " = " & ModaliteEnCours & vbCrLf
                                    TabMsgFin(kModal01) = MsgModal
                                    ExistModal = True
                                End If
                                FichierSortie.SetCellValue(iModal + 1, i4, stat)
                            Else
                                Select Case TabQRN(i4)
                                    Case "Q"
                                        ' Val reads only the leading number and always takes "."
                                        ' as the decimal point: Val("3.5") is 3.5, but Val("12,5")
                                        ' is 12.
                                        Dim NombreQ As Double = Val(stat)
                                        FichierSortie.SetCellValue(iModal + 1, i4, NombreQ)
                                    Case "R"
                                        Dim NombreR As Double = Val(stat)
                                        FichierSortie.SetCellValue(iModal + 1, i4, NombreR)
                                    Case "N"
                                        ' _N_ columns are written as text and, through the "@"
                                        ' format, shown as text, not as numbers.
                                        FichierSortie.SetCellValue(iModal + 1, i4, stat)
                                    Case Else
                                        FichierSortie.SetCellValue(iModal + 1, i4, stat)
                                End Select
                                ' A failure to apply the style is ignored, and the cell keeps its
                                ' value.
                                Try
                                    FichierSortie.SetCellStyle(iModal + 1, i4, StyleTab(i4))
                                Catch
                                End Try
                            End If
                        Next
                        ' A failure to set the row height is ignored as well.
                        Try
                            FichierSortie.SetRowHeight(iModal + 1, rowHauteur)   'Hauteur de ligne
                        Catch
                        End Try
                    End If
                Next i3

                FichierSortie.SetActiveCell("A1")
                Dim NomFeuille As String

                ' Redéfinir le nom de la feuille
                NomFeuille = Form1.ListBox3.SelectedItem.ToString
                ' The output sheet takes the statistics sheet name, cleaned like a file name.
                CorrigerNomFichier(NomFeuille)
                FichierSortie.RenameWorksheet("Sheet1", NomFeuille)

                'Sauvegarde si la ligne n'est pas vide
                If iModal > 0 Then
                    ' A file is saved only when at least one row matched the category.
                    Dim nom_fichier As String
                    nom_fichier = Form1.ListBox2.SelectedItem.ToString & "_" & ModaliteEnCours & "_"
                    ' The name is TextBox1 + ListBox2 item + "_" + category + "_" + TextBox2. With
                    ' prefix "P_", item "REG", category "11" and suffix "v", it gives
                    ' "P_REG_11_v".
                    nom_fichier = Form1.TextBox1.Text & nom_fichier & Form1.TextBox2.Text
                    CorrigerNomFichier(nom_fichier)

                    ' - supprimer le _N_ (ajouté lors du traitement) dans le nom du fichier de sortie
                    ' - le _N_ doit être préservé dans le nom de la colonne, mais enlevé pour le nom du fichier

                    nom_fichier = Replace(nom_fichier, "_N_", "")
                    ' Every "_N_" is removed from the name, including any in the prefix or suffix
                    ' text.
                    Dim SaveFichier As String
                    ' With CheckBox3 ticked, the source file name is appended: "..._v_" + source
                    ' name + ".xlsx".
                    If Form1.CheckBox3.Checked Then
                        'Associer dans le nom une sauvegarde de l'original 
                        SaveFichier = RepertoireStatistiques & "\" & nom_fichier & "_" & System.IO.Path.GetFileNameWithoutExtension(FichierStatistiques) & ".xlsx"
                    Else
                        SaveFichier = RepertoireStatistiques & "\" & nom_fichier & ".xlsx"
                    End If
                    FichierSortie.SaveAs(SaveFichier)
                    kComptModal = kComptModal + 1
                    stat = ShapeSelection.RechercheResource("T0041") & " [" & kComptModal.ToString & "]  " & nom_fichier & "xlsx"
                    ' The status text is cut to 85 characters, and "..." is added when cut.
                    Dim stat2 As String = Mid(stat, 1, 85)
                    If stat <> stat2 Then stat2 = stat2 & "..."
                    Form1.Label11.Text = stat2
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(400)

                    'Export éventuel de toutes les feuilles au format texte
                    If Form1.CheckBox2.Checked = True Then
                        ' The text export reads back the workbook just saved.
                        ExporterFeuilleTexte(SaveFichier)
                        stat = ShapeSelection.RechercheResource("T0042") & " [" & kComptModal.ToString & "]  " & nom_fichier & ".txt"
                        stat2 = Mid(stat, 1, 85)
                        If stat <> stat2 Then stat2 = stat2 & "..."
                        Form1.Label11.Text = stat2
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(400)
                    End If
                End If

Skip1:
            Next kModal01


            'affichage d'un message en fin de traitement / synthèse des modalités ayant produit 0 ligne (erreur à la fusion des modalités)
            Dim TexteMsgFin As String = ""
            ' One line is collected for each category that had an empty cell.
            For kModal02 = 0 To kModal - 1
                If TabMsgFin(kModal02) <> "" Then
                    TexteMsgFin = TexteMsgFin + TabMsgFin(kModal02) & vbCrLf
                End If
            Next


            If TexteMsgFin <> "" Then
                TexteMsgFin = TexteMsgFin + vbCrLf + ShapeSelection.RechercheResource("T0139")
                MsgBox(TexteMsgFin, vbInformation, "Eclats")
            End If

            ' Errors while deleting Temp.xlsx are ignored.
            Try
                File.Delete(RepertoireStatistiques & "\Temp.xlsx")
            Catch
            End Try

            Application.DoEvents()
            MsgBox(ShapeSelection.RechercheResource("T0034") & TimeString, vbInformation, "Eclats")

        End If
    End Sub

    ''' <summary>
    ''' Aggregation (task 01), run once FusionCodes has tagged the headers, filled TabMerge and
    ''' reloaded FichierStats from Temp.csv. Writes one workbook with a row per ticked category of
    ''' CheckedListBox6 that has rows: column 1 the category, _Q_ columns summed, _R_ columns
    ''' averaged (weighted by the ListBox4 value kept in Codes(,3) when a ListBox4 item is chosen),
    ''' other columns the value all the category's rows share, else empty. Empty cells are left
    ''' out. Columns ticked in CheckedListBox3 are left out; Temp.csv is removed.
    ''' </summary>
    Public Sub AgregationParModalite()
        ' Agrégation : Somme = _Q_, Moyenne (pondérée par le champ de ListBox4 s'il est choisi) = _R_
        Dim stat As String
        Dim Pondere As Boolean = Form1.ListBox4.SelectedItems.Count > 0

        ' Colonnes jusqu'à la première entête vide, colonne de jointure et colonnes gardées
        Dim kj As Integer = 0
        Dim Colonnes As New List(Of Integer)
        Dim Retirees As New List(Of Integer)
        For Each Col In Form1.CheckedListBox3.CheckedIndices
            Retirees.Add(Col + 2)
        Next
        For j = 1 To FichierStats.GetWorksheetStatistics.EndColumnIndex
            stat = FichierStats.GetCellValueAsString(1, j)
            If stat = "" Then Exit For
            If stat = Form1.ListBox5.SelectedItem.ToString And kj = 0 Then kj = j
            If Not Retirees.Contains(j) Then Colonnes.Add(j)
        Next

        ' Poids de chaque ligne du fichier stat : valeur de ListBox4 (Codes colonne 3) de son code
        Dim Poids(UBound(TabMerge)) As Double
        If Pondere Then
            For l = LigneDebutStats + 1 To UBound(TabMerge)
                Dim CodeL As String = FichierStats.GetCellValueAsString(l, kj)
                For b = 1 To nLignesCodes
                    If Codes(b, 1) = CodeL Then
                        Poids(l) = Val(Codes(b, 3))
                        Exit For
                    End If
                Next
            Next
        End If

        ' Entête : type Q R N de chaque colonne, couleurs et largeurs comme pour l'éclatement
        FichierSortie = New SpreadsheetLight.SLDocument
        Dim TabQRN(Colonnes.Count) As String
        Dim StyleTab(Colonnes.Count) As SpreadsheetLight.SLStyle
        For c = 1 To Colonnes.Count
            stat = FichierStats.GetCellValueAsString(1, Colonnes(c - 1))
            If InStr(1, stat, "_Q_") > 0 Then
                TabQRN(c) = "Q"
            ElseIf InStr(1, stat, "_R_") > 0 Then
                TabQRN(c) = "R"
            ElseIf InStr(1, stat, "_N_") > 0 Then
                TabQRN(c) = "N"
            Else ' cas des variables non numériques comme le libellé
                TabQRN(c) = ""
            End If
            Dim taille As Double = 15
            If c = 1 Then
                ' La première colonne porte la modalité
                stat = Form1.ListBox2.SelectedItem.ToString
                taille = 20
            ElseIf c = 2 AndAlso (stat = "NOM" OrElse stat = "NAME" OrElse stat = "NOMBRE" OrElse stat = "NOME" OrElse stat = "NUME") Then
                taille = 40
            End If
            FichierSortie.SetCellValue(1, c, stat)
            FichierSortie.SetCellStyle(1, c, StyleSelonType(FichierStats.GetCellStyle(1, Colonnes(c - 1)), TabQRN(c)))
            FichierSortie.SetColumnWidth(c, taille)
            StyleTab(c) = StyleSelonType(FichierStats.GetCellStyle(2, Colonnes(c - 1)), TabQRN(c))
        Next
        Dim rowHauteur As Double = FichierStats.GetHeight(3, 2) - 0.25

        ' Une ligne par modalité cochée ayant des lignes dans le fichier stat
        Dim iLigne As Integer = 1
        For Each item In Form1.CheckedListBox6.CheckedItems
            If Stopper Then
                Try
                    File.Delete(RepertoireStatistiques & "\Temp.csv")
                Catch
                End Try
                Exit Sub
            End If
            Dim ModaliteEnCours As String = item.ToString
            Dim Lignes As New List(Of Integer)
            For l = LigneDebutStats + 1 To UBound(TabMerge)
                If TabMerge(l) = ModaliteEnCours Then Lignes.Add(l)
            Next
            If Lignes.Count = 0 Then Continue For
            iLigne += 1
            FichierSortie.SetCellValue(iLigne, 1, ModaliteEnCours)
            Try
                FichierSortie.SetCellStyle(iLigne, 1, StyleTab(1))
            Catch
            End Try

            For c = 2 To Colonnes.Count
                Dim Somme As Double = 0
                Dim SommePoids As Double = 0
                Dim nValeurs As Integer = 0
                Dim Commune As String = ""
                For Each l In Lignes
                    stat = FichierStats.GetCellValueAsString(l, Colonnes(c - 1))
                    If stat = "" Then Continue For
                    nValeurs += 1
                    If TabQRN(c) = "R" And Pondere Then
                        Somme += Val(stat) * Poids(l)
                        SommePoids += Poids(l)
                    Else
                        Somme += Val(stat)
                        SommePoids += 1
                    End If
                    ' Valeur commune à toutes les lignes, sinon vide
                    If nValeurs = 1 Then
                        Commune = stat
                    ElseIf stat <> Commune Then
                        Commune = ""
                    End If
                Next
                If nValeurs = 0 Then Continue For
                Select Case TabQRN(c)
                    Case "Q"
                        FichierSortie.SetCellValue(iLigne, c, Somme)
                    Case "R"
                        If SommePoids = 0 Then Continue For
                        FichierSortie.SetCellValue(iLigne, c, Somme / SommePoids)
                    Case Else
                        FichierSortie.SetCellValue(iLigne, c, Commune)
                End Select
                Try
                    FichierSortie.SetCellStyle(iLigne, c, StyleTab(c))
                Catch
                End Try
            Next
            Try
                FichierSortie.SetRowHeight(iLigne, rowHauteur)   'Hauteur de ligne
            Catch
            End Try
        Next

        FichierSortie.SetActiveCell("A1")
        ' Redéfinir le nom de la feuille
        Dim NomFeuille As String = Form1.ListBox3.SelectedItem.ToString
        CorrigerNomFichier(NomFeuille)
        FichierSortie.RenameWorksheet("Sheet1", NomFeuille)

        'Sauvegarde si une ligne au moins a été écrite, nommée comme les fichiers éclatés sans la modalité
        If iLigne > 1 Then
            Dim nom_fichier As String = Form1.TextBox1.Text & Form1.ListBox2.SelectedItem.ToString & "_" & Form1.TextBox2.Text
            CorrigerNomFichier(nom_fichier)
            nom_fichier = Replace(nom_fichier, "_N_", "")
            Dim SaveFichier As String
            If Form1.CheckBox3.Checked Then
                'Associer dans le nom une sauvegarde de l'original 
                SaveFichier = RepertoireStatistiques & "\" & nom_fichier & "_" & System.IO.Path.GetFileNameWithoutExtension(FichierStatistiques) & ".xlsx"
            Else
                SaveFichier = RepertoireStatistiques & "\" & nom_fichier & ".xlsx"
            End If
            FichierSortie.SaveAs(SaveFichier)
            Form1.Label11.Text = ShapeSelection.RechercheResource("T0041") & " [1]  " & nom_fichier & ".xlsx"
            Application.DoEvents()
        End If

        Try
            File.Delete(RepertoireStatistiques & "\Temp.csv")
        Catch
        End Try

        Application.DoEvents()
        MsgBox(ShapeSelection.RechercheResource("T0034") & TimeString, vbInformation, "Eclats")
    End Sub

    ''' <summary>
    ''' Gives a header or cell style the fill, alignment and format of its column tag, as the split
    ''' outputs do.
    ''' </summary>
    Private Function StyleSelonType(ByVal Style As SpreadsheetLight.SLStyle, ByVal TypeQRN As String) As SpreadsheetLight.SLStyle
        Select Case TypeQRN
            Case "Q"
                'vert clair
                Style.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.PaleGreen, Color.Black)
                Style.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
                Style.FormatCode = "### ### ### ### ##0"
            Case "R"
                'Bleu clair    
                Style.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.LightCyan, Color.Black)
                Style.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
                Style.FormatCode = "### ##0.00"
            Case "N"
                'Jaune clair 
                Style.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.MistyRose, Color.Black)
                Style.FormatCode = "@"
                Style.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
            Case Else
                'Beige
                Style.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.Ivory, Color.Black)
        End Select
        Return Style
    End Function

    ''' <summary>
    ''' Collects the distinct values of Codes column 2 into ListeModal, in first-seen order, and
    ''' counts them in kModal. It scans rows LigneDebutCodes to nLignesCodes, as Codes is filled
    ''' from row 1.
    ''' </summary>
    Private Sub ListerModalites(ByVal Codes As String(,), ByVal LigneDebutCodes As Integer, ByVal nLignesCodes As Integer)
        'Lister les modalités contenues dans le tableau des codes

        Dim ModaliteEnCours As String 'Modalité en cours de traitement

        'Créer une liste de modalités
        kModal = 0
        ListeModal.Clear()
        For ligne = LigneDebutCodes To nLignesCodes
            'Lecture de la 2e colonne du tableau des codes
            ModaliteEnCours = Codes(ligne, 2)

            'Vérification s'il existe une modalité nouvelle, on considère la logique de non existence
            If Not ExisteModalite(ModaliteEnCours, ListeModal, kModal) Then
                ' kModal must equal the number of entries added, since ExisteModalite searches
                ' only the first kModal items.
                kModal = kModal + 1
                ListeModal.Add(ModaliteEnCours)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Linear search of the first kModal entries of ListeModal; True on the first equal entry.
    ''' </summary>
    Private Function ExisteModalite(ByVal Modalite As String, ByVal ListeModal As System.Collections.Generic.List(Of String), ByVal kModal As Integer) As Boolean
        ' Déterminer si la modalité existe déjà dans la liste des modalités
        Dim Existe As Boolean = False
        For K = 0 To kModal - 1
            If ListeModal(K) = Modalite Then
                Existe = True
                Exit For
            End If
        Next
        Return Existe
    End Function

    ''' <summary>
    ''' Sets FichierOuvert False on cancel and leaves FichierCodification unchanged.
    ''' </summary>
    Public Sub OuvrirFichierCodification(ByRef FichierOuvert As Boolean)
        'Ouvrir le fichier regroupant les codes fichier Excel uniquement
        Dim mask As String = "Excel |*.xlsx" 'Masque de recherche
        Dim title As String = ShapeSelection.RechercheResource("T0001")

        Dim dialog As New OpenFileDialog() With {
                .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop),
                .FileName = "",                 'Nom de fichier initial 
                .Filter = mask,                 'Gestion des formats de fichier
                .Title = title
            }
        If (dialog.ShowDialog() = DialogResult.OK) Then
            FichierCodification = dialog.FileName
            ' RepertoireCodification becomes the start folder of the statistics dialog.
            RepertoireCodification = System.IO.Path.GetDirectoryName(FichierCodification)
            FichierOuvert = True
        Else
            FichierOuvert = False
        End If
    End Sub


    Public Sub OuvrirFichierStatistiques(ByRef FichierOuvert As Boolean)
        'Ouvrir le fichier contenant les statistiques seulement format Excel
        Dim mask As String = "Excel |*.xlsx"
        Dim title As String = ShapeSelection.RechercheResource("T0004")

        ' Starts in the folder of the code file; when none was chosen, RepertoireCodification is
        ' Nothing.
        Dim dialog As New OpenFileDialog() With {
                .InitialDirectory = RepertoireCodification,
                .FileName = "",                 'Nom de fichier initial 
                .Filter = mask,                 'Gestion des formats de fichier
                .Title = title
            }
        If (dialog.ShowDialog() = DialogResult.OK) Then
            FichierStatistiques = dialog.FileName
            RepertoireStatistiques = System.IO.Path.GetDirectoryName(FichierStatistiques)
            FichierOuvert = True
        Else
            FichierOuvert = False
        End If
    End Sub

    ''' <summary>
    ''' Removes \ / : " * ? &lt; , &gt; | ( and ), keeping the other characters in order. Example:
    ''' "A/B (2)" becomes "AB 2".
    ''' </summary>
    Public Sub CorrigerNomFichier(ByRef NomFichier As String)
        ' Corrige le nom de fichier passé pour le rendre conforme
        'Caractères interdits car destinés seulement pour le chemin : \ / : " | < >
        Dim Nf2 As String = ""
        ' An empty name is returned unchanged, with no message.
        If NomFichier <> "" Then
            Dim n As Integer = Len(NomFichier)
            For i4 = 1 To n
                Dim Car As String = Mid(NomFichier, i4, 1)
                Select Case Car
                    Case "\", "/", ":", """", "*", "?", "<", ",", ">", "|", "(", ")"
                    Case Else
                        Nf2 = Nf2 & Car
                End Select
            Next

            ' If every character was removed, the name becomes "Eclats_substitution" and the user
            ' is told.
            If Len(Nf2) > 0 Then
                NomFichier = Nf2
            Else
                Nf2 = "Un nom de remplacement a été défini : Eclats_substitution"
                NomFichier = "Eclats_substitution"
                MsgBox(ShapeSelection.RechercheResource("T0047") & vbNewLine & ShapeSelection.RechercheResource("T0048"), vbCritical, "Eclats")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the first sheet of the given workbook to a .txt file beside it: cells separated by
    ''' tabs, lines ended by CR LF. The path is stored in NomFichierTexte.
    ''' </summary>
    Private Sub ExporterFeuilleTexte(ByVal NomFichier As String)
        ' Crée un fichier texte dans le répertoire du fichier xlsx d'entrée passé en valeur 'NomFichier'
        ' et reprend le nom du fichier d'entrée mais sans l'extension
        ' exemple Coucou.xlsx devient Coucou.Txt (accessible via variable globale pour usage ultérieur dans procédure appelante pour affichage dans groupBox

        Dim FichierSortie
        FichierSortie = New SpreadsheetLight.SLDocument(NomFichier)

        NomFichierTexte = Path.GetDirectoryName(NomFichier) & "\" & Path.GetFileNameWithoutExtension(NomFichier) & ".txt"

        ' StreamWriter overwrites an existing file and writes UTF-8 by default.
        Dim FichierTexte As TextWriter = New StreamWriter(NomFichierTexte)

        Dim EndRowIndex, EndcolIndex As Integer
        EndRowIndex = Nothing
        EndcolIndex = Nothing
        Excel_nCols_nLignes(EndRowIndex, EndcolIndex, FichierSortie)

        Dim TexteComplet As String = ""

        Dim SeparateurDecimal As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        ' The whole text is built in memory and written once at the end.
        For i3 As Long = 1 To EndRowIndex
            'Lecture ligne par ligne + concaténation
            Dim LigneTexte As String = ""
            Dim TexteCellule As String
            For i4 As Long = 1 To EndcolIndex
                'Lecture cellule par cellule + concaténation
                TexteCellule = FichierSortie.GetCellValueAsString(i3, i4)
                'S'assurer qu'il n'y ait pas de point décimaux mais bien le séparateur décimal local
                TexteCellule = Replace(TexteCellule, ".", SeparateurDecimal)
                ' Ajout d'une tabulation après chaque cellule
                LigneTexte = LigneTexte & TexteCellule & vbTab
            Next
            ' Drops the tab after the last cell.
            LigneTexte = Mid(LigneTexte, 1, Len(LigneTexte) - 1)
            TexteComplet = TexteComplet & LigneTexte & vbCrLf

        Next

        'Ecriture dans fichier
        FichierTexte.Write(TexteComplet)
        FichierTexte.Close()

    End Sub

    ''' <summary>
    ''' Splits without a code file. Categories are the CheckedListBox6 items, and a row belongs to
    ''' one when its value in the ListBox2 column equals it.
    ''' </summary>
    Public Sub EclatementSansFichierCodes()
        ' Code 2
        '
        ' Etape préliminaire
        ' Suffixer de _N chaque variable numérique
        ' Suffixer de _R chaque colonne de ration ou moyenne
        ' Somme = N
        ' Moyenne par population = NH
        ' Moyenne par unité = NU
        ' Moyenne avec arrondi par unité UNI
        ' Moyenne médiane MED
        ' Moyenne pondérée par la population (s'arrêter là pour les ration)
        ' Moyenne pondérée : RTSPH (ration du taux de salarié à temps partiel pondéré par l'effectif total des ménages)
        ' Somme pondérée : NRPH (nombre de retraités et pensionnés pondérés par l'effectif total des ménages)
        '
        nLignesStats = Nothing
        Dim nColsStats As Integer
        nColsStats = Nothing
        Excel_nCols_nLignes(nLignesStats, nColsStats, FichierStats)

        Dim stat As String
        Dim kj As Integer

        ' Here every row from 2 and every column is checked for formulas; any formula aborts the
        ' run.
        For j = 2 To nLignesStats
            For k = 1 To nColsStats
                Dim value As String = FichierStats.GetCellFormula(j, k)
                If value <> "" Then
                    Dim Text As String = ShapeSelection.RechercheResource("T0133") & vbCrLf & vbCrLf
                    Text = Text & ShapeSelection.RechercheResource("T0134") & vbCrLf & vbCrLf
                    Text = Text & ShapeSelection.RechercheResource("T0135") & vbCrLf & vbCrLf
                    Text = Text & ShapeSelection.RechercheResource("T0136") & vbCrLf & vbCrLf
                    Text = Text & ShapeSelection.RechercheResource("T0040")
                    MsgBox(Text, vbCritical, "Eclats")
                    Form1.Hide()
                    Form1.Dispose()
                    Application.DoEvents()
                    Form0.Show()
                    Application.DoEvents()
                    Exit Sub
                End If
            Next
        Next

        stat = ShapeSelection.RechercheResource("T0037")
        ' Renumbers the step in the status text: any "3." becomes "1.".
        stat = Replace(stat, "3.", "1.")
        Form1.Label11.Text = stat & Form1.CheckedListBox6.CheckedItems.Count.ToString & ShapeSelection.RechercheResource("T0038") & TimeString  '"2. Lecture du fichier stat;  " 
        Form1.Label11.Visible = True
        Application.DoEvents()

        ' Création d'une copie du fichier stat avant de la traiter
        Dim FichierTemp
        Try
            ' Any earlier Temp.xlsx is replaced.
            If File.Exists(RepertoireStatistiques & "\Temp.xlsx") Then
                File.Delete(RepertoireStatistiques & "\Temp.xlsx")
            End If
            ' The copy is saved from FichierStats, so it has the changes made in memory (LIBGEO
            ' moved and renamed NOM, columns removed) on which the column lists are built.
            FichierStats.SaveAs(RepertoireStatistiques & "\Temp.xlsx")
            FichierTemp = New SpreadsheetLight.SLDocument(RepertoireStatistiques & "\Temp.xlsx")
        Catch ex As Exception
            MsgBox(ex.Message, vbCritical, "Eclats")
            Form1.Hide()
            Form1.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()
            Exit Sub
        End Try

        'Supprimer les premières lignes du fichier statistiques avant l'entête de colonnes
        FichierTemp.DeleteRow(1, LigneDebutStats - 1)

        FichierTemp.SelectWorksheet(Form1.ListBox3.SelectedItem.ToString)
        ' Trouver le nombre de colonnes puis le nombre de lignes n'est pas obligatoire
        Dim nColsStats2 As Integer = Nothing
        Dim nLignesStats2 As Integer = Nothing
        Excel_nCols_nLignes(nLignesStats2, nColsStats2, FichierTemp)

        ' Suffixer les noms de colonnes selon leur type, le libellé (NOM NAME NOMBRE NOME NUME) restant inchangé
        Dim j_LibEtab As Integer = 1
        ' Label columns (NOM, NAME, NOMBRE, NOME, NUME) keep their header untagged.
        For j = 2 To nColsStats2
            stat = FichierTemp.GetCellValueAsString(LigneDebutStats, j)
            If stat <> "" Then
                If stat = "NOM" OrElse stat = "NAME" OrElse stat = "NOMBRE" _
                                      OrElse stat = "NOME" OrElse stat = "NUME" Then  'NOM NAME NOMBRE NOME NUME
                    j_LibEtab += 1
                Else
                    Dim StatII As String = stat
                    For Each item In Form1.CheckedListBox1.CheckedItems
                        ' demander si la variable est une des variables numériques
                        If StatII = item.ToString Then
                            'Vérifier que la stat ne contienne pas déjà la lettre de fonction
                            Dim iLen As Integer = Len(StatII) - 3
                            ' Same tail check as in the codes path: names of three characters or
                            ' fewer stay untagged.
                            If iLen > 0 Then
                                If InStr(iLen, StatII, "_N_") = 0 Then StatII = StatII & "_N_" ' on rajoute la lettre N à la fin 
                            End If
                            j_LibEtab = j_LibEtab + 1
                        End If
                    Next

                    'Vérifier que la colonne ne figure pas déja dans la liste des ratios
                    For Each item In Form1.CheckedListBox2.CheckedItems
                        ' demander si la variable est une des variables de ration
                        If StatII = item.ToString Then
                            'Vérifier que la stat ne contienne pas déjà la lettre de fonction
                            Dim iLen As Integer = Len(StatII) - 3
                            If iLen > 0 Then
                                If InStr(iLen, StatII, "_R_") = 0 Then StatII = StatII & "_R_"
                            End If
                            j_LibEtab = j_LibEtab + 1
                        End If
                    Next

                    If InStr(StatII, "_N_") = 0 And InStr(StatII, "_R_") = 0 Then
                        'Vérifier que la stat ne contienne pas déjà la lettre de fonction
                        Dim iLen As Integer = Len(StatII) - 3
                        If iLen > 0 Then
                            If InStr(iLen, StatII, "_Q_") = 0 Then StatII = StatII & "_Q_"
                        End If
                        j_LibEtab = j_LibEtab + 1
                    End If

                    ' Tagged names are written into the temporary copy, where the tags drive the
                    ' column formats below.
                    FichierTemp.SetCellValue(LigneDebutStats, j, StatII)
                End If
            End If
        Next

        'Lecture des colonnes à extraire
        Dim ColTransfA(Form1.CheckedListBox3.CheckedIndices.Count) As Integer
        ' ColTransfA holds the ticked CheckedListBox3 indexes from 1; those columns are removed
        ' from each output file before it is saved.
        Dim ColListeFichier As Integer = 0

        For Each Col In Form1.CheckedListBox3.CheckedIndices
            ColListeFichier += 1
            ColTransfA(ColListeFichier) = Col

        Next

        'Sélectionner l'activ cell en première case de tableau
        FichierTemp.SetActiveCell("A1")

        ' Déterminer la liste des colonnes dont les données ont un type Q, R, N
        Dim TabQRN(nColsStats2) As String
        ' Tags are read from row 1 of the copy. A name without _Q_, _R_ or _N_ is treated as text.
        For I = 1 To nColsStats2
            stat = FichierTemp.GetCellValueAsString(1, I)
            If InStr(1, stat, "_Q_") > 0 Then
                TabQRN(I) = "Q"
            ElseIf InStr(1, stat, "_R_") > 0 Then
                TabQRN(I) = "R"
            ElseIf InStr(1, stat, "_N_") > 0 Then
                TabQRN(I) = "N"
            Else ' cas des variables non numériques comme le libellé
                TabQRN(I) = ""
            End If
        Next

        ' Déterminer la liste des modalités à prendre dans le
        Dim kComptModal As Integer = 0
        ' kModal counts every CheckedListBox6 item, ticked or not. Only ticked ones are written
        ' below.
        kModal = Form1.CheckedListBox6.Items.Count
        'Remplir le tableau kListeModal (liste de toutes les modalités de la listbox
        'indépendamment de la sélection éventuelle
        ListeModal.Clear()
        For i As Integer = 0 To kModal - 1
            ListeModal.Add(Form1.CheckedListBox6.Items(i).ToString)
        Next

        stat = ShapeSelection.RechercheResource("T0039")
        ' Renumbers the step in the status text: any "4." becomes "2.".
        stat = Replace(stat, "4.", "2.")
        Form1.Label11.Text = stat & Form1.CheckedListBox6.CheckedItems.Count.ToString & ShapeSelection.RechercheResource("T0038") & TimeString  '"3.  Création des fichiers de stats par COVADIS" 
        Form1.Label11.Visible = True
        Application.DoEvents()
        System.Threading.Thread.Sleep(2000)

        '' Créer les fichiers de sortie par modalité de substitution de codeINSEE existant dans ListeCode de la listbox5
        'Choix de l'option avec tableau : dans tous les cas le tableau est utilisé pour définir la liste des communes à sortir
        Dim LigneCelluleVide As Long

        Dim TabMsgFin(kModal) As String

        For kModal01 = 0 To kModal - 1
            'check si la modalité en cours est bien cochée dans CheckedListBox6  Si CheckedListBox6.CheckBox(l'indice du fichier d.text)  = true alors traiter le fichier sinon le squipper
            '-------------- à inclure en cas de choix des couvertures seulement
            If Stopper Then
                ' On stop, Temp.xlsx is removed and Stopper reset to False before returning to
                ' Form0, so the next run is not stopped at once.
                stat = ShapeSelection.RechercheResource("T0040") & vbNewLine
                MsgBox(stat, vbExclamation, "Eclats")
                Try
                    File.Delete(RepertoireStatistiques & "\Temp.xlsx")
                Catch
                End Try
                Stopper = False
                Form1.Hide()
                Form1.Dispose()
                Application.DoEvents()
                Form0.Show()
                Application.DoEvents()
                Exit Sub
            End If

            Dim ModaliteEnCours As String = ListeModal(kModal01)

            For Each item In Form1.CheckedListBox6.CheckedItems
                stat = item.ToString
                If stat = ModaliteEnCours Then GoTo ModaliteCochee
            Next

            GoTo Skip1
            'Cette étiquette sert à "sauter" toute valeur non cochée de la liste des valeurs de CheckedListBox6
ModaliteCochee:

            FichierSortie = New SpreadsheetLight.SLDocument

            For I = 1 To nColsStats2
                stat = FichierTemp.GetCellValueAsString(1, I)
                FichierSortie.SetCellValue(1, I, stat)
            Next

            ' j_LibEtab is reused as the number of CheckedListBox3 items and bounds the header
            ' search for data styles.
            j_LibEtab = Form1.CheckedListBox3.Items.Count

            'Colorier les cellules de l'entête
            Dim StyleCode01 As New SpreadsheetLight.SLStyle
            StyleCode01 = FichierSortie.CreateStyle
            StyleCode01.Alignment.WrapText = True
            For I04 As Integer = 1 To nColsStats2 + 1
                stat = FichierTemp.GetCellValueAsString(1, I04)
                StyleCode01 = FichierSortie.GetCellStyle(1, I04)
                Dim taille As Object
                Select Case I04
                    Case 1
                        taille = 20
                    Case 2  'colonne des libellés
                        If stat = "NOM" OrElse stat = "NAME" OrElse stat = "NOMBRE" _
                                              OrElse stat = "NOME" OrElse stat = "NUME" Then
                            taille = 40
                        Else
                            taille = 15
                        End If
                    Case Else
                        taille = 15
                End Select
                FichierSortie.SetColumnWidth(I04, taille)
                For i2 = 1 To nColsStats2
                    Dim EnteteSortie As String = FichierSortie.GetCellValueAsString(1, i2)
                    If stat = EnteteSortie Then
                        Dim cell = FichierTemp.GetCellStyle(1, I04)
                        StyleCode01 = DirectCast(cell, SpreadsheetLight.SLStyle)
                        Select Case TabQRN(I04)
                            Case "Q"
                                'vert clair Creer une famille de couleurs SLColor Yellow1 Y Dark to Y light 
                                StyleCode01.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.PaleGreen, Color.Black)
                                StyleCode01.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
                                StyleCode01.FormatCode = "### ### ### ### ##0"
                            Case "R"
                                'Bleu clair    
                                StyleCode01.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.LightCyan, Color.Black)
                                StyleCode01.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
                                StyleCode01.FormatCode = "### ##0.00"
                            Case "N"
                                'Jaune clair 
                                StyleCode01.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.MistyRose, Color.Black)
                                StyleCode01.FormatCode = "@"
                                StyleCode01.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
                            Case Else
                                'Beige
                                StyleCode01.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.Ivory, Color.Black)
                        End Select
                        ' Header and data cells here also get the font Microsoft Sans Serif, size
                        ' 9.
                        StyleCode01.SetFont("Microsoft Sans Serif", 9)
                        FichierSortie.SetCellStyle(1, i2, StyleCode01)
                    End If
                Next

            Next


            For i As Integer = 1 To kj
                stat = FichierSortie.GetCellValueAsString(1, i)
                Dim taille As Object
                Select Case i   ' Largeur de colonne
                    Case 1
                        taille = 20
                    Case 2  'colonne des libellés
                        If stat = "NOM" OrElse stat = "NAME" OrElse stat = "NOMBRE" _
                                            OrElse stat = "NOME" OrElse stat = "NUME" Then
                            taille = 40
                        Else
                            taille = 15
                        End If
                    Case Else
                        taille = 15
                End Select
                FichierSortie.SetColumnWidth(i, taille)
            Next


            'Coloriage de couleur
            '--------------------
            Dim StyleCode02 As New SpreadsheetLight.SLStyle
            StyleCode02 = FichierSortie.CreateStyle
            Dim StyleTab(nColsStats2 + 1) As SpreadsheetLight.SLStyle

            For i4 = 1 To nColsStats2 + 1
                stat = FichierTemp.GetCellValueAsString(1, i4)
                For i5 = 1 To j_LibEtab + 1
                    Dim EnteteSortie As String = FichierSortie.GetCellValueAsString(1, i5)
                    If stat = EnteteSortie Then
                        Dim cell = FichierTemp.GetCellStyle(2, i4)
                        StyleCode02 = DirectCast(cell, SpreadsheetLight.SLStyle)
                        Select Case TabQRN(i4)
                            Case "Q"
                                'vert clair Creer une famille de couleurs SLColor Yellow1 Y Dark to Y light 
                                StyleCode02.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.PaleGreen, Color.Black)
                                StyleCode02.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
                                StyleCode02.FormatCode = "### ### ### ### ##0"
                            Case "R"
                                'Bleu clair    
                                StyleCode02.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.LightCyan, Color.Black)
                                StyleCode02.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
                                StyleCode02.FormatCode = "### ##0.00"
                            Case "N"
                                'Jaune clair 
                                StyleCode02.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.MistyRose, Color.Black)
                                StyleCode02.FormatCode = "@"
                                StyleCode02.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
                            Case Else
                                'Beige
                                StyleCode02.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.Ivory, Color.Black)
                        End Select
                        StyleCode02.SetFont("Microsoft Sans Serif", 9)
                        StyleTab(i4) = StyleCode02
                    End If
                Next
            Next

            'Determiner la hauteur des lignes
            Dim rowHauteur As Double = FichierTemp.GetHeight(3, 2)
            rowHauteur = rowHauteur - 0.25


            'Sans migraine inutile : chercher le nombre de lignes de FichierStats
            nLignesStats = Nothing
            nColsStats = Nothing
            ' Rows and columns are measured again on the copy before each category's sort and
            ' scan.
            Excel_nCols_nLignes(nLignesStats, nColsStats, FichierTemp)

            'Lancer le tri x2
            Dim ExistModal As Boolean = False
            ' iModal + 1 is the output row of each match, below the header in row 1.
            Dim iModal As Integer = 0  'comptage du nombre de lignes dans le fichier sortie
            ' Without a code file, ListBox2 lists the statistics headers from column 2 onward, so
            ' item index 0 is sheet column 2. That is where the offset of 2 comes from.
            Dim ColonneModalite As Integer = Form1.ListBox2.SelectedIndex + 2
            ' Data rows are sorted on the category column before the scan, so the rows of one
            ' category sit together. The loop below depends on this, because it stops at the first
            ' non-matching row after a match.
            FichierTemp.Sort(2, 1, nLignesStats + 1, nColsStats, ColonneModalite, True)
            Dim ModaliteTrouvee As Boolean = False
            For i3 = 2 To nLignesStats
                ' The category is matched against the cell text of the sort column.
                If CStr(FichierTemp.GetCellValueAsString(i3, ColonneModalite)) = ModaliteEnCours Then
                    ModaliteTrouvee = True
                    iModal += 1
                    For i4 = 1 To nColsStats2
                        stat = FichierTemp.GetCellValueAsString(i3, i4)
                        If stat = "" Then
                            If Not ExistModal Then
                                LigneCelluleVide = iModal + 1

                                Dim MsgModal As String = ShapeSelection.RechercheResource("T0137") & LigneCelluleVide.ToString & ShapeSelection.RechercheResource("T0138") _
                                        & i4.ToString & " !" & vbCrLf & Form1.ListBox2.SelectedItem.ToString & " = " & ModaliteEnCours & vbCrLf
                                TabMsgFin(kModal01) = MsgModal
                                ExistModal = True
                            End If
                            FichierSortie.SetCellValue(iModal + 1, i4, stat)
                        Else
                            Select Case TabQRN(i4)
                                Case "Q"
                                    Dim NombreQ As Double = Val(stat)
                                    FichierSortie.SetCellValue(iModal + 1, i4, NombreQ)
                                Case "R"
                                    Dim NombreR As Double = Val(stat)
                                    FichierSortie.SetCellValue(iModal + 1, i4, NombreR)
                                Case "N"
                                    FichierSortie.SetCellValue(iModal + 1, i4, stat)
                                Case Else
                                    FichierSortie.SetCellValue(iModal + 1, i4, stat)
                            End Select
                            Try
                                FichierSortie.SetCellStyle(iModal + 1, i4, StyleTab(i4))
                            Catch
                            End Try
                        End If
                    Next
                    Try
                        FichierSortie.SetRowHeight(iModal + 1, rowHauteur)   'Hauteur de ligne
                    Catch
                    End Try

                ElseIf ModaliteTrouvee = True Then
                    ' After a run of matching rows ends, no later row can match because of the
                    ' sort above, so the scan stops here.
                    Exit For
                End If
            Next

            FichierSortie.SetActiveCell("A1")
            Dim NomFeuille As String

            ' Redéfinir le nom de la feuille
            NomFeuille = Form1.ListBox3.SelectedItem.ToString
            CorrigerNomFichier(NomFeuille)
            FichierSortie.RenameWorksheet("Sheet1", NomFeuille)

            'Sauvegarde si la ligne n'est pas vide
            If iModal > 0 Then
                ' Same naming rule as with a code file, including the removal of "_N_".
                Dim nom_fichier As String
                nom_fichier = Form1.ListBox2.SelectedItem.ToString & "_" & ModaliteEnCours & "_"
                nom_fichier = Form1.TextBox1.Text & nom_fichier & Form1.TextBox2.Text
                CorrigerNomFichier(nom_fichier)

                nom_fichier = Replace(nom_fichier, "_N_", "")
                Dim SaveFichier As String

                If Form1.CheckBox3.Checked Then
                    'Associer dans le nom une sauvegarde de l'original 
                    SaveFichier = RepertoireStatistiques & "\" & nom_fichier & "_" & System.IO.Path.GetFileNameWithoutExtension(FichierStatistiques) & ".xlsx"
                Else
                    SaveFichier = RepertoireStatistiques & "\" & nom_fichier & ".xlsx"
                End If

                'Supprimer colonne doublon formule 
                For j = ColListeFichier To 1 Step -1
                    ' Same mapping as in the codes path: item i of CheckedListBox3 is column i +
                    ' 2, deleted right to left so earlier deletions do not shift later ones.
                    FichierSortie.DeleteColumn(ColTransfA(j) + 2, 1)
                Next

                ' Output rows 2 to iModal + 1 are sorted on column 1 before saving.
                FichierSortie.Sort(2, 1, iModal + 1, nColsStats, 1, True)
                FichierSortie.SaveAs(SaveFichier)
                kComptModal = kComptModal + 1
                stat = ShapeSelection.RechercheResource("T0041")
                ' Renumbers the step in the status text: any "5." becomes "3.".
                stat = Replace(stat, "5.", "3.")
                stat = stat & " [" & kComptModal.ToString & "]  " & nom_fichier & "xlsx"
                Dim stat2 As String = Mid(stat, 1, 85)
                If stat <> stat2 Then stat2 = stat2 & "..."
                Form1.Label11.Text = stat2
                Application.DoEvents()
                System.Threading.Thread.Sleep(400)
                'Export éventuel de toutes les feuilles au format texte
                If Form1.CheckBox2.Checked = True Then
                    ExporterFeuilleTexte(SaveFichier)
                    stat = ShapeSelection.RechercheResource("T0042") & " [" & kComptModal.ToString & "]  " & nom_fichier & ".txt"
                    stat2 = Mid(stat, 1, 85)
                    If stat <> stat2 Then stat2 = stat2 & "..."
                    Form1.Label11.Text = stat2
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(400)
                End If
            End If

Skip1:
        Next kModal01


        'affichage d'un message en fin de traitement / synthèse des modalités ayant produit 0 ligne (erreur à la fusion des modalités)
        Dim TexteMsgFin As String = ""
        For kModal02 = 0 To kModal - 1
            If TabMsgFin(kModal02) <> "" Then
                TexteMsgFin = TexteMsgFin + TabMsgFin(kModal02) & vbCrLf
            End If
        Next


        If TexteMsgFin <> "" Then
            TexteMsgFin = TexteMsgFin + vbCrLf + ShapeSelection.RechercheResource("T0139")
            MsgBox(TexteMsgFin, vbInformation, "Eclats")
        End If

        Try
            File.Delete(RepertoireStatistiques & "\Temp.xlsx")
        Catch
        End Try

        Form1.Label11.Text = ""
        MsgBox(ShapeSelection.RechercheResource("T0034") & TimeString, vbInformation, "Eclats")
        Application.DoEvents()

    End Sub

End Module
