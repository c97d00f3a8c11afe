Imports System.IO
Imports System.IO.StreamReader
Imports System.Text
Imports System.Threading

''' <summary>
''' Converts sets of shapefile files (.shp geometry, .shx index, .dbf attributes, optional .cpg code
''' page) into one PostScript-based .AI vector file per folder. It also writes a tab-separated text
''' dump of each attribute table. For every shapefile, LireDBF loads the table into the shared
''' TabDbf grid and the user picks identifier columns in FormIdenSHP. FormerIdentifiantDBF then
''' builds one identifier per record, and LireSHP appends a layer of parts tagged with those
''' identifiers. Once a folder is read, Projeter converts or projects the points, AffecterSegment
''' numbers the parts that share an identifier, and the .AI writer scales and draws every layer.
''' Module-level state (global bounds, nUnitesMax, the DBF arrays, ControleBouton7 and the reuse
''' flags) carries data between these steps, so they must run in this order.
''' </summary>
Module ImporterSHP
    ''' <summary>
    ''' One drawable part: a point, one polyline part or one polygon ring. Coord is 1-based with
    ''' index 0 unused, and nPointsPoly is the count of used entries. Iden holds the record
    ''' identifier, which AffecterSegment later suffixes with "-n".
    ''' </summary>
    Structure Polygone
        Dim Iden As String
        Dim nPointsPoly As Long
        Dim Coord() As PointF
        Dim Inactif As Boolean
        ''' <summary>
        ''' 1-based ordinal of this part among the parts that share its base identifier in the same
        ''' layer; AffecterSegment assigns it.
        ''' </summary>
        Dim NumSegment As Long
        Dim CentreHorsPolygone As Boolean
    End Structure

    ''' <summary>
    ''' One layer per shapefile. FondPolygone is 1-based, with nPolygones used entries after LireSHP
    ''' trims it. NomCalque ends in ".P", ".L" or ".S", and the .AI writer reads those last two
    ''' characters to choose how the whole layer is drawn.
    ''' </summary>
    Structure Calque
        Dim NomCalque As String
        Dim nPolygones As Long
        Dim FondPolygone() As Polygone
        Dim NomCalqueAssocie As String
    End Structure

    ''' <summary>
    ''' Identifier column choice per shapefile. The first index is the file's 1-based position among
    ''' the files of a folder that have a DBF, the second is the column's order in ListBox3, and the
    ''' value is the TabDbf column number. It is kept across folders so that a remembered choice can
    ''' be replayed by position. Bounds are 200 files and 100 columns.
    ''' </summary>
    Public PositionsIdentifiantTousCalques(200, 100) As Long
    ''' <summary>
    ''' Encoding name for the current DBF: the upper-cased content of the .cpg file, or "DEFAULT"
    ''' when there is none. It is passed to ChaineEncoding for every field value.
    ''' </summary>
    Public EncodageDBF As String
    Public FichierDBF As String
    ''' <summary>
    ''' Upper-cased base name of the current DBF, prepended to the SEQUENCE column to build the
    ''' PREFIXE/SEQUENCE column. The user can replace it through ModifierPrefixSequence.
    ''' </summary>
    Public Prefixe As String
    ''' <summary>
    ''' One identifier per DBF record, 1-based in record order, built by FormerIdentifiantDBF.
    ''' LireSHP pairs entry i with the i-th record of the .shx index.
    ''' </summary>
    Public IdenDBF() As String

    Public TabCalques() As Calque
    Public TabCalquesCheck() As Boolean

    ''' <summary>
    ''' Set to 0 before each busy-wait loop and changed by the form's buttons to release it. The
    ''' value 2 after the column dialog makes the caller skip the current shapefile.
    ''' </summary>
    Public ControleBouton7 As Long

    ''' <summary>
    ''' Same layers and parts as the working layer array, but holding source coordinates. Projeter
    ''' writes the original values here while it overwrites the working copy with converted ones.
    ''' </summary>
    Public FondCoordGeo() As Calque
    ''' <summary>
    ''' False while Projeter runs, and True once FondCoordGeo holds the source coordinates of every
    ''' layer.
    ''' </summary>
    Public YaFondCoordGeo As Boolean
    Public RecoderSHP As Boolean
    Public DejaLuDBF As Boolean
    Public CodesRecodage(,) As String
    Public nLignesRecode As Long
    Public numVarRecode As Integer

    ''' <summary>
    ''' DBF field names are stored in 11 bytes padded with null characters. This upper-cases each
    ''' character and drops every Chr(0), so a padded "name" becomes "NAME"; an empty input gives an
    ''' empty string.
    ''' </summary>
    Function NettoyerVarNomShp(texte As String) As String
        Dim Letti As String, i As Integer, a As String
        a = ""
        ' Mid$ and Len are 1-based, so t runs over every character once.
        For t = 1 To Len(texte)
            Letti = UCase(Mid$(texte, t, 1))
            i = Asc(Letti)
            If i <> 0 Then a = a & Letti
        Next t
        NettoyerVarNomShp = a
    End Function

    ''' <summary>
    ''' Entry point of one import run. When the chosen folder has subfolders, each subfolder is a
    ''' separate batch with its own output file, and the sub returns without reading shapefiles in
    ''' the chosen folder itself. Only a folder without subfolders has its own files processed, by
    ''' the second half below.
    ''' </summary>
    Sub ImporterFichierSHP(RepertoireATraiter As String)

        Dim NbSousRepertoires, CollectionRepertoires As Object
        Dim Repertoire, NomExt, NomCourtFichierEntreeAvecExtension As String
        Dim NbFichiersTexteEntree As Integer
        Dim i, n, l As Long
        Dim NumChoix As Integer, ProcessLancerChoix As Integer
        Dim SupDeuxPointsSousDossierSHP As String
        Dim NbFichiersTexte, NbSHPlus As Integer
        Dim NomCourtFichierSortie As String
        Dim SortieAIdbf As String
        Dim FondCoordAI() As Calque
        Dim EncodingDBF As String

        Repertoire = RepertoireATraiter
        CollectionRepertoires = Directory.GetDirectories(Repertoire)

        NbSHPlus = 0
        ' The count only decides which mode runs and is shown as the total in the progress title.
        For Each dir In CollectionRepertoires
            NbSHPlus = NbSHPlus + 1
        Next

        'SELECTION DES FICHIERS A TRAITER
        '--------------------------------
        If NbSHPlus <> 0 Then

            NumChoix = 0
            ' One pass per subfolder. NumChoix is the 1-based index of the current subfolder; it
            ' appears in the window title and limits the caption change to the first pass.
            For Each dir In CollectionRepertoires
                NumChoix = NumChoix + 1
                Repertoire = dir.ToString
                NbSousRepertoires = New System.IO.DirectoryInfo(Repertoire).GetFiles()

                ' Global bounds restart for each folder, so the scaling of its output depends only
                ' on its own shapefiles.
                InitialiserMinMaxTousCalques()

                NbFichiersTexteEntree = 0
                ' NbFichiersTexte counts the layers read in this folder and is passed ByRef to
                ' LireSHP, which increments it. Restarting at 0 makes the next folder's layers
                ' overwrite indexes from 1 in FondCoordAI and FondCoordGeo.
                NbFichiersTexte = 0

                For Each fi In NbSousRepertoires
                    NomExt = System.IO.Path.GetExtension(fi.name)
                    NomExt = UCase(NomExt)

                    ' Only .shp files drive the loop; the matching .dbf, .shx and .cpg names come
                    ' from the same base name. The test ignores case because NomExt was
                    ' upper-cased.
                    If NomExt = ".SHP" Then

                        NomCourtFichierEntreeAvecExtension = fi.Name
                        ' The position of the extension in the upper-cased name, minus one, is the
                        ' base-name length. For "Roads.SHP", InStr gives 6, so n is 5 and the base
                        ' name is "Roads".
                        n = InStr(1, UCase(NomCourtFichierEntreeAvecExtension), NomExt) - 1
                        NomCourtFichierEntree = Mid(NomCourtFichierEntreeAvecExtension, 1, n)
                        ' Sibling files are looked up with the same base name in the same folder,
                        ' joined with a backslash.
                        NomFichierShp = Repertoire & "\" & NomCourtFichierEntree & ".shp"
                        NomFichierDbf = Repertoire & "\" & NomCourtFichierEntree & ".dbf"
                        NomFichierShx = Repertoire & "\" & NomCourtFichierEntree & ".shx"

                        'VERIF ENCODAGE NON STANDARD DBF (et lecture si présence)
                        Dim FichierCpg As New FileInfo(Repertoire & "\" & NomCourtFichierEntree & ".cpg")
                        Dim FichierCpgez = FichierCpg.Exists
                        ' Default used when there is no .cpg or when reading it fails.
                        EncodageDBF = "DEFAULT"
                        If FichierCpgez = True Then
                            Dim tr As IO.StreamReader
                            Try
                                ' The .cpg is read with the default code page, and its whole
                                ' content, including any line break, becomes the encoding name
                                ' after upper-casing.
                                tr = New IO.StreamReader(Repertoire & "\" & NomCourtFichierEntree & ".cpg", System.Text.Encoding.Default)
                                EncodageDBF = tr.ReadToEnd
                                tr.Close()
                                EncodageDBF = UCase(EncodageDBF)
                            Catch ex As Exception
                            End Try
                        End If


                        Dim FichierDbfer = New FileInfo(NomFichierDbf).Exists
                        Dim Alerte1, Alerte2, Alerte3, Alerte4, AlerteComplement As String
                        Alerte1 = ""
                        Alerte2 = ""
                        Alerte3 = ""
                        Alerte4 = ""
                        Alerte1 = RechercheResource("RAI184")
                        Alerte2 = RechercheResource("RAI185")
                        Alerte3 = RechercheResource("RAI186")
                        AlerteComplement = RechercheResource("RAI187")
                        ' Without its .dbf a shapefile has no identifiers, so it is reported and
                        ' skipped. NbFichiersTexteEntree counts only files that have one, and that
                        ' count is the key into PositionsIdentifiantTousCalques.
                        If FichierDbfer = False Then
                            MsgBox(Alerte1 & vbCrLf & NomFichierDbf & vbCrLf & Alerte2 & vbCrLf & NomFichierShp & vbCrLf & Alerte3 & vbCrLf & Repertoire & " ." & vbCrLf & vbCrLf & AlerteComplement, MsgBoxStyle.Exclamation)
                        Else
                            NbFichiersTexteEntree = NbFichiersTexteEntree + 1
                            ' Must come before the dialog and the identifier step, which read
                            ' TabDbf, NombreDeVariablesDbf and NombreEnregistrementsDBF as filled
                            ' here.
                            LireDBF(NomFichierDbf, EncodageDBF)

                            If NumChoix = 1 Then FormIdenSHP.Text = RechercheResource("RAI013")
                            'PAS DE NOUVEL IDEN DBF SI CHOIX PRECEDENT CONSERVE
                            If DejaChoisiIdentifiant = False Then
                                AfficherVariableDBF()
                                ' A value of 2 skips this shapefile: it gets no identifiers, no
                                ' layer and no text dump, although it has already been counted in
                                ' NbFichiersTexteEntree.
                                If ControleBouton7 = 2 Then Continue For
                            End If
                            FormerIdentifiantDBF(NbFichiersTexteEntree, DejaChoisiIdentifiant)
                            ' Appends one layer to FondCoordAI and FondCoordGeo, increments
                            ' NbFichiersTexte and widens the global bounds with every point read.
                            LireSHP(NomFichierShp, NomFichierShx, FondCoordAI, FondCoordGeo, NbFichiersTexte)

                            'FIN SELECTION FICHIERS A TRAITER
                            '--------------------------------

                            NomFichierTexte = fi.name
                            NomExt = System.IO.Path.GetExtension(fi.name)
                            n = InStr(1, NomFichierTexte, NomExt)
                            ' Cuts at the first occurrence of the extension, leaving the base name
                            ' used for the text dump and, for the last file, for the output name.
                            NomFichierTexte = Mid(NomFichierTexte, 1, n - 1)

                            'GEST FICHIER DBF2TXT
                            If DossierSortieAI <> "" Then NomCourtFichierSortie = Repertoire & "\" & NomFichierTexte & "_DataDBF_.txt" Else NomCourtFichierSortie = Repertoire & "\" & NomFichierTexte & "_DataDBF_.txt"
                            ' Writes the attribute table next to the shapefile as
                            ' <base>_DataDBF_.txt, using the identifiers just built.
                            EnregistrerDbfTexte(NomCourtFichierSortie)

                        End If
                    End If
                Next

                '' FIN SELECTION FICHIERS A TRAITER
                '------------------------------------

                FormIdenSHP.Text = RechercheResource("RAI041") & " ?"
                ' All layers of the folder are read before this call, because the default
                ' projection centre comes from their combined bounds.
                Projeter(NbFichiersTexte, FondCoordAI, FondCoordGeo, NbSHPlus, NumChoix, NomFichierTexte)
                ' Must run after Projeter and before the writer. The writer groups parts by the
                ' text before "-", which only exists once this step has appended the "-n"
                ' suffixes.
                AffecterSegment(NbFichiersTexte, FondCoordAI)

                SortieAIdbf = ""
                ' With several shapefiles, the output name is the text up to and including the
                ' first "_" of the last file's base name, followed by a resource string. For
                ' "dep_2010" that gives "dep_" plus the suffix; a name without "_" leaves only the
                ' suffix.
                If NbFichiersTexteEntree > 1 Then
                    n = InStr(1, NomFichierTexte, "_")
                    If n > 0 Then
                        SortieAIdbf = Mid(NomFichierTexte, 1, n)
                    End If

                    ' The .AI file is written into the folder being processed.
                    CreerFichierPhildigitApresImportation(NbFichiersTexte, FondCoordAI, Repertoire, SortieAIdbf & RechercheResource("RAI852"))

                Else

                    CreerFichierPhildigitApresImportation(NbFichiersTexte, FondCoordAI, Repertoire, NomFichierTexte)

                End If

                ' A ticked CheckBox1 keeps the current column choice for every following folder.
                ' Otherwise the window is hidden, so the next folder starts from a fresh dialog.
                If FormIdenSHP.CheckBox1.Checked = True Then
                    DejaChoisiIdentifiant = True
                Else
                    'Effacer Fenêtre entre 2 SHP
                    FormIdenSHP.Hide()
                    Application.DoEvents()

                    FormIdenSHP.GroupBox16.Hide()
                    Application.DoEvents()

                End If

            Next

            FormIdenSHP.Hide()
            MsgBox(RechercheResource("RAI848"), MsgBoxStyle.Information)
            ' Returning here keeps the single-folder path below from running after subfolders were
            ' processed.
            Exit Sub

        End If

        'SELECTION DES FICHIERS A TRAITER
        '--------------------------------
        Repertoire = RepertoireATraiter

        ' Single-folder mode repeats the per-file steps above for the chosen folder only.
        NbSousRepertoires = New System.IO.DirectoryInfo(Repertoire).GetFiles()

        InitialiserMinMaxTousCalques()


        NbFichiersTexteEntree = 0
        NbFichiersTexte = 0
        For Each fi In NbSousRepertoires
            NomExt = System.IO.Path.GetExtension(fi.name)
            NomExt = UCase(NomExt)

            If NomExt = ".SHP" Then
                NomCourtFichierEntreeAvecExtension = fi.Name
                n = InStr(1, UCase(NomCourtFichierEntreeAvecExtension), NomExt) - 1
                NomCourtFichierEntree = Mid(NomCourtFichierEntreeAvecExtension, 1, n)
                NomFichierShp = Repertoire & "\" & NomCourtFichierEntree & ".shp"
                NomFichierDbf = Repertoire & "\" & NomCourtFichierEntree & ".dbf"
                NomFichierShx = Repertoire & "\" & NomCourtFichierEntree & ".shx"

                'VERIF ENCODAGE NON STANDARD DBF (et lecture si présence)
                Dim FichierCpg As New FileInfo(Repertoire & "\" & NomCourtFichierEntree & ".cpg")
                Dim FichierCpgez = FichierCpg.Exists
                EncodageDBF = "DEFAULT"
                If FichierCpgez = True Then
                    Dim tr As IO.StreamReader
                    Try
                        tr = New IO.StreamReader(Repertoire & "\" & NomCourtFichierEntree & ".cpg", System.Text.Encoding.Default)
                        EncodageDBF = tr.ReadToEnd
                        tr.Close()
                        EncodageDBF = UCase(EncodageDBF)
                    Catch ex As Exception
                    End Try
                End If

                Dim FichierDbfer = New FileInfo(NomFichierDbf).Exists
                Dim Alerte1, Alerte2, Alerte3, Alerte4, AlerteComplement As String
                Alerte1 = ""
                Alerte2 = ""
                Alerte3 = ""
                Alerte4 = ""

                Alerte1 = RechercheResource("RAI184")
                Alerte2 = RechercheResource("RAI185")
                Alerte3 = RechercheResource("RAI186")
                AlerteComplement = RechercheResource("RAI187")
                If FichierDbfer = False Then
                    MsgBox(Alerte1 & vbCrLf & NomFichierDbf & vbCrLf & Alerte2 & vbCrLf & NomFichierShp & vbCrLf & Alerte3 & vbCrLf & Repertoire & " ." & vbCrLf & vbCrLf & AlerteComplement, MsgBoxStyle.Exclamation)
                Else
                    NbFichiersTexteEntree = NbFichiersTexteEntree + 1
                    LireDBF(NomFichierDbf, EncodageDBF)

                    ' Here the column dialog is always shown. False is passed for reuse, so the
                    ' stored choice for each file position is overwritten.
                    FormIdenSHP.Text = RechercheResource("RAI013")
                    AfficherVariableDBF()
                    If ControleBouton7 = 2 Then Continue For
                    FormerIdentifiantDBF(NbFichiersTexteEntree, False)
                    ' The layer is appended in the same way as in subfolder mode.
                    LireSHP(NomFichierShp, NomFichierShx, FondCoordAI, FondCoordGeo, NbFichiersTexte)

                    '' FIN SELECTION FICHIERS A TRAITER
                    '------------------------------------

                    NomFichierTexte = fi.name
                    NomExt = System.IO.Path.GetExtension(fi.name)
                    n = InStr(1, NomFichierTexte, NomExt)
                    NomFichierTexte = Mid(NomFichierTexte, 1, n - 1)
                    ' The text dump always goes next to the shapefile.
                    NomCourtFichierSortie = Repertoire & "\" & NomFichierTexte & "_DataDBF_.txt"
                    EnregistrerDbfTexte(NomCourtFichierSortie)

                End If
            End If
        Next


        FormIdenSHP.Text = RechercheResource("RAI041") & " ?"
        ' Reported as folder 1 of 1 in the window title.
        Projeter(NbFichiersTexte, FondCoordAI, FondCoordGeo, 1, 1, NomFichierTexte)
        AffecterSegment(NbFichiersTexte, FondCoordAI)

        ' Same output naming rule as in subfolder mode.
        If NbFichiersTexteEntree > 1 Then
            n = InStr(1, NomFichierTexte, "_")
            If n > 0 Then
                SortieAIdbf = Mid(NomFichierTexte, 1, n)
            End If

            CreerFichierPhildigitApresImportation(NbFichiersTexte, FondCoordAI, Repertoire, SortieAIdbf & RechercheResource("RAI852"))
        Else
            CreerFichierPhildigitApresImportation(NbFichiersTexte, FondCoordAI, Repertoire, NomFichierTexte)
        End If
        ' The dialog is hidden before the completion message.
        FormIdenSHP.Hide()

        MsgBox(RechercheResource("RAI848"), MsgBoxStyle.Information)
        Exit Sub

    End Sub


    ''' <summary>
    ''' Fills FormIdenSHP with the field list and a read-only preview of the first records, then
    ''' blocks in a DoEvents loop until a form button changes ControleBouton7. The grid column index
    ''' is the TabDbf column number minus one, which ModifierPrefixSequence relies on.
    ''' </summary>
    Sub AfficherVariableDBF()

        Dim n, n50 As Long
        Dim v, NumVar As Integer

        FormIdenSHP.ListBox2.Items.Clear()
        FormIdenSHP.ListBox3.Items.Clear()

        FormIdenSHP.DataGridView1.Columns.Clear()
        FormIdenSHP.TextBox6.Text = Prefixe

        FormIdenSHP.DataGridView1.AllowUserToAddRows = False

        ' The preview is capped at 50 rows: a table of 3 records shows 3, one of 400 shows 50.
        If NombreEnregistrementsDBF <= 50 Then
            n = NombreEnregistrementsDBF
        Else
            n = 50
        End If
        FormIdenSHP.DataGridView1.RowCount = n

        FormIdenSHP.ListBox2.BeginUpdate()

        ' The first field's column is created separately, then its cells are filled through
        ' CurrentCell, which also moves the grid selection.
        FormIdenSHP.DataGridView1.Columns.RemoveAt(0)
        FormIdenSHP.DataGridView1.Columns.Add("1", TabDbf(1, 0))
        FormIdenSHP.ListBox2.Items.Add(TabDbf(1, 0))
        FormIdenSHP.DataGridView1.RowCount = n

        For v = 1 To n
            FormIdenSHP.DataGridView1.CurrentCell = FormIdenSHP.DataGridView1(0, v - 1)
            FormIdenSHP.DataGridView1.CurrentCell.Value = TabDbf(1, v)
            FormIdenSHP.DataGridView1.CurrentCell.ReadOnly = True
        Next


        ' Covers the remaining fields, including the SEQUENCE and PREFIXE/SEQUENCE columns
        ' appended by LireDBF, so the user can also pick those as identifiers.
        For NumVar = 2 To NombreDeVariablesDbf
            FormIdenSHP.ListBox2.Items.Add(TabDbf(NumVar, 0))

            FormIdenSHP.DataGridView1.Columns.Add(Str(NumVar), TabDbf(NumVar, 0))

            For v = 1 To n
                FormIdenSHP.DataGridView1.CurrentCell = FormIdenSHP.DataGridView1(NumVar - 1, v - 1)
                FormIdenSHP.DataGridView1.CurrentCell.Value = TabDbf(NumVar, v)
                FormIdenSHP.DataGridView1.CurrentCell.ReadOnly = True
            Next
        Next


        FormIdenSHP.ListBox2.EndUpdate()
        FormIdenSHP.Width = 531
        FormIdenSHP.Height = 345

        FormIdenSHP.Label2.Text = RechercheResource("RAI013")
        FormIdenSHP.Label2.ForeColor = Color.Black
        FormIdenSHP.Label2.Font = New Font("Arial", 8, FontStyle.Regular)

        FormIdenSHP.Show()
        ' The selection is reset to the first cell before waiting.
        FormIdenSHP.DataGridView1.CurrentCell = FormIdenSHP.DataGridView1(0, 0)
        FormIdenSHP.GroupBox13.Visible = True
        ControleBouton7 = 0
        ' The wait keeps the interface responsive; the sub returns only after a form button sets
        ' ControleBouton7 to a nonzero value.
        Do While ControleBouton7 = 0
            Application.DoEvents()
        Loop

    End Sub
    ''' <summary>
    ''' Reads the DBF twice: through a binary reader for the record count and header size, and as
    ''' whole-file text for field descriptors and records. Text positions are 1-based Mid offsets,
    ''' which match byte offsets only when the default code page maps each byte to one character.
    ''' Results go to the shared NomVarDbf, TypeVarDbf, LongueurVarDbf and TabDbf. In TabDbf, row 0
    ''' holds the field names and rows 1..N the record values.
    ''' </summary>
    Sub LireDBF(FichierDbf As String, EncodageDBF As String)

        ReDim TypeVarDbf(1)
        ReDim LongueurVarDbf(1)
        Dim TailleFichier As Long
        Dim FileDbf As System.IO.FileInfo = New IO.FileInfo(FichierDbf)
        TailleFichier = FileDbf.Length

        ' Accepte fichiers de Type DbaseIV et V
        Dim TailleHeaderDBF As Long

        Dim AdresseVarDbf As Long
        Dim NomVarDbfPlus As String


        Dim FileStreamDBF As System.IO.FileStream = New IO.FileStream(FichierDbf, IO.FileMode.Open, IO.FileAccess.Read)
        Dim BinaryReaderDBF As New IO.BinaryReader(FileStreamDBF, Encoding.Default)

        BinaryReaderDBF.BaseStream.Seek(4, SeekOrigin.Begin)
        ' The record count is the little-endian Int32 at byte offset 4, and the header size is the
        ' Int16 at offset 8.
        NombreEnregistrementsDBF = BinaryReaderDBF.ReadInt32

        BinaryReaderDBF.BaseStream.Seek(8, SeekOrigin.Begin)
        TailleHeaderDBF = BinaryReaderDBF.ReadInt16

        BinaryReaderDBF.BaseStream.Seek(0, SeekOrigin.Begin)

        ReDim HeaderDBF(TailleHeaderDBF)
        HeaderDBF = BinaryReaderDBF.ReadBytes(TailleHeaderDBF)

        FileStreamDBF.Close()

        Dim TexteEntree As String
        TexteEntree = File.ReadAllText(FichierDbf, System.Text.Encoding.Default)

        ' Field descriptors start at byte offset 32, which is Mid position 33, and take 32 bytes
        ' each. The loop takes the name and type from the first 16 bytes and the length from byte
        ' 16, advancing 16 twice per field.
        AdresseVarDbf = 33
        NombreDeVariablesDbf = 0

        Dim TailleEnregistrements As Long
        Dim lignes As String

        Dim CodeRetour As Long
        Dim NomVar As String
        Dim LongueurVar As Long
        TailleEnregistrements = 0

        Do
            ' Characters 1..11 of this slice hold the padded name and character 12 holds the type.
            lignes = Mid(TexteEntree, AdresseVarDbf, 16)
            AdresseVarDbf = AdresseVarDbf + 16

            CodeRetour = Asc(Mid(lignes, 1, 1))
            ' A carriage return (13) where a descriptor would start ends the field list.
            If CodeRetour = 13 Then Exit Do

            NombreDeVariablesDbf = NombreDeVariablesDbf + 1

            NomVar = Mid(lignes, 1, 11)
            NomVar = NettoyerVarNomShp(NomVar)

            ReDim Preserve NomVarDbf(NombreDeVariablesDbf)
            ReDim Preserve TypeVarDbf(NombreDeVariablesDbf)
            ReDim Preserve LongueurVarDbf(NombreDeVariablesDbf)


            NomVarDbf(NombreDeVariablesDbf) = NomVar
            TypeVarDbf(NombreDeVariablesDbf) = Mid(lignes, 12, 1)

            lignes = Mid(TexteEntree, AdresseVarDbf, 1)
            AdresseVarDbf = AdresseVarDbf + 16

            ' The length is one byte read as a character code, so field lengths range from 0 to
            ' 255.
            LongueurVar = Asc(Mid(lignes, 1, 1))
            LongueurVarDbf(NombreDeVariablesDbf) = LongueurVar

            ' Each record starts with a one-byte deletion flag. Adding it to the first field makes
            ' TailleEnregistrements the full record size: fields of 10 and 4 bytes give 1 + 10 + 4
            ' = 15.
            If NombreDeVariablesDbf = 1 Then LongueurVar = LongueurVar + 1

            TailleEnregistrements = TailleEnregistrements + LongueurVar

        Loop Until CodeRetour = 13

        ' Le nombre d'enregistrements ne peut dépasser ce que contient le fichier
        Dim NombreMaxEnregistrementsDBF As Long
        ' Clamps the header count to what the file can hold. A 10,000-byte file with 100-byte
        ' records allows at most 100 records, and a negative count becomes 0. Math.Max avoids a
        ' division by zero when no field was found.
        NombreMaxEnregistrementsDBF = TailleFichier \ Math.Max(TailleEnregistrements, 1L)
        If NombreEnregistrementsDBF < 0 Then NombreEnregistrementsDBF = 0
        If NombreEnregistrementsDBF > NombreMaxEnregistrementsDBF Then NombreEnregistrementsDBF = NombreMaxEnregistrementsDBF

        Try
            ' Probes the encoding name. A failure is passed to ErreurEncodage, and reading
            ' continues either way.
            Encoding.GetEncoding(EncodageDBF)
        Catch
            ErreurEncodage(EncodageDBF)
        End Try

        ' Two extra columns are reserved for the SEQUENCE and PREFIXE/SEQUENCE columns added at
        ' the end.
        ReDim TabDbf(NombreDeVariablesDbf + 2, NombreEnregistrementsDBF)
        For NumVar = 1 To NombreDeVariablesDbf
            TabDbf(NumVar, 0) = NomVarDbf(NumVar)
        Next NumVar

        ' After the terminator the address has moved 16 past it, so stepping back 15 lands on the
        ' byte right after the terminator, where the first record begins.
        AdresseVarDbf = AdresseVarDbf - 15
        Dim AdresseEnregistrements As Long
        AdresseEnregistrements = AdresseVarDbf
        Dim NumEnregistrement As Long
        Dim EnregistrementDBF As String
        For NumEnregistrement = 1 To NombreEnregistrementsDBF
            ' Records follow each other with no gap, so each one is the next TailleEnregistrements
            ' characters.
            EnregistrementDBF = Mid(TexteEntree, AdresseEnregistrements, TailleEnregistrements)
            AdresseEnregistrements = AdresseEnregistrements + TailleEnregistrements

            Dim AdrVar, LongueurVar2 As Long
            Dim ValVarDbf As String

            ' Field values start at position 2 of each record, right after the deletion flag.
            AdrVar = 2
            For NumVar = 1 To NombreDeVariablesDbf
                LongueurVar2 = LongueurVarDbf(NumVar)
                ValVarDbf = Mid(EnregistrementDBF, AdrVar, LongueurVar2)

                ' Values are trimmed and stripped of null padding before being decoded again with
                ' the file's encoding.
                ValVarDbf = Trim(ValVarDbf)

                ValVarDbf = Replace(ValVarDbf, Chr(0), "")

                ' LECTURE FICHIER DBF AVEC BON ENCODING
                ValVarDbf = ChaineEncoding(ValVarDbf, EncodageDBF)

                TabDbf(NumVar, NumEnregistrement) = ValVarDbf

                AdrVar = AdrVar + LongueurVarDbf(NumVar)

            Next NumVar

        Next NumEnregistrement


        For NumVar = 1 To NombreDeVariablesDbf
            For NumEnregistrement = 1 To NombreEnregistrementsDBF
                lignes = TabDbf(NumVar, NumEnregistrement)
                lignes = RTrim(lignes)
                lignes = LTrim(lignes)
                ' A second pass upper-cases every stored value, so identifiers and the text dump
                ' are in capitals.
                TabDbf(NumVar, NumEnregistrement) = UCase(lignes)

            Next NumEnregistrement
        Next NumVar

        NombreDeVariablesDbf = NombreDeVariablesDbf + 1
        TabDbf(NombreDeVariablesDbf, 0) = "SEQUENCE"

        Dim LongueurMax, LongueurSeq As Long
        Dim ValSeq As String

        ' Str puts a leading space before positive numbers, so the digit count is Len - 1. With
        ' 250 records it is 3, and record 7 becomes "007", so sequence numbers have equal width
        ' and sort as text.
        LongueurMax = Len(Str(NombreEnregistrementsDBF)) - 1
        For NumEnregistrement = 1 To NombreEnregistrementsDBF
            lignes = Str(NumEnregistrement)
            lignes = Mid(lignes, 2)
            LongueurSeq = Len(lignes)
            Dim i As Long
            ValSeq = ""
            For i = 1 To LongueurMax - LongueurSeq
                ValSeq = ValSeq & "0"
            Next i

            TabDbf(NombreDeVariablesDbf, NumEnregistrement) = ValSeq & lignes
        Next

        ' The prefix is the DBF file name without its extension, upper-cased. "roads.dbf" gives
        ' "ROADS", so record 7 of 250 gets "ROADS007" in the last column.
        Prefixe = System.IO.Path.GetFileName(FichierDbf)
        Dim ExtFich As String
        ExtFich = System.IO.Path.GetExtension(FichierDbf)
        Dim n As Long
        n = InStr(1, Prefixe, ExtFich)
        Prefixe = UCase(Mid(Prefixe, 1, n - 1))

        ' NombreDeVariablesDbf now also counts the two generated columns. The last column is
        ' PREFIXE/SEQUENCE, right after SEQUENCE, and ModifierPrefixSequence relies on that order.
        NombreDeVariablesDbf = NombreDeVariablesDbf + 1
        TabDbf(NombreDeVariablesDbf, 0) = "PREFIXE/SEQUENCE"
        For NumEnregistrement = 1 To NombreEnregistrementsDBF
            TabDbf(NombreDeVariablesDbf, NumEnregistrement) = Prefixe & TabDbf(NombreDeVariablesDbf - 1, NumEnregistrement)
        Next

    End Sub

    ''' <summary>
    ''' Builds IdenDBF from the columns listed in ListBox3, in list order. On a fresh choice it maps
    ''' each listed name to its TabDbf column and stores that mapping under this file's position. On
    ''' reuse it takes the stored mapping without reading the names again.
    ''' </summary>
    Sub FormerIdentifiantDBF(NbFichiersTexteEntree As Integer, DejaChoisiIdentifiant As Boolean)

        Dim Iden As String
        Dim NumColumnCalque As Long
        Dim NomColonne As String
        Dim NbColonnes As Long
        NbColonnes = FormIdenSHP.ListBox3.Items.Count
        Dim iVar, v As Long, FromOtherCalquesAIdans As String

        If DejaChoisiIdentifiant = False Then

            Dim vv, FromOtherCalquesAINum(NbColonnes) As Long
            For v = 1 To NbColonnes
                NomColonne = FormIdenSHP.ListBox3.Items(v - 1)
                For vv = 1 To NombreDeVariablesDbf
                    If TabDbf(vv, 0) = NomColonne Then
                        FromOtherCalquesAINum(v) = vv
                        Exit For
                    End If
                Next vv
                ' The mapping is stored under (file position, list order) so that a later folder
                ' can replay it when reuse is on.
                PositionsIdentifiantTousCalques(NbFichiersTexteEntree, v) = FromOtherCalquesAINum(v)
            Next v

        End If

        ReDim IdenDBF(NombreEnregistrementsDBF)
        ' Each record's identifier joins the chosen columns' values in list order, then
        ' VeridIdenDBF filters it. Columns "DEP" = "12" and "COM" = "A 3" give "12A3".
        For iVar = 1 To NombreEnregistrementsDBF

            FromOtherCalquesAIdans = ""

            For v = 1 To NbColonnes
                NumColumnCalque = PositionsIdentifiantTousCalques(NbFichiersTexteEntree, v)
                FromOtherCalquesAIdans = FromOtherCalquesAIdans & TabDbf(NumColumnCalque, iVar)
            Next v
            FromOtherCalquesAIdans = VeridIdenDBF(FromOtherCalquesAIdans)
            ' An identifier left empty after filtering becomes "XIDEN", so no record has an empty
            ' identifier.
            If FromOtherCalquesAIdans = "" Then FromOtherCalquesAIdans = "XIDEN"

            IdenDBF(iVar) = FromOtherCalquesAIdans
        Next iVar

    End Sub


    ''' <summary>
    ''' After upper-casing and removing spaces, keeps only ASCII digits and capital letters, then
    ''' cuts to 20 characters. "Zone 12-b" gives "ZONE12B", and accented letters are dropped.
    ''' Because "-" never survives, AffecterSegment can treat the first "-" of an identifier as its
    ''' own separator.
    ''' </summary>
    Function VeridIdenDBF(Texte As String) As String

        Dim Letti As String, i As Long, a As String

        Texte = UCase(Texte)
        Texte = Replace(Texte, " ", "")
        'Supp espaces

        Dim LgnTexte As Long
        LgnTexte = Len(Texte)
        a = ""
        For t = 1 To LgnTexte
            Letti = Mid$(Texte, t, 1)
            i = Asc(Letti)

            ' Chiffres 0..9
            If (i >= 48 And i <= 57) Then
                a = a & Letti
                GoTo SuiteNomCalque3
            End If

            ' Lettres A...Z
            If (i >= 65 And i <= 90) Then
                a = a & Letti
                GoTo SuiteNomCalque3
            End If

SuiteNomCalque3:

        Next t


        ' A 25-character result keeps its first 20 characters.
        If Len(a) > 20 Then a = Mid$(a, 1, 20)
        VeridIdenDBF = a

    End Function

    ''' <summary>
    ''' The ByRef parameters hand the opened stream and reader back to the caller, which releases
    ''' them through FermerStreamsSHX.
    ''' </summary>
    Public Sub OuvrirStreamSHX(ByVal FichierSHX As String, ByRef FileStreamSHX As FileStream, ByRef BinaryReaderSHX As BinaryReader)
        FileStreamSHX = File.Open(FichierSHX, FileMode.Open, FileAccess.Read)
        BinaryReaderSHX = New BinaryReader(FileStreamSHX)
    End Sub
    Public Sub FermerStreamsSHX(ByVal FileStreamSHX As FileStream, ByVal BinaryReaderSHX As BinaryReader)
        ' Close the streams and readers.
        BinaryReaderSHX.Close()
        FileStreamSHX.Close()
    End Sub
    ''' <summary>
    ''' Same pattern for the geometry file; FermerStreamsSHP releases both objects.
    ''' </summary>
    Public Sub OuvrirStreamSHP(ByVal FichierSHP As String, ByRef FileStreamSHP As FileStream, ByRef BinaryReaderSHP As BinaryReader)
        FileStreamSHP = File.Open(FichierSHP, FileMode.Open, FileAccess.Read)
        BinaryReaderSHP = New BinaryReader(FileStreamSHP)
    End Sub
    Public Sub FermerStreamsSHP(ByVal FileStreamSHP As FileStream, ByVal BinaryReaderSHP As BinaryReader)
        ' Close the streams and readers.
        BinaryReaderSHP.Close()
        FileStreamSHP.Close()
    End Sub
    ''' <summary>
    ''' Left-pads a hex byte string to two characters: "" gives "00" and "A" gives "0A". Longer
    ''' strings are returned unchanged.
    ''' </summary>
    Function CompleteHexa(Byte1 As String) As String
        Select Case Len(Byte1)
            Case 0
                Byte1 = "00"
            Case 1
                Byte1 = "0" & Byte1
        End Select
        CompleteHexa = Byte1
    End Function
    ''' <summary>
    ''' Reverses the array in place, which changes the caller's bytes, then reads it with
    ''' BitConverter in machine byte order. On a little-endian machine the bytes 00 00 00 32 become
    ''' 32 00 00 00 and give 50. Big-endian header and index values go through here.
    ''' </summary>
    Function BigEndian32(ChaineBytes As Byte()) As Long
        Array.Reverse(ChaineBytes)
        BigEndian32 = System.BitConverter.ToInt32(ChaineBytes, 0)
    End Function

    ''' <summary>
    ''' Opens both files and leaves each reader just past its 100-byte main header. The .shx reader
    ''' then sits on the first 8-byte index record, and the .shp reader is ready for seeking.
    ''' </summary>
    Public Sub InitialiserSHX_SHP(FichierSHP As String, ByRef FileStreamSHP As FileStream, FichierSHX As String,
    ByRef FileStreamSHX As FileStream, ByRef BinaryReaderSHX As BinaryReader, ByRef BinaryReaderSHP As BinaryReader,
    ByRef ShapeType As Long, ByRef LongueurFichierSHP As Long)
        OuvrirStreamSHX(FichierSHX, FileStreamSHX, BinaryReaderSHX)
        ' Lecture (100 octets) du Header Principal SHX
        Dim CodeOut = BinaryReaderSHX.ReadBytes(100)
        ' The index is opened first; both files stay open until LireSHP closes them.
        OuvrirStreamSHP(FichierSHP, FileStreamSHP, BinaryReaderSHP)

        Dim SHPFileCode, LongueurFichierSHPHexa As Object
        ' Lecture (100 octets) du Header Principal SHP
        CodeOut = BinaryReaderSHP.ReadBytes(24)
        LongueurFichierSHPHexa = BinaryReaderSHP.ReadBytes(4)
        ' The file length is stored big-endian as a count of 16-bit words, so doubling gives
        ' bytes: a stored 50 means 100 bytes, a file with only its header.
        LongueurFichierSHP = BigEndian32(LongueurFichierSHPHexa)
        LongueurFichierSHP = LongueurFichierSHP * 2


        Dim Version As Long = BinaryReaderSHP.ReadInt32

        ' The version and the shape type follow as little-endian Int32 values; the shape type sets
        ' the kind of layer LireSHP creates.
        ShapeType = BinaryReaderSHP.ReadInt32
        ' The last 64 header bytes hold the file's bounding box, which is skipped; the global
        ' bounds are rebuilt from the points instead.
        CodeOut = BinaryReaderSHP.ReadBytes(64)

    End Sub
    ''' <summary>
    ''' Reads one record body, starting at its shape type, and appends one part per point or per
    ''' polyline/polygon part to layer NumCalquesAI of both arrays, each tagged with IdenEnCours.
    ''' nUnitesEnCours is the caller's part counter and grows by one per part. Capacity grows in
    ''' steps of 1000 through the module-level nUnitesMax shared with LireSHP.
    ''' </summary>
    Public Sub LireElementSHP(BinaryReaderSHP As BinaryReader, ShapeType As Long, ByRef nUnitesEnCours As Long, IdenEnCours As String,
                              NumCalquesAI As Integer, ByRef FondAI() As Calque, ByRef FondCoordGeo() As Calque)
        ' Lecture de l'enregistrement : type de forme

        Dim SHPShapeType As Long
        SHPShapeType = BinaryReaderSHP.ReadInt32
        Dim PosStream, nLignesAssociees As Long
        Dim ChampsMultiCodes, PremiereLigneVal() As Long, DerniereLigneVal() As Long, FinTrouvee As Long
        Dim PointBlanc As System.Drawing.PointF, MsgTmp(1) As String
        Dim XSHPn1 As String, YSHPn1 As String
        Dim XSHPplus As Double, YSHPplus As Double, NumPt As Long, NbPointInutiles As Long, NbPointsTotaux As Long
        Dim NbPointsAEnlever() As Long, NumPtSuprime As Long, DebutSupprime As Long, FinSupprime As Long

        Dim Alertem1 As String = ""
        Dim Alerte1m As String = ""
        Alertem1 = RechercheResource("RAI188")
        Alerte1m = RechercheResource("RAI158")



        ' Shape type 0 is a null shape and adds nothing, so that record's identifier gets no part.
        If SHPShapeType <> 0 Then
            ' A record whose type differs from the file header ends the whole application after
            ' the message.
            If SHPShapeType <> ShapeType Then

                MsgBox(Alertem1 & vbCrLf & Alerte1m, MsgBoxStyle.Critical)

                End

            End If

            Dim SHPShapeTypeIndiqué As String
            SHPShapeTypeIndiqué = ""

            Select Case SHPShapeType
                Case 1 '(Point)
                    ' Lecture (16 octets)
                    nUnitesEnCours = nUnitesEnCours + 1

                    ' Both arrays are enlarged together, so a part index is valid in both.
                    If nUnitesEnCours > nUnitesMax Then
                        nUnitesMax = nUnitesMax + 1000
                        ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nUnitesMax)
                        ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesMax)
                    End If
                    FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Iden = IdenEnCours
                    FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Iden = IdenEnCours
                    Dim NumPt2, TailleTableau As Long, CoordXYPtI As String, CoordXYPtJ As String
                    Dim CoordXYPtX, CoordXYPtY As Double
                    NumPt2 = 1 ' un seul sommet pour un point
                    TailleTableau = NumPt2
                    ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(TailleTableau)
                    ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(TailleTableau)

                    ' Coordinates go through Str and back through Val inside MinMaxTousCalques,
                    ' which also widens the global bounds. Str writes "." as the decimal separator
                    ' and Val reads it, so the round trip does not depend on regional settings.
                    CoordXYPtI = Str(BinaryReaderSHP.ReadDouble())
                    CoordXYPtJ = Str(BinaryReaderSHP.ReadDouble())

                    MinMaxTousCalques(CoordXYPtI, CoordXYPtJ, CoordXYPtX, CoordXYPtY)
                    FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt2).X = CoordXYPtX
                    FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt2).X = CoordXYPtX
                    FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt2).Y = CoordXYPtY
                    FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt2).Y = CoordXYPtY

                    ' A point part always has exactly one coordinate, at index 1.
                    FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).nPointsPoly = NumPt2
                    FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).nPointsPoly = NumPt2

                Case 3, 5 'Valeurs traitées : 3 (polyline), 5 (polygon)
                    'Boite englobante de 32 octets
                    BinaryReaderSHP.ReadBytes(32)

                    ' After the 32-byte bounding box come the part count, the total point count,
                    ' then one 0-based start index per part.
                    nLignesAssociees = BinaryReaderSHP.ReadInt32 ' Nombre de parties
                    ChampsMultiCodes = BinaryReaderSHP.ReadInt32 ' Nombre total de points
                    'Récupération des champs multi

                    ReDim PremiereLigneVal(nLignesAssociees)
                    ReDim DerniereLigneVal(nLignesAssociees)

                    ' Each part ends one point before the next part starts, and the last part ends
                    ' at the total point count minus one. Starts 0 and 5 with 12 points give parts
                    ' 0..4 (5 points) and 5..11 (7 points).
                    For Ligne = 1 To nLignesAssociees
                        FinTrouvee = BinaryReaderSHP.ReadInt32
                        PremiereLigneVal(Ligne) = FinTrouvee
                    Next Ligne
                    For v = 1 To nLignesAssociees - 1
                        DerniereLigneVal(v) = PremiereLigneVal(v + 1) - 1
                    Next v
                    DerniereLigneVal(nLignesAssociees) = ChampsMultiCodes - 1

                    ' Each part becomes a separate Polygone with the same identifier;
                    ' AffecterSegment later tells them apart as "-1", "-2", and so on.
                    For iPlygn = 1 To nLignesAssociees

                        nUnitesEnCours = nUnitesEnCours + 1
                        If nUnitesEnCours > nUnitesMax Then
                            nUnitesMax = nUnitesMax + 1000
                            ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nUnitesMax)
                            ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesMax)
                        End If

                        FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Iden = IdenEnCours
                        FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Iden = IdenEnCours

                        Dim SegmentNum As Long
                        SegmentNum = 1
                        For i = 1 To nUnitesEnCours - 1

                            If FondAI(NumCalquesAI).FondPolygone(i).Iden = IdenEnCours Then
                                SegmentNum = SegmentNum + 1
                            End If
                        Next i

                        NumPt = 0

                        'fin entete SHP
                        NbPointInutiles = 0
                        ' Point storage starts at 1000 entries and grows by 1000. Points are read
                        ' in file order, which is part order because parts are stored one after
                        ' another.
                        NbPointsTotaux = 1000
                        ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NbPointsTotaux)
                        ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NbPointsTotaux)

                        For NumPtr1 = PremiereLigneVal(iPlygn) To DerniereLigneVal(iPlygn)
                            NumPt = NumPt + 1

                            If NumPt > NbPointsTotaux Then
                                NbPointsTotaux = NbPointsTotaux + 1000
                                ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NbPointsTotaux)
                                ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NbPointsTotaux)
                            End If

                            XSHPn1 = Str(BinaryReaderSHP.ReadDouble)
                            YSHPn1 = Str(BinaryReaderSHP.ReadDouble)

                            MinMaxTousCalques(XSHPn1, YSHPn1, XSHPplus, YSHPplus)
                            FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt).X = XSHPplus
                            FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt).X = XSHPplus
                            FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt).Y = YSHPplus
                            FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt).Y = YSHPplus
                        Next NumPtr1

                        ' The point array is trimmed to the exact count, leaving nPointsPoly + 1
                        ' entries with index 0 unused.
                        ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt)
                        ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt)
                        FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).nPointsPoly = NumPt
                        FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).nPointsPoly = NumPt

                    Next iPlygn

                Case 8 '(MultiPoint)
                    SHPShapeTypeIndiqué = "8 MultiPoint"
                Case 11 '(PointZ)
                    SHPShapeTypeIndiqué = "11 PointZ"
                ' The Z and M variants share the XY layout up to the point list, and only X and Y
                ' are read. The Z or M values after the points stay unread, which does not matter
                ' because LireSHP seeks every record through the index.
                Case 13, 15, 25 'Valeurs traitées : 13 (polyline Z), 15 (polygon Z), 25 (polygon M)
                    ' Lecture (40 octets)
                    BinaryReaderSHP.ReadBytes(32)
                    nLignesAssociees = BinaryReaderSHP.ReadInt32 ' Nombre de parties
                    ChampsMultiCodes = BinaryReaderSHP.ReadInt32 ' Nombre total de points
                    'Récupération des champs multi

                    ReDim PremiereLigneVal(nLignesAssociees)
                    ReDim DerniereLigneVal(nLignesAssociees)

                    For Ligne = 1 To nLignesAssociees
                        FinTrouvee = BinaryReaderSHP.ReadInt32
                        PremiereLigneVal(Ligne) = FinTrouvee
                    Next Ligne
                    For v = 1 To nLignesAssociees - 1
                        DerniereLigneVal(v) = PremiereLigneVal(v + 1) - 1
                    Next v
                    DerniereLigneVal(nLignesAssociees) = ChampsMultiCodes - 1

                    For iPlygn = 1 To nLignesAssociees

                        nUnitesEnCours = nUnitesEnCours + 1
                        If nUnitesEnCours > nUnitesMax Then
                            nUnitesMax = nUnitesMax + 1000
                            ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nUnitesMax)
                            ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesMax)
                        End If

                        FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Iden = IdenEnCours
                        FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Iden = IdenEnCours

                        Dim SegmentNum As Long
                        SegmentNum = 1
                        For i = 1 To nUnitesEnCours - 1

                            If FondAI(NumCalquesAI).FondPolygone(i).Iden = IdenEnCours Then
                                SegmentNum = SegmentNum + 1
                            End If
                        Next i

                        NumPt = 0

                        'fin entete SHP
                        NbPointInutiles = 0

                        NbPointsTotaux = 1000
                        ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NbPointsTotaux)
                        ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NbPointsTotaux)

                        For NumPtr1 = PremiereLigneVal(iPlygn) To DerniereLigneVal(iPlygn)
                            NumPt = NumPt + 1

                            If NumPt > NbPointsTotaux Then
                                NbPointsTotaux = NbPointsTotaux + 1000
                                ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NbPointsTotaux)
                                ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NbPointsTotaux)
                            End If

                            XSHPn1 = Str(BinaryReaderSHP.ReadDouble)
                            YSHPn1 = Str(BinaryReaderSHP.ReadDouble)
                            MinMaxTousCalques(XSHPn1, YSHPn1, XSHPplus, YSHPplus)
                            FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt).X = XSHPplus
                            FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt).X = XSHPplus
                            FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt).Y = YSHPplus
                            FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt).Y = YSHPplus

                        Next NumPtr1
                        ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt)
                        ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).Coord(NumPt)

                        FondAI(NumCalquesAI).FondPolygone(nUnitesEnCours).nPointsPoly = NumPt
                        FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesEnCours).nPointsPoly = NumPt
                    Next iPlygn

                Case 18 '(MultiPointZ)
                    SHPShapeTypeIndiqué = "18 MultiPointZ"
                Case 21 '(PointM)
                    SHPShapeTypeIndiqué = "21 PointM"
                Case 23 '(PolyLineM)
                    SHPShapeTypeIndiqué = "23 PolyLineM"
                Case 28 '(MultiPointM)
                    SHPShapeTypeIndiqué = "28 MultiPointM"
                Case 31 '(MultiPatch)
                    SHPShapeTypeIndiqué = "31 MultiPatch"
            End Select

            ' The unsupported types listed above end the application after a message naming the
            ' type.
            If SHPShapeTypeIndiqué <> "" Then

                MsgBox(RechercheResource("R123") & SHPShapeTypeIndiqué & vbCrLf & vbCrLf & RechercheResource("R124"), MsgBoxStyle.Critical)
                End
            End If


        End If

    End Sub


    ''' <summary>
    ''' Adds one layer for a shapefile. It checks the header type, names the layer, then for each
    ''' DBF record reads the matching .shx entry, seeks to that record in the .shp and lets
    ''' LireElementSHP add its parts. NumCalquesAI is the caller's layer counter and is incremented
    ''' here. IdenDBF and NombreEnregistrementsDBF must already describe this file's table.
    ''' </summary>
    Public Sub LireSHP(NomFichierShp As String, ByVal NomFichierShx As String, ByRef FondAI() As Calque, ByRef FondCoordGeo() As Calque, ByRef NumCalquesAI As Integer)

        Dim FileStreamSHX As System.IO.FileStream = Nothing
        Dim BinaryReaderSHX As IO.BinaryReader = Nothing
        Dim FileStreamSHP As System.IO.FileStream = Nothing
        Dim BinaryReaderSHP As IO.BinaryReader = Nothing
        Dim ShapeType, LongueurFichierSHP As Long
        Dim NomFichier5, OK As String
        Dim NomCalques5, Iden As String, nUnites As Long
        Dim LongueurEnregistrement5 As Object
        Dim PositionEnregistrement5, LongueurContenu5 As Long

        Call InitialiserSHX_SHP(NomFichierShp, FileStreamSHP, NomFichierShx, FileStreamSHX, BinaryReaderSHX, BinaryReaderSHP, ShapeType, LongueurFichierSHP)


        NomFichier5 = ""
        ' Keeps only the printable ASCII characters 32..125 of the path for the layer name; a path
        ' with none left becomes "Carto".
        For t = 1 To Len(NomFichierShp)
            OK = Mid(NomFichierShp, t, 1)
            If Asc(OK) > 31 And Asc(OK) < 126 Then NomFichier5 = NomFichier5 & OK
        Next t

        If Len(NomFichier5) > 0 Then NomFichierShp = NomFichier5 Else NomFichierShp = "Carto"

        Dim SHPShapeTypeIndiqué As String
        SHPShapeTypeIndiqué = ""

        ' Supported types create a new layer slot in both arrays; the others end the application
        ' below.
        Select Case ShapeType
            Case 1, 3, 5, 13, 15, 25 'Valeurs traitées : 1 (Point), 3 (polyline), 5 (polygon), 13 (polyline Z), 15 (polygon Z), 25 (polygon M)
                NumCalquesAI = NumCalquesAI + 1
                ReDim Preserve FondAI(NumCalquesAI)
                ReDim Preserve FondCoordGeo(NumCalquesAI)
                FondAI(NumCalquesAI).nPolygones = 0
                FondCoordGeo(NumCalquesAI).nPolygones = 0

            Case 8 '(MultiPoint)
                SHPShapeTypeIndiqué = "8 MultiPoint"
            Case 11 '(PointZ)
                SHPShapeTypeIndiqué = "11 PointZ"
            Case 18 '(MultiPointZ)
                SHPShapeTypeIndiqué = "18 MultiPointZ"
            Case 21 '(PointM)
                SHPShapeTypeIndiqué = "21 PointM"
            Case 23 '(PolyLineM)
                SHPShapeTypeIndiqué = "23 PolyLineM"
            Case 28 '(MultiPointM)
                SHPShapeTypeIndiqué = "28 MultiPointM"
            Case 31 '(MultiPatch)
                SHPShapeTypeIndiqué = "31 MultiPatch"
        End Select

        If SHPShapeTypeIndiqué <> "" Then

            MsgBox(RechercheResource("R123") & SHPShapeTypeIndiqué & vbCrLf & vbCrLf & RechercheResource("R124"), MsgBoxStyle.Critical)
            End
        End If

        NomCalques5 = System.IO.Path.GetFileNameWithoutExtension(NomFichierShp)
        ' The suffix tells the writer how to draw the layer: ".P" as points, ".L" as open lines
        ' and ".S" as closed outlines.
        Select Case ShapeType
            Case 1
                NomCalques5 = NomCalques5 & ".P"
                FondAI(NumCalquesAI).NomCalque = NomCalques5
                FondCoordGeo(NumCalquesAI).NomCalque = NomCalques5
            Case 3, 13
                NomCalques5 = NomCalques5 & ".L"
                FondAI(NumCalquesAI).NomCalque = NomCalques5
                FondCoordGeo(NumCalquesAI).NomCalque = NomCalques5
            Case 5, 15, 25
                NomCalques5 = NomCalques5 & ".S"
                FondAI(NumCalquesAI).NomCalque = NomCalques5
                FondCoordGeo(NumCalquesAI).NomCalque = NomCalques5
        End Select

        nUnites = 0

        ' Part capacity starts at 1000 and is trimmed to the real count after the last record.
        nUnitesMax = 1000
        ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nUnitesMax)
        ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nUnitesMax)

        LongueurEnregistrement5 = 0
        ' Records are paired by order: the i-th DBF record uses the i-th .shx entry, so the table
        ' and the shapes must list records in the same order.
        For EnregistDBFencours = 1 To NombreEnregistrementsDBF
            ' Any failure on a record, such as a read past the end of a file, is swallowed and the
            ' loop moves on; parts added before the failure stay.
            Try
                Iden = IdenDBF(EnregistDBFencours)
                If Iden <> "" Then
                    'POSITION DE L'ENREGISTREMENT (INDEX SHX)
                    PositionEnregistrement5 = BigEndian32(BinaryReaderSHX.ReadBytes(4))
                    ' Index offsets are big-endian counts of 16-bit words, so offset 50 means byte
                    ' 100, the first record right after the header. The content length that
                    ' follows in the index is read and discarded.
                    PositionEnregistrement5 = PositionEnregistrement5 * 2
                    BigEndian32(BinaryReaderSHX.ReadBytes(4))
                    BinaryReaderSHP.BaseStream.Seek(PositionEnregistrement5, SeekOrigin.Begin) 'position dans SHP

                    ' Skips the 8-byte record header (record number and content length) so that
                    ' LireElementSHP starts at the shape type.
                    BigEndian32(BinaryReaderSHP.ReadBytes(4)) 'Numéro d'enregistrement
                    LongueurContenu5 = BigEndian32(BinaryReaderSHP.ReadBytes(4)) * 2
                    LongueurEnregistrement5 = LongueurEnregistrement5 + LongueurContenu5

                    'LECTURE UN SEUL ELEMENT
                    LireElementSHP(BinaryReaderSHP, ShapeType, nUnites, Iden, NumCalquesAI, FondAI, FondCoordGeo)
                End If

            Catch ex As Exception

            End Try

        Next EnregistDBFencours

        ' Trims both arrays to the number of parts read; a layer with no parts keeps only index 0.
        ReDim Preserve FondAI(NumCalquesAI).FondPolygone(nUnites)
        ReDim Preserve FondCoordGeo(NumCalquesAI).FondPolygone(nUnites)

        ' nPolygones is the part count that every later loop uses.
        FondAI(NumCalquesAI).nPolygones = nUnites
        FondCoordGeo(NumCalquesAI).nPolygones = nUnites

        ' The index and geometry files are released once all records are read.
        FermerStreamsSHX(FileStreamSHX, BinaryReaderSHX)
        FermerStreamsSHP(FileStreamSHP, BinaryReaderSHP)

    End Sub

    ''' <summary>
    ''' Converts every point of every layer from degrees to radians and projects it when the
    ''' gnomonic option is chosen. It keeps the original value in FondCoordGeo and rebuilds the
    ''' global bounds from the results. The bounds left by LireSHP describe the source data; they
    ''' set the default centre and decide whether the data can be treated as longitude and latitude.
    ''' </summary>
    Sub Projeter(NumCalquesAI As Integer, ByRef FondAI() As Calque, ByRef FondCoordGeo() As Calque, NbDossiersSHP As Integer, DossierEnCours As Integer, NomFichierTexte As String)

        Dim TailleX, TailleY As Double, XcentreT, YcentreT, XcentreD, YcentreD As Double
        Dim Lon0, Lat0 As Double
        Dim NbExtremmesHorsLimites As Long, ProjectionChoisie As String
        Dim NumCalque As Integer, NumP As Long
        Dim Lat, Lon As Double
        Dim ProjLong, ProjLat As Double, ProjXAI, ProjYAI As Double, ProjX, ProjY, XCoord, YCoord As Double

        YaFondCoordGeo = False
        FormIdenSHP.Label2.Text = ""

        TailleX = (XmaxTousCalques - XminTousCalques)
        TailleY = (YmaxTousCalques - YminTousCalques)

        ' The default centre is the middle of the global box: X running from -10 to 30 gives 10.
        XcentreT = XminTousCalques + (TailleX / 2)
        XcentreD = XcentreT
        YcentreT = YminTousCalques + (TailleY / 2)
        YcentreD = YcentreT

        ' Each side of the box outside -180..180 or -90..90 adds one. Any nonzero count means the
        ' data are not degrees, so no projection is offered.
        NbExtremmesHorsLimites = 0
        If XminTousCalques < -180 Then NbExtremmesHorsLimites = NbExtremmesHorsLimites + 1
        If YminTousCalques < -90 Then NbExtremmesHorsLimites = NbExtremmesHorsLimites + 1
        If XmaxTousCalques > 180 Then NbExtremmesHorsLimites = NbExtremmesHorsLimites + 1
        If YmaxTousCalques > 90 Then NbExtremmesHorsLimites = NbExtremmesHorsLimites + 1

' The form is rebuilt here, and control jumps back here when the entered centre is out of range.
AfficherChoixProjection:

        FormIdenSHP.Panel1.Hide()
        Application.DoEvents()
        FormIdenSHP.Height = FormIdenSHP.GroupBox16.Height + 33
        FormIdenSHP.Width = FormIdenSHP.GroupBox16.Width
        FormIdenSHP.GroupBox16.Top = 33
        FormIdenSHP.GroupBox16.Left = 0
        FormIdenSHP.Label2.Hide()
        FormIdenSHP.Left = Form0.Left + 40.5
        FormIdenSHP.Top = Form0.Top + 13.0
        FormIdenSHP.GroupBox16.Show()
        FormIdenSHP.Text = DossierEnCours.ToString & " / " & NbDossiersSHP.ToString & " [" & NomFichierTexte & "]"
        Application.DoEvents()
        FormIdenSHP.Show()

        ' Out-of-range data are forced to "Sans". Button29 is clicked in code instead of waiting,
        ' and control jumps straight to the conversion loop, so the centre is not used.
        If NbExtremmesHorsLimites > 0 Then
            ProjectionChoisie = "Sans"

            FormIdenSHP.Panel4.Top = 50

            FormIdenSHP.GroupBox15.Hide()
            FormIdenSHP.Label3.Text = RechercheResource("RSHP036")
            FormIdenSHP.Label3.ForeColor = Color.Red
            FormIdenSHP.Label3.Show()
            FormIdenSHP.Button29.PerformClick()
            Application.DoEvents()
            GoTo TraitementFinOK
        Else
            ' The projection choice is asked once per run. DejaChoisiProjection keeps it for later
            ' folders, whose radio buttons are read again below.
            If DejaChoisiProjection = False Then
                ControleBouton7 = 0
                Do While ControleBouton7 = 0
                    Application.DoEvents()
                Loop
                ' After the first choice, Button29 is hidden for the rest of the run.
                DejaChoisiProjection = True

                FormIdenSHP.Button29.Hide()
            End If

        End If

        ProjectionChoisie = ""
        If FormIdenSHP.RadioButton13.Checked = True Then ProjectionChoisie = "Gnomonique"
        If FormIdenSHP.RadioButton14.Checked = True Then ProjectionChoisie = "Sans"

        FormIdenSHP.Label2.Text = RechercheResource("RSHP036")
        FormIdenSHP.Label2.ForeColor = Color.Red

        FormIdenSHP.RadioButton13.Enabled = False
        FormIdenSHP.RadioButton14.Enabled = False


        ' The centre is shown rounded to 3 decimals and read back through Val; the value read back
        ' is the centre actually used.
        FormIdenSHP.TextBox7.Text = Str(Math.Round(XcentreT, 3))
        FormIdenSHP.TextBox8.Text = Str(Math.Round(YcentreT, 3))

        FormIdenSHP.TextBox7.Enabled = False
        FormIdenSHP.TextBox8.Enabled = False

        FormIdenSHP.Panel4.Show()

        ' Panel1 appears only for the gnomonic choice.
        If ProjectionChoisie = "Gnomonique" Then
            FormIdenSHP.Panel1.Show()
        End If

        Application.DoEvents()

        XcentreT = Val(FormIdenSHP.TextBox7.Text)
        YcentreT = Val(FormIdenSHP.TextBox8.Text)
        Dim IndiceErreur As Long
        IndiceErreur = 0
        ' A centre outside -180..180 or -90..90 beeps, restores the default centre and shows the
        ' choice again.
        If XcentreT >= -180 And XcentreT <= 180 Then Else IndiceErreur = 1
        If YcentreT >= -90 And YcentreT <= 90 Then Else IndiceErreur = 1

        If IndiceErreur = 1 Then
            Beep()
            XcentreT = XcentreD
            YcentreT = YcentreD
            GoTo AfficherChoixProjection
        End If

        ' Dividing by 57.295779 turns degrees into radians, the unit ProjectionGnomonique expects.
        XcentreT = XcentreT / 57.295779
        YcentreT = YcentreT / 57.295779

TraitementFinOK:

        ' Bounds restart here so that after the loop they cover the converted values, which the
        ' writer scales to the page.
        Call InitialiserMinMaxTousCalques()
        FormIdenSHP.Label5.Show()


        For NumCalque = 1 To NumCalquesAI
            FormIdenSHP.Label4.Text = ""
            ' The pauses keep each layer name visible for about a second as progress feedback.
            Thread.Sleep(100)
            Application.DoEvents()
            FormIdenSHP.Label4.Text = FondAI(NumCalque).NomCalque
            Application.DoEvents()
            Thread.Sleep(1000)
            FormIdenSHP.Label4.Text = ""
            Application.DoEvents()
            ' The loops stop at nPolygones and nPointsPoly, so index 0 and trimmed entries are
            ' never touched.
            For nPoly = 1 To FondAI(NumCalque).nPolygones
                With FondAI(NumCalque).FondPolygone(nPoly)
                    For NumP = 1 To .nPointsPoly
                        Lon = .Coord(NumP).X
                        Lat = .Coord(NumP).Y
                        XCoord = Lon
                        YCoord = Lat
                        ' With "Sans" the values are still divided by the same constant. The
                        ' writer rescales uniformly, so this changes only the units, not the
                        ' drawing.
                        Lon = Lon / 57.295779
                        Lat = Lat / 57.295779

                        Select Case ProjectionChoisie

                            Case "Gnomonique"
                                ' Arguments go in as point latitude and longitude, then centre
                                ' latitude (Y) and longitude (X); the results come back Y first.
                                ProjectionGnomonique(Lat, Lon, YcentreT, XcentreT, ProjY, ProjX)

                            Case "Sans"
                                ProjX = Lon
                                ProjY = Lat
                        End Select

                        .Coord(NumP).X = ProjX
                        .Coord(NumP).Y = ProjY

                        ' FondCoordGeo keeps the source value at the same layer, part and point
                        ' index.
                        FondCoordGeo(NumCalque).FondPolygone(nPoly).Coord(NumP).X = XCoord
                        FondCoordGeo(NumCalque).FondPolygone(nPoly).Coord(NumP).Y = YCoord

                        Dim strXmin, strYmin As String
                        strXmin = Str(.Coord(NumP).X)
                        strYmin = Str(.Coord(NumP).Y)
                        Call MinMaxTousCalques(strXmin, strYmin, ProjXAI, ProjYAI)


                    Next NumP
                End With
            Next nPoly

        Next

        ' From here on, FondCoordGeo holds the source coordinates of every layer.
        YaFondCoordGeo = True

    End Sub

    ''' <summary>
    ''' Sentinels of ±1e99 make the first point processed set both the minimum and the maximum. This
    ''' runs before reading a folder and before the bounds are rebuilt in Projeter.
    ''' </summary>
    Public Sub InitialiserMinMaxTousCalques()
        XminTousCalques = 10 ^ 99
        YminTousCalques = 10 ^ 99
        XmaxTousCalques = -10 ^ 99
        YmaxTousCalques = -10 ^ 99
    End Sub


    ''' <summary>
    ''' Writes every layer into Repertoire\NomFichierAI.AI as PostScript path commands, scaled from
    ''' the global bounds onto a 560 by 800 area. For surface layers it also finds the part with the
    ''' most points per identifier and can add a point layer at those parts' centroids. Stores the
    ''' written path in FichierFond.
    ''' </summary>
    Public Sub CreerFichierPhildigitApresImportation(NumCalquesAI As Integer, FondAI() As Calque, Repertoire As String, NomFichierAI As String)

        Dim n As Long
        Dim PtDepart, CPtlast As PointF
        Dim Directo As String, WAI As String
        Dim TailleX, TailleY, LargeurPxAI, HauteurPxAI, RatioXYcouche5, RatioAI, RatioEcranPhildigitCarteMaxi As Double
        Dim NomCalqueAI As String

        Dim SupDeuxPoint As String
        Dim TexteEcrireAI As String
        Dim PosCarac, NbIden1, NbCarIden, NumIden, NumPt As Long
        Dim i, TailleMaxiLigne, LgnAI, LgnIden, DimensionTab, a As Long
        Dim CoordX, CoordY As String
        Dim IdenDejaPresent As String
        Dim NomFichierAIcour As String
        Dim FichierAIcour As System.IO.StreamWriter
        Dim TemoinIden
        Dim ExtFich As String, Iden As String
        Dim nPtsPoly As Long
        Dim NumPoly As Long
        Dim MailleAI As String, TitreCalqueAI As String, ExtensionCalque As String
        Dim CentrePoly() As PointF
        Dim Calibrage2 As String
        Dim FichierCalibrage As System.IO.StreamReader
        Dim RecueilIdenDbf As PointF
        Dim LgnIden4, LngIden5, posb As Long
        Dim TemoinNomRepertoire As String
        Dim IdenSegment() As String
        Dim PositionSegment() As PointF
        Dim IndiceMaximum() As Long
        Dim NumPolyIndiceMaximum() As Long
        Dim CalquePoint As String
        Dim NumPointcalque As Long
        Dim FontePoint As String
        Dim CentrePolygone As PointF
        Dim dx As Double
        Dim AI() As PointF
        Dim PolyCenX As Single
        Dim PolyCenY As Single


        LgnAI = Len(Repertoire)
        NomCalqueAI = ""
        For i = LgnAI To 1 Step -1
            SupDeuxPoint = Mid(Repertoire, i, 1)
            If SupDeuxPoint = "\" Then Exit For
            NomCalqueAI = SupDeuxPoint & Mid(NomCalqueAI, 1, 30)
        Next i

        ' StreamWriter creates the file or overwrites an existing one of the same name.
        NomFichierAIcour = Repertoire & "\" & NomFichierAI & ".AI"

        ' GEST TAILLE ET INDEX
        TailleX = XmaxTousCalques - XminTousCalques
        TailleY = YmaxTousCalques - YminTousCalques


        ' Data wider than tall are fitted to a width of 560, others to a height of 800. A box 2
        ' wide and 1 high gives a factor of 280 and a 560 by 280 drawing.
        RatioXYcouche5 = TailleX / TailleY
        MailleAI = RechercheResource("RAI175")
        TitreCalqueAI = RechercheResource("RAI176")
        ExtensionCalque = RechercheResource("RAI177")
        TemoinNomRepertoire = RechercheResource("RAI178")
        Directo = RechercheResource("RAI179")

        FontePoint = RechercheResource("RAI180")
        LargeurPxAI = 560
        HauteurPxAI = 800

        If RatioXYcouche5 > 1 Then
            RatioAI = LargeurPxAI / TailleX
        Else
            RatioAI = HauteurPxAI / TailleY
        End If

        FichierAIcour = New StreamWriter(NomFichierAIcour)

        EcrirePrologue(FichierAIcour, "Digit")

        For NumCalque5 = 1 To NumCalquesAI

            NomCalqueAI = FondAI(NumCalque5).NomCalque
            LgnAI = Len(NomCalqueAI)

            ' The last two characters of the layer name (".P", ".L" or ".S") set the drawing mode
            ' for the whole layer.
            ExtFich = Mid(NomCalqueAI, LgnAI - 1, 2)

            ' Each layer opens with a named layer block; it is closed by "LB" and the end marker
            ' after its parts.
            WAI = "%AI5_BeginLayer" & vbCrLf & "(" & NomCalqueAI & ") Ln"
            WAI = WAI & vbCrLf & "1 0 1 1 0 0 0 79 128 255 Lb"
            FichierAIcour.WriteLine(WAI)

            Dim NbTotalCouche5 As Long
            NbTotalCouche5 = FondAI(NumCalque5).nPolygones
            ' The per-layer arrays are sized to the layer's part count. IndiceVerifiant counts the
            ' distinct base identifiers found so far.
            ReDim CentrePoly(NbTotalCouche5)
            ReDim IdenSegment(NbTotalCouche5)
            ReDim IndiceMaximum(NbTotalCouche5)
            ReDim NumPolyIndiceMaximum(NbTotalCouche5)

            Dim IndiceVerifiant As Long
            IndiceVerifiant = 0
            ' First pass: for every base identifier (the text before the first "-"), finds the
            ' part with the most points, and ties keep the earliest part. Parts A-1 with 5 points
            ' and A-2 with 40 points make A-2 the label part of A.
            For NumPoly = 1 To NbTotalCouche5
                With FondAI(NumCalque5).FondPolygone(NumPoly)
                    nPtsPoly = .nPointsPoly
                    'Si recup iden
                    IdenDejaPresent = .Iden
                    'Vérif seulement du champ avant "-"
                    NbIden1 = InStr(1, IdenDejaPresent, "-")
                    If NbIden1 > 0 Then IdenDejaPresent = Mid(IdenDejaPresent, 1, NbIden1 - 1)

                    TemoinIden = False
                    For i = 1 To IndiceVerifiant
                        If IdenSegment(i) = IdenDejaPresent Then
                            TemoinIden = True
                            Exit For
                        End If
                    Next

                    ' After Exit For, i still holds the index of the matching identifier.
                    If TemoinIden = True Then
                        If IndiceMaximum(i) < nPtsPoly Then
                            IndiceMaximum(i) = nPtsPoly
                            NumPolyIndiceMaximum(i) = NumPoly
                        End If
                    Else
                        IndiceVerifiant = IndiceVerifiant + 1
                        IdenSegment(IndiceVerifiant) = IdenDejaPresent
                        IndiceMaximum(IndiceVerifiant) = nPtsPoly
                        NumPolyIndiceMaximum(IndiceVerifiant) = NumPoly
                    End If

                End With
            Next

            ' PARCOUR LE CALQUE
            '-------------------
            For NumPoly = 1 To NbTotalCouche5
                With FondAI(NumCalque5).FondPolygone(NumPoly)
                    nPtsPoly = .nPointsPoly

                    If ExtFich = ".S" Then If nPtsPoly < 3 Then GoTo NextJ5

                    If ExtFich = ".S" Then ReDim AI(nPtsPoly)

                    If ExtFich = ".L" Then If nPtsPoly < 2 Then GoTo NextJ5

                    If ExtFich = ".P" Then If nPtsPoly < 1 Then GoTo NextJ5

                    ' Each part is preceded by a note line with its suffixed identifier, which
                    ' ties the drawn path back to its record.
                    TexteEcrireAI = "%AI3_Note:" & .Iden
                    FichierAIcour.WriteLine(TexteEcrireAI)

                    Dim DecalageY As Long, Movey As Long, Movex As Long
                    ' The vertical offset centres the drawing within 800 units: a scaled height of
                    ' 280 gives (800 - 280) / 2 = 260. X is shifted by a fixed 20.
                    DecalageY = (YmaxTousCalques - YminTousCalques) * RatioAI
                    DecalageY = (800 - DecalageY) / 2
                    CoordX = ChaineNombre(((.Coord(1).X - XminTousCalques) * RatioAI) + 20)
                    CoordY = ChaineNombre(((.Coord(1).Y - YminTousCalques) * RatioAI) + DecalageY)

                    ' "m" moves to the first point, and each later point adds an "l" line segment.
                    WAI = CoordX & " " & CoordY & " m"
                    WAI = Replace(WAI, "  ", " ")
                    FichierAIcour.WriteLine(WAI)
                    ' Surface outlines are also kept in page units in AI for the centroid
                    ' computation.
                    If ExtFich = ".S" Then
                        AI(1).X = Val(CoordX)
                        AI(1).Y = Val(CoordY)
                    End If

                    ' A point part stops after its single move command.
                    If ExtFich <> ".P" Then
                        For NumPt = 2 To nPtsPoly
                            CoordX = ChaineNombre(((.Coord(NumPt).X - XminTousCalques) * RatioAI) + 20)
                            CoordY = ChaineNombre(((.Coord(NumPt).Y - YminTousCalques) * RatioAI) + DecalageY)

                            WAI = CoordX & " " & CoordY & " l"

                            WAI = Replace(WAI, "  ", " ")
                            FichierAIcour.WriteLine(WAI)
                            If ExtFich = ".S" Then
                                AI(NumPt).X = Val(CoordX)
                                AI(NumPt).Y = Val(CoordY)
                            End If

                        Next NumPt

                        ' Surfaces repeat their first point to close the outline.
                        If ExtFich = ".S" Then

                            CoordX = ChaineNombre(((.Coord(1).X - XminTousCalques) * RatioAI) + 20)
                            CoordY = ChaineNombre(((.Coord(1).Y - YminTousCalques) * RatioAI) + DecalageY)

                            WAI = CoordX & " " & CoordY & " l"
                            WAI = Replace(WAI, "  ", " ")
                            FichierAIcour.WriteLine(WAI)

                        End If

                    End If
                    Dim NumIdenDbf1 As Long
                    ' "s" closes and strokes the path for surfaces, while "S" strokes it open for
                    ' lines and single points.
                    Select Case ExtFich
                        Case ".S"
                            FichierAIcour.WriteLine("s")
                        Case ".L"
                            FichierAIcour.WriteLine("S")
                        Case ".P"
                            FichierAIcour.WriteLine("S")
                    End Select

                    ' The centroid is computed only for each identifier's label part, in page
                    ' coordinates, so it can be written without rescaling.
                    If ExtFich = ".S" Then
                        For NumIden1 = 1 To IndiceVerifiant
                            NumIdenDbf1 = NumPolyIndiceMaximum(NumIden1)
                            If NumIdenDbf1 = NumPoly Then
                                CentrePoly(NumPoly) = CalculCentre(AI, nPtsPoly)
                            End If
                        Next NumIden1
                    End If

NextJ5:
                End With

            Next NumPoly


            TexteEcrireAI = "%AI5_EndLayer--"
            TexteEcrireAI = "LB" & vbCrLf & TexteEcrireAI
            FichierAIcour.WriteLine(TexteEcrireAI)

            ' Optional companion point layer, named like the surface layer but ending in ".P",
            ' holding one point per identifier at the centroid of its largest part.
            If ExtFich = ".S" And FormIdenSHP.CheckBox2.CheckState = CheckState.Checked Then

                LgnAI = Len(NomCalqueAI)
                ' A layer name of two characters or fewer falls back to "Calque.P".
                If LgnAI - 2 > 0 Then
                    CalquePoint = Mid(NomCalqueAI, 1, LgnAI - 2) & ".P"
                Else
                    CalquePoint = "Calque.P"
                End If

                WAI = "%AI5_BeginLayer" & vbCrLf & "(" & CalquePoint & ") Ln"
                WAI = WAI & vbCrLf & "1 0 1 1 0 0 0 79 128 255 Lb"
                FichierAIcour.WriteLine(WAI)

                For NumPoly = 1 To NbTotalCouche5

                    With FondAI(NumCalque5).FondPolygone(NumPoly)
                        TexteEcrireAI = "%AI3_Note:" & .Iden

                        Dim TemTmp
                        TemTmp = False
                        For NumIden1 = 1 To IndiceVerifiant
                            If NumPolyIndiceMaximum(NumIden1) = NumPoly Then TemTmp = True

                        Next

                        If TemTmp <> False Then

                            FichierAIcour.WriteLine(TexteEcrireAI)
                            ' Centroids are written with Str rather than ChaineNombre, so they are
                            ' not rounded to 4 decimals.
                            CoordX = Str(CentrePoly(NumPoly).X)
                            CoordY = Str(CentrePoly(NumPoly).Y)

                            WAI = CoordX & " " & CoordY & " m"
                            WAI = Replace(WAI, "  ", " ")
                            FichierAIcour.WriteLine(WAI)

                            FichierAIcour.WriteLine("S")

                        End If

                    End With

                Next NumPoly

                TexteEcrireAI = "%AI5_EndLayer--"
                TexteEcrireAI = "LB" & vbCrLf & TexteEcrireAI
                FichierAIcour.WriteLine(TexteEcrireAI)

            End If

        Next NumCalque5

        ' The trailer must follow the last layer, and Close flushes the writer to disk.
        EcrireTrailer(FichierAIcour)
        FichierAIcour.Close()
        FichierFond = NomFichierAIcour


    End Sub

    ''' <summary>
    ''' Gnomonic projection with all angles in radians. cosC is the cosine of the angular distance
    ''' from the centre; ProjX = cos(lat)·sin(lon−lon0)/cosC and ProjY = (sin(lat)·cos(lat0) −
    ''' cos(lat)·sin(lat0)·cos(lon−lon0))/cosC. The centre itself maps to (0, 0), and points 90° or
    ''' more away give cosC ≤ 0.
    ''' </summary>
    Public Sub ProjectionGnomonique(Lat As Double, Lon As Double, Lat0 As Double, Lon0 As Double, ByRef ProjY As Double, ByRef ProjX As Double)
        'Lat0, Lon0 : centre de projection (en radians).
        'Les coordonnées de départ Lat, Lon sont projetées en ProjY, ProjX.

        Dim GMAX As Double, cosC As Double
        GMAX = Math.Cos(Lat) * Math.Sin(Lon - Lon0)
        'Gnomonique Projection
        cosC = Math.Sin(Lat) * Math.Sin(Lat0) + Math.Cos(Lat) * Math.Cos(Lat0) * Math.Cos(Lon - Lon0)
        ProjX = GMAX / cosC
        GMAX = Math.Sin(Lat) * Math.Cos(Lat0) - Math.Cos(Lat) * Math.Sin(Lat0) * Math.Cos(Lon - Lon0)
        cosC = Math.Sin(Lat) * Math.Sin(Lat0) + Math.Cos(Lat) * Math.Cos(Lat0) * Math.Cos(Lon - Lon0)
        ProjY = GMAX / cosC

    End Sub

    ''' <summary>
    ''' Applies the prefix typed in TextBox6 to the last column, PREFIXE/SEQUENCE, rebuilding it
    ''' from the SEQUENCE column just before it. It then refreshes the preview rows, where grid
    ''' column NumVar - 1 is that last column.
    ''' </summary>
    Public Sub ModifierPrefixSequence()

        Dim n, n50, VarG As Long
        Dim NumVar As Integer

        Prefixe = UCase(FormIdenSHP.TextBox6.Text)

        For v = 1 To NombreEnregistrementsDBF
            TabDbf(NombreDeVariablesDbf, v) = Prefixe & TabDbf(NombreDeVariablesDbf - 1, v)
        Next

        ' Only the rows shown in the preview, at most 50, are refreshed in the grid; TabDbf is
        ' updated for every record above.
        If NombreEnregistrementsDBF <= 50 Then
            n = NombreEnregistrementsDBF
        Else
            n = 50
        End If

        NumVar = NombreDeVariablesDbf
        For v = 1 To n
            FormIdenSHP.DataGridView1.CurrentCell = FormIdenSHP.DataGridView1(NumVar - 1, v - 1)
            FormIdenSHP.DataGridView1.CurrentCell.Value = Prefixe & TabDbf(NumVar - 1, v)
            FormIdenSHP.DataGridView1.CurrentCell.ReadOnly = True
        Next
        FormIdenSHP.DataGridView1.CurrentCell = FormIdenSHP.DataGridView1(NumVar - 1, 0)

    End Sub

    ''' <summary>
    ''' Appends "-n" to every part identifier, numbering the parts with the same base identifier in
    ''' order of appearance within each layer: A, B, A becomes A-1, B-1, A-2. Must run exactly once
    ''' per import, since each run adds another suffix.
    ''' </summary>
    Public Sub AffecterSegment(NumCalquesAI As Integer, ByRef FondAI() As Calque)

        Dim NbTotalCouche5, NumCalque5, NumPoly, NumSegment, NumpolyTest As Long
        Dim IdenBase2, IdenTest, Segment As String, NumIden As Long

        For NumCalque5 = 1 To NumCalquesAI

            NbTotalCouche5 = FondAI(NumCalque5).nPolygones
            ' A layer with no shape read has nothing to number.
            If NbTotalCouche5 = 0 Then Continue For

            ' The first part has nothing before it, so it always gets number 1.
            FondAI(NumCalque5).FondPolygone(1).NumSegment = 1
            FondAI(NumCalque5).FondPolygone(1).Iden = FondAI(NumCalque5).FondPolygone(1).Iden & "-1"

            For NumPoly = 2 To NbTotalCouche5

                NumSegment = 0
                With FondAI(NumCalque5).FondPolygone(NumPoly)
                    'Si recup iden
                    IdenBase2 = .Iden
                    ' The last matching earlier part wins, and its number is the highest so far;
                    ' with no match the part starts at 1.
                    For NumpolyTest = 1 To NumPoly - 1
                        IdenTest = FondAI(NumCalque5).FondPolygone(NumpolyTest).Iden
                        NumIden = InStr(1, IdenTest, "-")
                        ' Every earlier part already carries its suffix from this pass, so the
                        ' text before the first "-" is its base identifier.
                        IdenTest = Mid(IdenTest, 1, NumIden - 1)
                        If IdenTest = IdenBase2 Then

                            NumSegment = FondAI(NumCalque5).FondPolygone(NumpolyTest).NumSegment
                        End If

                    Next NumpolyTest

                    If NumSegment = 0 Then
                        .NumSegment = 1
                    Else
                        .NumSegment = NumSegment + 1

                    End If
                    ' Str puts a leading space before positive numbers; Mid from position 2
                    ' removes it, so 3 becomes "3".
                    Segment = Str(.NumSegment)
                    Segment = Mid(Segment, 2)
                    .Iden = .Iden & "-" & Segment

                End With

            Next NumPoly
        Next NumCalque5

    End Sub

    ''' <summary>
    ''' Writes the attribute table as tab-separated text: a header line with "Iden" and every column
    ''' name, including the two generated ones, then one line per distinct identifier.
    ''' </summary>
    Public Sub EnregistrerDbfTexte(NomFichierTexte As String)

        Dim Iden As String
        Dim Stream4 As New StreamWriter(NomFichierTexte)

        Dim VarDbf As String
        Iden = "Iden"
        For NumVar4 = 1 To NombreDeVariablesDbf
            Iden = Iden & vbTab & TabDbf(NumVar4, 0)

        Next NumVar4

        Stream4.WriteLine(Iden)

        Dim nLignes, NumLigne4, v, MM As Long

        nLignes = 0
        For NumLigne4 = 1 To NombreEnregistrementsDBF
            VarDbf = IdenDBF(NumLigne4)
            VarDbf = Replace(VarDbf, vbTab, "")
            ' Tabs are removed so values cannot shift columns, and empty values are written as
            ' "X".
            If VarDbf = "" Then VarDbf = "X"
            Iden = VarDbf
            ' A record whose identifier already appeared in an earlier record is not written, so
            ' only the first record of each identifier is kept.
            For v = 1 To NumLigne4 - 1
                If Iden = IdenDBF(v) Then GoTo NextNumLigne4

            Next v

            nLignes = nLignes + 1

            For v = 1 To NombreDeVariablesDbf
                VarDbf = TabDbf(v, NumLigne4)
                VarDbf = Replace(VarDbf, vbTab, "")
                If VarDbf = "" Then
                    VarDbf = "X"
                End If
                Iden = Iden & vbTab & VarDbf
            Next v
            Stream4.WriteLine(Iden)
NextNumLigne4:
        Next NumLigne4
        Stream4.Close()

    End Sub

    ''' <summary>
    ''' Parses both strings with Val, hands the numbers back to the caller and widens the global
    ''' box; every bounds update in this module goes through here.
    ''' </summary>
    Private Sub MinMaxTousCalques(CoordX As String, CoordY As String, ByRef ValCoordX As Double, ByRef ValCoordY As Double)

        ValCoordX = Val(CoordX)
        If XminTousCalques > ValCoordX Then XminTousCalques = ValCoordX
        If XmaxTousCalques < ValCoordX Then XmaxTousCalques = ValCoordX
        ValCoordY = Val(CoordY)

        If YminTousCalques > ValCoordY Then YminTousCalques = ValCoordY
        If YmaxTousCalques < ValCoordY Then YmaxTousCalques = ValCoordY

    End Sub

    ''' <summary>
    ''' Rounds to 4 decimals and, for positive values, drops the leading space that Str adds.
    ''' 12.34567 gives "12.3457", and -3.2 gives "-3.2".
    ''' </summary>
    Function ChaineNombre(Coordonnee As Double) As String

        Dim XstrX As String

        If Coordonnee > 0 Then
            XstrX = Mid(Str(Math.Round(Coordonnee, 4)), 2)
        Else
            XstrX = Str(Math.Round(Coordonnee, 4))
        End If

        Return XstrX

    End Function

    ''' <summary>
    ''' Writes the fixed document header and setup section that every output file starts with; none
    ''' of it depends on the data. Type "Digit" adds one creation line.
    ''' </summary>
    Sub EcrirePrologue(ByVal FileStreamAI As StreamWriter, Type As String)

        FileStreamAI.WriteLine("%!PS-Adobe-3.0")
        FileStreamAI.WriteLine("%%Creator: Adobe Illustrator(TM) for Windows, version 6.0")


        Select Case Type
            Case "Digit"
                FileStreamAI.WriteLine("%Creation:PhilDigit")
        End Select

        FileStreamAI.WriteLine("%%DocumentProcessColors: Black")
        FileStreamAI.WriteLine("%%DocumentNeededResources: procset Adobe_level2_AI5 1.2 0")
        FileStreamAI.WriteLine("%%+ procset Adobe_Illustrator_AI5 1.0 0")
        FileStreamAI.WriteLine("%%BoundingBox: 9 30 587 836")

        FileStreamAI.WriteLine("%%HiResBoundingBox: 9.5 30.5 586.5 835.5")

        FileStreamAI.WriteLine("%AI3_TemplateBox: 298.5 420.3896 298.5 420.3896")
        FileStreamAI.WriteLine("%AI3_TileBox: 10 31 586 835")
        FileStreamAI.WriteLine("%AI5_ArtSize: 10000 10000")

        FileStreamAI.WriteLine("%AI5_OpenToView: -356 853.8896 1 1586 1056 25 0 1 12 90 0 0")
        FileStreamAI.WriteLine("%%PageOrigin:10 31")

        FileStreamAI.WriteLine("%%AI3_PaperRect:-10 837 585 -5")

        FileStreamAI.WriteLine("%%AI3_Margin:10 -33 -9 5")

        FileStreamAI.WriteLine("%AI5_NumLayers: 2")
        FileStreamAI.WriteLine("%AI5_OpenViewLayers: 55")

        FileStreamAI.WriteLine("%%EndComments")

        FileStreamAI.WriteLine("%%BeginProlog")
        FileStreamAI.WriteLine("%%IncludeResource: procset Adobe_level2_AI5 1.2 0")
        FileStreamAI.WriteLine("%%IncludeResource: procset Adobe_Illustrator_AI5 1.0 0")
        FileStreamAI.WriteLine("%%EndProlog")

        FileStreamAI.WriteLine("%%BeginSetup")

        FileStreamAI.WriteLine("Adobe_level2_AI5 /initialize get exec")
        FileStreamAI.WriteLine("Adobe_Illustrator_AI5_vars Adobe_Illustrator_AI5 /initialize get exec")
        FileStreamAI.WriteLine("Adobe_Illustrator_AI5 /initialize get exec")

        FileStreamAI.WriteLine("%%EndSetup")

    End Sub

    ''' <summary>
    ''' Closing section of the document, written once after the last layer.
    ''' </summary>
    Sub EcrireTrailer(ByVal FileStreamAI As StreamWriter)

        FileStreamAI.WriteLine("%%PageTrailer")
        FileStreamAI.WriteLine("gsave annotatepage grestore showpage")

        FileStreamAI.WriteLine("%%Trailer")
        FileStreamAI.WriteLine("Adobe_Illustrator_AI5 /terminate get exec")
        FileStreamAI.WriteLine("Adobe_level2_AI5 /terminate get exec")

        FileStreamAI.WriteLine("%%EOF")

    End Sub

    ''' <summary>
    ''' Centroid by the shoelace formula: each edge adds its cross product to the weighted
    ''' coordinate sums, and dividing by 6 times the area gives the centre. The unit square
    ''' (0,0),(1,0),(1,1),(0,1) sums to 3 in both X and Y with area 1, giving (0.5, 0.5). When
    ''' either result is NaN, as with a zero area, the default point (0, 0) is returned.
    ''' </summary>
    Function CalculCentre(PolyPoints() As PointF, nPointsTotal As Long) As PointF

        Dim xCentroid As Double
        Dim yCentroid As Double
        Dim AreaElement As Double
        Dim AirePolygone As Double
        Dim fctMultiplicationCS As Double

        Dim CentrePoly As PointF
        CentrePoly = New PointF

        ' A copy of the first point is added at the end so the last edge closes the ring. ReDim
        ' Preserve builds a new local array, so the caller's array keeps its size.
        nPointsTotal = nPointsTotal + 1

        ReDim Preserve PolyPoints(nPointsTotal)

        PolyPoints(nPointsTotal) = PolyPoints(1)

        xCentroid = 0
        yCentroid = 0


        For NumPoint = 1 To nPointsTotal - 1

            AreaElement = PolyPoints(NumPoint).X * PolyPoints(NumPoint + 1).Y - PolyPoints(NumPoint + 1).X * PolyPoints(NumPoint).Y

            xCentroid = xCentroid + (PolyPoints(NumPoint).X + PolyPoints(NumPoint + 1).X) * AreaElement
            yCentroid = yCentroid + (PolyPoints(NumPoint).Y + PolyPoints(NumPoint + 1).Y) * AreaElement

        Next NumPoint

        AirePolygone = PolygonArea(PolyPoints, nPointsTotal)

        xCentroid = xCentroid / 6 / AirePolygone
        yCentroid = yCentroid / 6 / AirePolygone

        ' The area is absolute, but the sums are signed by the ring's direction, so a clockwise
        ' ring gives a negated centre. Page X values are positive, so a negative X shows the sign
        ' is reversed, and both coordinates are flipped back together.
        If xCentroid < 0 Then
            xCentroid = xCentroid * -1
            yCentroid = yCentroid * -1
        End If

        CentrePoly.X = xCentroid * fctMultiplicationCS
        CentrePoly.Y = yCentroid * fctMultiplicationCS

        Dim Toto1, Toto2 As String
        Toto1 = Str(xCentroid)
        Toto2 = Str(yCentroid)

        If Double.IsNaN(xCentroid) = False Then
            If Double.IsNaN(yCentroid) = False Then
                CentrePoly.X = xCentroid
                CentrePoly.Y = yCentroid

                CalculCentre = CentrePoly

            End If
        End If

    End Function
    ''' <summary>
    ''' Trapezoid form of the shoelace formula, made absolute so ring direction does not matter. For
    ''' the closed unit square only the edge from (1,1) to (0,1) contributes: (0 - 1)·(1 + 1)/2 =
    ''' -1, giving an area of 1.
    ''' </summary>
    Private Function PolygonArea(PolyPoints() As PointF, nPointsTotal As Long) As Double
        Dim a As Double, x1 As Double, y1 As Double, x2 As Double, Y2 As Double, CArea As Double
        PolygonArea = 0

        CArea = 0

        For NumPoint = 1 To nPointsTotal - 1
            x1 = PolyPoints(NumPoint + 1).X
            Y2 = PolyPoints(NumPoint + 1).Y
            x2 = PolyPoints(NumPoint).X
            y1 = PolyPoints(NumPoint).Y

            CArea = CArea + (PolyPoints(NumPoint + 1).X - PolyPoints(NumPoint).X) * (PolyPoints(NumPoint + 1).Y + PolyPoints(NumPoint).Y) / 2

        Next
        PolygonArea = Math.Abs(CArea)

    End Function
    ''' <summary>
    ''' Asks for the input folder. Cancelling shows a message and returns ""; otherwise the chosen
    ''' path is returned, after creating it if it does not exist.
    ''' </summary>
    Function SelectionDossierSHP() As String

        Dim DirDialogSHP As FolderBrowserDialog = New FolderBrowserDialog
        Dim DirSHP As String

        DirDialogSHP.ShowNewFolderButton = True
        DirDialogSHP.RootFolder = Environment.SpecialFolder.Desktop

        DirSHP = RechercheResource("RAI829")

        DirDialogSHP.Description = DirSHP

        If DirDialogSHP.ShowDialog = DialogResult.OK = True Then
            DirSHP = DirDialogSHP.SelectedPath

        Else
            DirSHP = ""
            MsgBox(RechercheResource("RAI843"), MsgBoxStyle.Exclamation)
            SelectionDossierSHP = ""
            Exit Function
        End If

        DirSHP = DirSHP

        If Directory.Exists(DirSHP) = False Then
            Directory.CreateDirectory(DirSHP)
        End If

        SelectionDossierSHP = DirSHP

    End Function

    ''' <summary>
    ''' Asks for an output folder and returns "" when the dialog is not confirmed with OK.
    ''' </summary>
    Function SelectionDossierSortieAI() As String
        SelectionDossierSortieAI = ""

        Dim DirDialogAI As FolderBrowserDialog = New FolderBrowserDialog
        Dim DirAI As String

        DirDialogAI.ShowNewFolderButton = True
        DirDialogAI.RootFolder = Environment.SpecialFolder.Desktop

        DirAI = RechercheResource("RAI849") & RechercheResource("RAI850")

        DirDialogAI.Description = DirAI

        If DirDialogAI.ShowDialog = DialogResult.OK Then
            SelectionDossierSortieAI = DirDialogAI.SelectedPath
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' Reinterprets a value that was read through the default code page: it is turned back into
    ''' bytes with the default encoding, then decoded with the named one. UTF-8 text read one byte
    ''' per character thus becomes proper characters again. "DEFAULT" returns the value unchanged,
    ''' and so does any failure, including an unknown encoding name.
    ''' </summary>
    Function ChaineEncoding(ChaineAEncoder As String, Encoding As String) As String

        Dim Bytes As Byte()
        Try
            Bytes = System.Text.Encoding.Default.GetBytes(ChaineAEncoder)
            Select Case Encoding
                Case "Default", "DEFAULT", "default"
                    ChaineEncoding = ChaineAEncoder
                Case "ASCII", "Ascii", "ascii"
                    ChaineEncoding = System.Text.Encoding.ASCII.GetString(Bytes)
                Case "BIGENDIANUNICODE", "BigEndianUnicode", "bigendianunicode"
                    ChaineEncoding = System.Text.Encoding.BigEndianUnicode.GetString(Bytes)
                Case "UNICODE", "Unicode", "unicode"
                    ChaineEncoding = System.Text.Encoding.Unicode.GetString(Bytes)
                Case "UTF32", "UTF-32", "utf32", "utf-32"
                    ChaineEncoding = System.Text.Encoding.UTF32.GetString(Bytes)
                Case "UTF7", "UTF-7", "utf7", "utf-7"
                    ChaineEncoding = System.Text.Encoding.UTF7.GetString(Bytes)
                Case "UTF8", "UTF-8", "utf8", "utf-8"
                    ChaineEncoding = System.Text.Encoding.UTF8.GetString(Bytes)
                Case Else
                    ChaineEncoding = System.Text.Encoding.GetEncoding(Encoding).GetString(Bytes)
            End Select

        Catch Ex As Exception
            ChaineEncoding = ChaineAEncoder
        End Try

        Return ChaineEncoding
    End Function

End Module
