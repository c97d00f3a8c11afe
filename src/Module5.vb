' Lets the user give a data type to each column of a chosen worksheet in the statistics workbook,
' then rewrites that workbook so its cells carry the matching fill and number format.
' SelectDataAtyper loads the workbook into the shared FichierStats and lists its sheets.
' TyperVariables reads the header row of the selected sheet and colors each name in
' Form7.ListView1 by the _Q_, _R_ or _N_ marker it contains. ColorierVariablesTypees turns those
' list colors into cell fills and formats, and EnregistrerVariablesTypees writes cleaned headers,
' keeps a backup copy, saves and calls ExcelCopyFile. ExcelCopyFile reads each fill back through
' ExcelCopyFileFormat, so the colors set in FichierStats decide whether each cell is stored as an
' integer, a double or text.
Imports System.IO
Imports SpreadsheetLight
Imports PatternValues = DocumentFormat.OpenXml.Spreadsheet.PatternValues

Module Module5

    ''' <summary>
    ''' Read only at the end of TyperVariables, where it must be True, with at least one unmarked
    ''' header, for Form7 to be shown again.
    ''' </summary>
    Public YaChangementType As Boolean

    ''' <summary>
    ''' Entry point: resets and shows Form7, then checks the FichierOK flag passed to
    ''' OuvrirFichierStatistiques before loading any sheet.
    ''' </summary>
    Sub SelectDataAtyper()
        Form7.ListBox2.Items.Clear()
        Form7.Panel2.Visible = False
        Form7.Panel3.Hide()
        Form7.Show()
        Dim FichierOK As Boolean
        OuvrirFichierStatistiques(FichierOK)
        ' On a False flag the form is disposed rather than just hidden, and control goes back to
        ' Form0; each DoEvents lets the window change repaint before the next one.
        If FichierOK = False Then
            MsgBox(RechercheResource("T0002") & vbCrLf & vbCrLf & RechercheResource("T0003"), vbCritical, "Eclats")
            Form7.Hide()
            Form7.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()
            Exit Sub
        End If
        ListeFeuillesAtyper()
        ' With a single sheet there is nothing to choose, so the first sheet is selected and
        ' Button1 is clicked in code; otherwise the first sheet is preselected and the user
        ' confirms in Panel2.
        If Form7.ListBox2.Items.Count = 1 Then
            Form7.ListBox2.SetSelected(0, True)
            Form7.Panel2.Show()
            Form7.Button1.PerformClick()
        Else
            Form7.ListBox2.SetSelected(0, True)
            Form7.Panel2.Show()
        End If
    End Sub

    ''' <summary>
    ''' Lists the header row of the sheet chosen in ListBox2 and counts the headers that still lack
    ''' a type marker. It also sets the shared LigneDebutStats to 1, which
    ''' EnregistrerVariablesTypees uses as the row to write names into, and nLignesStats to the
    ''' sheet's last row.
    ''' </summary>
    Sub TyperVariables()
        FichierStats.SelectWorksheet(Form7.ListBox2.SelectedItem.ToString)
        ' Lire les noms de colonne mais pas les renseignements associés car fichier statistiques pas encore à jour
        Dim nCols As Integer = FichierStats.GetWorksheetStatistics.EndColumnIndex
        Dim VariableTypée As String
        Dim DernièreColonneUtile As Integer
        ' Sized nCols so that indexes 1 to nCols are column numbers; element 0 stays unused.
        Dim NomsVariables(nCols) As String
        nLignesStats = 0
        nLignesStats = FichierStats.GetWorksheetStatistics.EndRowIndex
        LigneDebutStats = 1
        Form7.ListView1.Items.Clear()
        Form7.ListView1.View = View.Details
        Form7.ListView1.Columns.Add("")
        ' A single headerless column wider than the control, with scrolling on, so long names are
        ' not clipped.
        Form7.ListView1.Columns(0).Width = Form7.ListView1.Width + 300
        Form7.ListView1.HeaderStyle = ColumnHeaderStyle.None
        Form7.ListView1.Scrollable = True
        ' Item i - 1 is always the one just added, because the loop leaves at the first blank
        ' header before adding anything for it; list position therefore equals column number minus
        ' one.
        For i As Integer = 1 To nCols
            VariableTypée = FichierStats.GetCellValueAsString(LigneDebutStats, i)
            NomsVariables(i) = VariableTypée
            If VariableTypée = "" Then Exit For
            Form7.ListView1.Items.Add(VariableTypée)
            ' Markers are tested in the order _Q_, _R_, _N_, so a name holding several takes the
            ' first: "X_R_Q_" turns PaleGreen. Headers with no marker stay Ivory.
            If InStr(1, VariableTypée, "_Q_") > 0 Then
                Form7.ListView1.Items(i - 1).BackColor = Color.PaleGreen()
            ElseIf InStr(1, VariableTypée, "_R_") > 0 Then
                Form7.ListView1.Items(i - 1).BackColor = Color.LightCyan
            ElseIf InStr(1, VariableTypée, "_N_") > 0 Then
                Form7.ListView1.Items(i - 1).BackColor = Color.MistyRose
            Else
                Form7.ListView1.Items(i - 1).BackColor = Color.Ivory
            End If
        Next i
        ' Searches back from the last column for the last stored name; entries after the first
        ' blank header were never set and compare equal to "" in VB, so this stops at the last
        ' listed header.
        For i As Integer = nCols To 1 Step -1
            If NomsVariables(i) <> "" Then
                DernièreColonneUtile = i
                Exit For
            End If
        Next i
        ' Counts headers with none of the three markers. For "Age_N_", "Sexe", "Poids_R_" nd is 1,
        ' since only "Sexe" is untyped.
        Dim nd As Integer = 0
        For i As Integer = 1 To DernièreColonneUtile
            VariableTypée = NomsVariables(i)
            If InStr(1, VariableTypée, "_Q_") = 0 And InStr(1, VariableTypée, "_R_") = 0 And InStr(1, VariableTypée, "_N_") = 0 Then nd += 1
        Next i
        Form7.Label2.Text = RechercheResource("T0171") & nd.ToString
        If nd > 0 And YaChangementType Then Form7.Show()
    End Sub

    ''' <summary>
    ''' Replaces the shared FichierStats with a fresh document loaded from FichierStatistiques; the
    ''' reads and writes in TyperVariables, AfficherValeurSelectListView1, ColorierVariablesTypees
    ''' and EnregistrerVariablesTypees all go through this instance.
    ''' </summary>
    Private Sub ListeFeuillesAtyper()
        FichierStats = New SLDocument(FichierStatistiques)
        Dim SheetName As List(Of String)
        SheetName = FichierStats.GetSheetNames
        For Each N As String In SheetName
            Form7.ListBox2.Items.Add(N)
        Next N
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Builds a header name character by character: apostrophe and tab become "_", the characters "
    ''' / \ * ? &lt; &gt; | and : are dropped, accented Latin letters lose their accent, Æ and æ
    ''' become A and a, ð becomes o, and digits, ASCII letters, "_" and spaces are kept. "Taux d'été
    ''' %" gives "Taux d_ete Pct"; an empty name gives "".
    ''' </summary>
    Private Function SupprimerCaractèresInterdits(ByVal NomVariable As String) As String
        Dim ChaineCorrigée As String = ""
        Dim Car As String
        For i As Long = 1 To Len(NomVariable)
            Car = Mid(NomVariable, i, 1)
            Select Case Car
                Case " "
                    Car = " "
                Case "'"
                    Car = "_"
                Case vbTab
                    Car = "_"
                Case Chr(34)
                    Car = ""
                Case Chr(47)
                    Car = ""
                Case Chr(92)
                    Car = ""
                Case Chr(42)
                    Car = ""
                Case Chr(63)
                    Car = ""
                Case Chr(60)
                    Car = ""
                Case Chr(62)
                    Car = ""
                Case Chr(124)
                    Car = ""
                Case Chr(58)
                    Car = ""

                Case "À"
                    Car = "A"
                Case "Á"
                    Car = "A"
                Case "Â"
                    Car = "A"
                Case "Ã"
                    Car = "A"
                Case "Ä"
                    Car = "A"
                Case "Å", "Æ"
                    Car = "A"
                Case "Ç"
                    Car = "C"
                ' The only substitution that lengthens the name: one character becomes three.
                Case "%"
                    Car = "Pct"
                Case "È"
                    Car = "E"
                Case "É"
                    Car = "E"
                Case "Ê"
                    Car = "E"
                Case "Ë"
                    Car = "E"
                Case "Ì"
                    Car = "I"
                Case "Í"
                    Car = "I"
                Case "Î"
                    Car = "I"
                Case "Ï"
                    Car = "I"
                Case "Ñ"
                    Car = "N"
                Case "Ò"
                    Car = "O"
                Case "Ó"
                    Car = "O"
                Case "Ô"
                    Car = "O"
                Case "Õ"
                    Car = "O"
                Case "Ö"
                    Car = "O"
                Case "Ø"
                    Car = "O"
                Case "Ù"
                    Car = "U"
                Case "Ú"
                    Car = "U"
                Case "Û"
                    Car = "U"
                Case "Ü"
                    Car = "U"
                Case "à"
                    Car = "a"
                Case "á"
                    Car = "a"
                Case "â"
                    Car = "a"
                Case "ã"
                    Car = "a"
                Case "ä"
                    Car = "a"
                Case "å"
                    Car = "a"
                Case "æ"
                    Car = "a"
                Case "ç"
                    Car = "c"
                Case "è"
                    Car = "e"
                Case "é"
                    Car = "e"
                Case "ê"
                    Car = "e"
                Case "ë"
                    Car = "e"
                Case "ì"
                    Car = "i"
                Case "í"
                    Car = "i"
                Case "î"
                    Car = "i"
                Case "ï"
                    Car = "i"
                Case "ñ"
                    Car = "n"
                Case "ð"
                    Car = "o"
                Case "ò"
                    Car = "o"
                Case "ó"
                    Car = "o"
                Case "ô"
                    Car = "o"
                Case "õ"
                    Car = "o"
                Case "ö"
                    Car = "o"
                Case "ø"
                    Car = "o"
                Case "ù"
                    Car = "u"
                Case "ú"
                    Car = "u"
                Case "û"
                    Car = "u"
                Case "ü"
                    Car = "u"

                Case "0"
                    Car = Car
                Case "1"
                    Car = Car
                Case "2"
                    Car = Car
                Case "3"
                    Car = Car
                Case "4"
                    Car = Car
                Case "5"
                    Car = Car
                Case "6"
                    Car = Car
                Case "7"
                    Car = Car
                Case "8"
                    Car = Car
                Case "9"
                    Car = Car

                Case "A"
                    Car = Car
                Case "B"
                    Car = Car
                Case "C"
                    Car = Car
                Case "D"
                    Car = Car
                Case "E"
                    Car = Car
                Case "F"
                    Car = Car
                Case "G"
                    Car = Car
                Case "H"
                    Car = Car
                Case "I"
                    Car = Car
                Case "J"
                    Car = Car
                Case "K"
                    Car = Car
                Case "L"
                    Car = Car
                Case "M"
                    Car = Car
                Case "N"
                    Car = Car
                Case "O"
                    Car = Car
                Case "P"
                    Car = Car
                Case "Q"
                    Car = Car
                Case "R"
                    Car = Car
                Case "S"
                    Car = Car
                Case "T"
                    Car = Car
                Case "U"
                    Car = Car
                Case "V"
                    Car = Car
                Case "W"
                    Car = Car
                Case "X"
                    Car = Car
                Case "Y"
                    Car = Car
                Case "Z"
                    Car = Car

                Case "a"
                    Car = Car
                Case "b"
                    Car = Car
                Case "c"
                    Car = Car
                Case "d"
                    Car = Car
                Case "e"
                    Car = Car
                Case "f"
                    Car = Car
                Case "g"
                    Car = Car
                Case "h"
                    Car = Car
                Case "i"
                    Car = Car
                Case "j"
                    Car = Car
                Case "k"
                    Car = Car
                Case "l"
                    Car = Car
                Case "m"
                    Car = Car
                Case "n"
                    Car = Car
                Case "o"
                    Car = Car
                Case "p"
                    Car = Car
                Case "q"
                    Car = Car
                Case "r"
                    Car = Car
                Case "s"
                    Car = Car
                Case "t"
                    Car = Car
                Case "u"
                    Car = Car
                Case "v"
                    Car = Car
                Case "w"
                    Car = Car
                Case "x"
                    Car = Car
                Case "y"
                    Car = Car
                Case "z"
                    Car = Car

                Case "_"
                    Car = "_"

                ' Characters not listed, such as ß, œ, Ý, "-" or ".", become a space rather than
                ' being dropped.
                Case Else
                    Car = " "
            End Select
            ChaineCorrigée = ChaineCorrigée & Car
        Next i
        Return ChaineCorrigée
    End Function

    ''' <summary>
    ''' Writes the cleaned names back over row LigneDebutStats, column i + 1 for list item i, then
    ''' saves FichierStats over FichierStatistiques and rebuilds it with ExcelCopyFile. Before
    ''' saving, the file still on disk is copied next to it under its name plus the T0180 resource
    ''' text, so the backup holds the content from before this save.
    ''' </summary>
    Sub EnregistrerVariablesTypees()
        Dim NomVariable As String, Renseignement As String, FichierASauver As String, FichierCopie As String
        For i As Integer = 0 To (Form7.ListView1.Items.Count - 1)
            NomVariable = Form7.ListView1.Items(i).Text
            NomVariable = SupprimerCaractèresInterdits(NomVariable)
            FichierStats.SetCellValue(LigneDebutStats, i + 1, NomVariable)
        Next i
        ' Enregistrer une copie sauvegarde
        FichierASauver = Path.GetDirectoryName(FichierStatistiques)
        FichierCopie = Path.GetFileNameWithoutExtension(FichierStatistiques)
        FichierCopie = FichierASauver & "\" & FichierCopie & RechercheResource("T0180")
        ' An existing backup is deleted first because File.Copy does not overwrite. If deleting or
        ' copying fails, the workbook is still saved, but ExcelCopyFile, the final message and the
        ' return to Form0 are skipped and Form7 stays open.
        Try
            If File.Exists(FichierCopie) Then
                File.Delete(FichierCopie)
            End If
            File.Copy(FichierStatistiques, FichierCopie)
        Catch ex As Exception
            MsgBox(ex.Message, vbCritical, "Eclats")
            Form7.Cursor = Cursors.Default
            Application.DoEvents()
            FichierStats.SaveAs(FichierStatistiques)
            Exit Sub
        End Try
        FichierStats.SaveAs(FichierStatistiques)
        ' Same path for input and output: the just-saved workbook is read and rewritten in place,
        ' turning each cell's value into the type its fill color stands for.
        ExcelCopyFile(FichierStatistiques, FichierStatistiques)
        ' Restores the cursor that ColorierVariablesTypees set to WaitCursor.
        Form7.Cursor = Cursors.Default
        Form7.Button2.Hide()
        Form7.Label8.Hide()
        Application.DoEvents()
        Renseignement = RechercheResource("T0177") & vbCrLf & FichierStatistiques & vbCrLf & RechercheResource("T0178") & vbCrLf & vbCrLf
        Renseignement = Renseignement & RechercheResource("T0060") & vbCrLf & FichierStatistiques & vbCrLf & RechercheResource("T0179")
        MsgBox(Renseignement, vbInformation, "Eclats")
        Application.DoEvents()
        Form7.Hide()
        Form7.Dispose()
        Form0.Show()
    End Sub

    ''' <summary>
    ''' Index of the list item whose column was last previewed; written only by
    ''' AfficherValeurSelectListView1 in this module.
    ''' </summary>
    Public LastFocusedItem As Long

    ''' <summary>
    ''' Fills ListBox1 with the values of the column matching the focused item in ListView1, header
    ''' first, as a preview.
    ''' </summary>
    Sub AfficherValeurSelectListView1()
        Dim Col As Long = 0
        Dim Value As String
        Dim nD As Integer
        Form7.ListBox1.Items.Clear()
        ' With no focused item, FocusedItem is Nothing and reading Index throws; the method then
        ' leaves with ListBox1 empty.
        Try
            Col = Form7.ListView1.FocusedItem.Index + 1
        Catch
            Exit Sub
        End Try
        nLignesStats = FichierStats.GetWorksheetStatistics.EndRowIndex()
        ' Caps the preview at 500 rows: a sheet ending at row 1200 shows at most rows 1 to 500,
        ' and fewer if an empty cell comes first.
        If nLignesStats > 500 Then
            nD = 500
        Else
            nD = nLignesStats
        End If
        For i As Long = 1 To nD
            Value = FichierStats.GetCellValueAsString(i, Col)
            If Value = "" Then Exit For
            Form7.ListBox1.Items.Add(Value)
        Next i
        LastFocusedItem = Form7.ListView1.FocusedItem.Index
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Applies a fill and number format to every cell of the used range, row by row, according to
    ''' the color each column's list item received in TyperVariables. Only FichierStats in memory
    ''' changes; the file is written later by EnregistrerVariablesTypees, which also resets the
    ''' WaitCursor set here.
    ''' </summary>
    Sub ColorierVariablesTypees()
        nLignesStats = 0
        Dim nColonnes As Integer = 0
        Excel_nCols_nLignes(nLignesStats, nColonnes, FichierStats)
        Dim Renseignement As String = RechercheResource("T0088")
        Form7.Label8.Text = Renseignement
        Form7.Label8.Show()
        Application.DoEvents()
        Form7.Panel3.Hide()
        Form7.Button3.Hide()
        Form7.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Dim Style
        For Lg = 1 To nLignesStats
            ' True only when Lg is a multiple of 100: at 200 both sides are 2, at 250 the division
            ' gives 2.5 against 2. The label therefore refreshes every 100 rows.
            If Lg / 100 = Lg \ 100 Then
                Form7.Label8.Text = Renseignement & " " & RechercheResource("T0223") & " " & Lg.ToString & " / " & nLignesStats.ToString
                Application.DoEvents()
            End If
            For Col = 1 To Math.Min(nColonnes, Form7.ListView1.Items.Count)
                ' Column Col takes its type from list item Col - 1. The list stops at the first
                ' blank header, and the columns after it keep their style. Row 1 is styled too.
                Dim CouleurDeFond = Form7.ListView1.Items(Col - 1).BackColor()
                ' Starts from the cell's current style so its other settings are kept; only the
                ' fill and the format code change.
                Style = FichierStats.GetCellStyle(Lg, Col)
                ' The list color is the type: PaleGreen gets an integer format, LightCyan two
                ' decimals, and MistyRose and Ivory the text format "@". Other colors get an Ivory
                ' fill and keep their format code. ExcelCopyFileFormat later reads the first color
                ' passed to SetPattern back as the foreground color.
                Select Case CouleurDeFond
                    Case Color.PaleGreen
                        Style.Fill.SetPattern(PatternValues.Solid, Color.PaleGreen, Color.Black)
                        Style.FormatCode = "### ### ### ### ##0"
                    Case Color.LightCyan
                        Style.Fill.SetPattern(PatternValues.Solid, Color.LightCyan, Color.Black)
                        Style.FormatCode = "### ##0.00"
                    Case Color.MistyRose
                        Style.Fill.SetPattern(PatternValues.Solid, Color.MistyRose, Color.Black)
                        Style.FormatCode = "@"
                    Case Color.Ivory
                        Style.Fill.SetPattern(PatternValues.Solid, Color.Ivory, Color.Black)
                        Style.FormatCode = "@"
                    Case Else
                        Style.Fill.SetPattern(PatternValues.Solid, Color.Ivory, Color.Black)
                End Select
                FichierStats.SetCellStyle(Lg, Col, Style)
            Next Col
        Next Lg
    End Sub

    ''' <summary>
    ''' Measures the used range of the currently selected sheet of FichierExcel and returns it
    ''' through the two ByRef arguments, so callers must select the sheet first, as ExcelCopyFile
    ''' does.
    ''' </summary>
    Public Sub Excel_nCols_nLignes(ByRef nLignes As Integer, ByRef nCols As Integer, ByVal FichierExcel As SLDocument)
        Dim CptBlancs As Integer = 0
        Dim DerniereColonne As Integer = 0
        ' 16384 columns and 1048576 rows are the worksheet limits of the format. The scan stops
        ' after 10 consecutive blanks and gives the last non-empty cell found: headers in columns
        ' 1, 2 and 4 give nCols = 4.
        For Colonne = 1 To 16384
            If FichierExcel.GetCellValueAsString(1, Colonne) <> "" Then
                DerniereColonne = Colonne
                CptBlancs = 0
            Else
                CptBlancs += 1
            End If
            If CptBlancs = 10 Then Exit For
        Next Colonne
        nCols = DerniereColonne
        Dim CptVide As Integer = 0
        Dim Ligne As Integer = 0
        ' Each row costs up to nCols reads. With rows 1 to 50 filled, 51 to 55 empty, 56 filled
        ' and then ten empty rows, nLignes is 56; a gap of ten or more empty rows ends the scan,
        ' so rows below it are not counted.
        For Lg = 1 To 1048576
            ' A row counts when one of its cells under a header is filled, the first one or not.
            If Enumerable.Range(1, Math.Max(nCols, 1)).Any(Function(Col) FichierExcel.GetCellValueAsString(Lg, Col) <> "") Then
                Ligne = Lg
                CptVide = 0
            Else
                CptVide += 1
            End If
            ' on tolère 10 lignes vides consécutives mais pas plus
            If CptVide = 10 Then Exit For
        Next Lg
        nLignes = Ligne
    End Sub

    ''' <summary>
    ''' Rebuilds Infile as a new workbook written to Outfile: every sheet, every cell of its used
    ''' range with its style, and the column widths. Row 1 is copied as text; below it, each cell's
    ''' value is rewritten according to the type ExcelCopyFileFormat reads from its fill.
    ''' </summary>
    Public Sub ExcelCopyFile(ByVal Infile As String, ByVal Outfile As String)
        Dim Value As Long
        Dim ValueDouble As Double
        Dim ValueString As String
        Dim TypeCellule As String = ""
        Dim FichierSource As New SLDocument(Infile)
        Dim FichierDestination As New SLDocument
        ' A new SLDocument starts with a default sheet named "Sheet1". The delete is repeated on
        ' the saved file at the end, unless a source sheet of that name was copied into it.
        FichierDestination.DeleteWorksheet("Sheet1")
        Dim nLignes, nCols As Integer
        Dim StyleCellule
        ' Decimal separator of the current culture, for example "," under a French culture; it
        ' replaces "." in text cells.
        Dim Separateur As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim SheetName As List(Of String)
        SheetName = FichierSource.GetSheetNames
        For Each N As String In SheetName
            Form7.Label8.Text = RechercheResource("T0224") & " «" & N & "»"
            Application.DoEvents()
            ' AddWorksheet returns False when a sheet of that name already exists, which can only
            ' be the default sheet left by a failed delete; selecting it then sends the writes
            ' there.
            If Not FichierDestination.AddWorksheet(N) Then FichierDestination.SelectWorksheet(N)
            FichierSource.SelectWorksheet(N)
            Excel_nCols_nLignes(nLignes, nCols, FichierSource)
            ' Widths are read from the source before the cell loop and applied after it; CInt
            ' rounds them to whole units.
            Dim WidthCell(nCols) As Integer
            For w = 1 To nCols
                WidthCell(w) = CInt(FichierSource.GetColumnWidth(w))
            Next
            For Lg = 1 To nLignes
                For Col = 1 To nCols
                    StyleCellule = FichierSource.CreateStyle()
                    StyleCellule = FichierSource.GetCellStyle(Lg, Col)
                    TypeCellule = ExcelCopyFileFormat(StyleCellule)
                    FichierDestination.SetCellStyle(Lg, Col, StyleCellule)
                    If Lg = 1 Then
                        ValueString = FichierSource.GetCellValueAsString(Lg, Col)
                        FichierDestination.SetCellValue(Lg, Col, ValueString)
                    ElseIf TypeCellule = "int64" Then
                        Dim tmpN As String = FichierSource.GetCellValueAsString(Lg, Col)
                        Value = CLng(Math.Round(Val(tmpN), 0, MidpointRounding.AwayFromZero))
                        FichierDestination.SetCellValue(Lg, Col, Value)
                    ElseIf TypeCellule = "double" Then
                        ValueDouble = FichierSource.GetCellValueAsDouble(Lg, Col)
                        FichierDestination.SetCellValue(Lg, Col, ValueDouble)
                    ElseIf TypeCellule = "String" Then
                        ValueString = FichierSource.GetCellValueAsString(Lg, Col)
                        ValueString = Replace(ValueString, ".", Separateur)
                        FichierDestination.SetCellValue(Lg, Col, ValueString)
                    Else
                        ValueString = FichierSource.GetCellValueAsString(Lg, Col)
                        ValueString = Replace(ValueString, ".", Separateur)
                        FichierDestination.SetCellValue(Lg, Col, ValueString)
                    End If
                Next Col
            Next Lg
            For Col = 1 To nCols
                FichierDestination.SetColumnWidth(Col, WidthCell(Col))
            Next
        Next N
        FichierDestination.SaveAs(Outfile)
        FichierSource.CloseWithoutSaving()
        ' The output is reopened to delete the default sheet a second time; if a source sheet was
        ' named Sheet1 in any letter case, it is kept.
        Dim FichierPourDelete As New SLDocument(Outfile)
        If Not SheetName.Exists(Function(Nom) String.Compare(Nom, "Sheet1", True) = 0) Then FichierPourDelete.DeleteWorksheet("Sheet1")
        FichierPourDelete.SaveAs(Outfile)
    End Sub

    ''' <summary>
    ''' Maps a cell style's pattern foreground color to a storage type. The four ARGB values are
    ''' those of Color.PaleGreen, LightCyan, MistyRose and Ivory that ColorierVariablesTypees sets,
    ''' so a PaleGreen cell gives "int64", a LightCyan one "double", and every other color "string".
    ''' The argument is typed Object, so Fill and PatternForegroundColor are resolved at run time.
    ''' </summary>
    Private Function ExcelCopyFileFormat(ByVal StyleCellule As Object) As String

        Dim CouleurFond = StyleCellule.Fill.PatternForegroundColor
        Dim RésultatFonction As String
        Select Case CouleurFond
            Case Color.FromArgb(255, 152, 251, 152)
                RésultatFonction = "int64"
            Case Color.FromArgb(255, 224, 255, 255)
                RésultatFonction = "double"
            Case Color.FromArgb(255, 255, 228, 225)
                RésultatFonction = "string"
            Case Color.FromArgb(255, 255, 255, 240)
                RésultatFonction = "string"
            Case Else
                RésultatFonction = "string"
        End Select
        Return (RésultatFonction)
    End Function

End Module
