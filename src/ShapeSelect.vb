' Extracts from a shapefile the records whose value in one chosen DBF field is among a set of
' ticked values, writing filtered .dbf, .shp and .shx copies. It also recodes one field into a new
' DBF column and renames a shapefile's sibling files. OuvrirFichierSHP reads the DBF through
' LireDBF into the shared TabDbf table and field arrays, then pumps window messages until a shared
' flag changes while Form3 is used: Tabulation lists a field's distinct values, and
' SelectionCodesDansListe can tick them from a code file. ExtraireSHP_DBF then writes the output,
' asking RetenirEnregistrement for each record. In MULTI mode SelectionCodesDansListe itself calls
' ExtraireSHP_DBF once per group of codes, so LireDBF must always run before the readers of
' TabDbf, and every text comes from RechercheResource after LireTraduction has loaded the
' translation table.
Imports System.IO
Imports System.Text

Module ShapeSelect
    ''' <summary>
    ''' Folder of the shapefile picked by OuvrirFichierSHP_RENOMMER; RenommerSHP scans this folder
    ''' later, so the two must run in that order.
    ''' </summary>
    Public PathRoot As String

    ''' <summary>
    ''' Runs one extraction: asks for a .shp file, makes sure the extraction folder exists, reads
    ''' the matching DBF, waits until the selection on Form3 is finished, then writes the filtered
    ''' copy.
    ''' </summary>
    Public Sub OuvrirFichierSHP()
        '------ OUVRIR LE FICHIER SHP ET MAINTENIR LES VARIABLES
        FichierSHP = NommerFichierImporter()
        Form3.BackColor = Color.Teal

        Form3.Panel1.Hide()

        Dim PathCouverture As String

        'Chemin et Noms de tous les fichiers d'un shapefile
        PathCouverture = Path.GetDirectoryName(FichierSHP)
        Dim PathCouv As DirectoryInfo = New DirectoryInfo(PathCouverture)
        ' Every file of the folder is listed, but the loop below acts only on the file whose name
        ' equals the chosen one.
        Dim toutesLesCouvsShp = PathCouv.GetFiles()

        ' RepertoireOrigine and NomFichierOrigine are shared variables; ExtraireSHP_DBF sets
        ' NomFichierOrigine again from the DBF path.
        RepertoireOrigine = Path.GetDirectoryName(FichierSHP)
        NomFichierOrigine = Path.GetFileNameWithoutExtension(FichierSHP)

        'Repertoire d'extraction des fichiers
        RepertoireDestination = RepertoireOrigine & RechercheResource("RSHP005")

        'Créer si nécessaire le repertoire d'extraction des fichiers
        If Directory.Exists(RepertoireDestination) Then
        Else
            ' Created once before the loop; ExtraireSHP_DBF only deletes and recreates its own
            ' files inside this folder.
            Directory.CreateDirectory(RepertoireDestination)
        End If

        Dim nFichierEntree As Integer = 0
        Dim nTotalEnregistrementsSHP As Long = 0  'nb d'enregistrements total des couverture SELon la sélection
        Dim nEnregistCouvs As Integer
        Dim ControleMulti As Boolean

        Form3.Panel1.Show()

        For Each toutesLesCouvShp In toutesLesCouvsShp

            ' Both lists are emptied for each candidate file so that field names and values from
            ' two different DBFs never mix.
            Form3.ListBox1.Items.Clear()
            ' LireDBF refills the list only when DejaLuDBF is False.
            DejaLuDBF = False
            Form3.CheckedListBox1.Items.Clear()

            ' Controls are enabled again because the end of the previous pass disabled them, then
            ' hidden until a DBF has been read.
            Form3.Label2.Enabled = True
            Form3.Label3.Enabled = True
            Form3.ListBox1.Enabled = True
            Form3.CheckedListBox1.Enabled = True
            Form3.Panel3.Enabled = True
            Form3.Label3.Enabled = True
            Form3.Button1.Enabled = True
            Form3.Button2.Enabled = True
            Form3.Enabled = True

            Form3.RichTextBox1.Hide()
            Form3.Label2.Hide()
            Form3.Label3.Hide()
            Form3.ListBox1.Hide()
            Form3.CheckedListBox1.Hide()
            Form3.Button11.Hide()
            Form3.Panel3.Hide()
            Form3.Label3.Hide()

            ' Lets the form repaint the new visible and enabled states before the possibly long
            ' DBF read.
            Application.DoEvents()

            Dim extLu As String = UCase(Path.GetExtension(toutesLesCouvShp.name))
            Dim nomFichierCouverture As String

            ' Only the chosen file passes: the extension is compared in upper case and the name
            ' exactly, so at most one shapefile is handled per run.
            If UCase(extLu) = ".SHP" And toutesLesCouvShp.name = Path.GetFileName(FichierSHP) Then

                nomFichierCouverture = toutesLesCouvShp.Name
                ' The cut is at the first occurrence of the upper-cased extension. Example:
                ' "roads.shp" gives InStr 6, pointPosition 5 and the short name "roads".
                Dim pointPosition As Long = InStr(1, UCase(nomFichierCouverture), extLu) - 1
                NomCourtFichierEntree = Mid(nomFichierCouverture, 1, pointPosition)    '<- ATTENTION : SI DES POINTS DANS LE NOM !

                ' Sibling paths are rebuilt from the short name with lower-case extensions; they
                ' are shared variables read later by ExtraireSHP_DBF, SelectionCodesDansListe and
                ' RecoderDBF.
                NomFichierShp = PathCouverture & "\" & NomCourtFichierEntree & ".shp"
                NomFichierDbf = PathCouverture & "\" & NomCourtFichierEntree & ".dbf"
                NomFichierShx = PathCouverture & "\" & NomCourtFichierEntree & ".shx"
                NomFichierPrj = PathCouverture & "\" & NomCourtFichierEntree & ".prj"
                Dim NomFichierCpg As String = PathCouverture & "\" & NomCourtFichierEntree & ".cpg"
                Dim ExisteFichierCpg = New FileInfo(NomFichierCpg).Exists
                ' The encoding name defaults to "DEFAULT"; a .cpg file replaces it with its whole
                ' text in upper case, and a read error keeps the default. Writers map "DEFAULT" to
                ' Encoding.Default and give any other name to Encoding.GetEncoding.
                EncodageDBF = "DEFAULT"
                If ExisteFichierCpg = True Then
                    Try
                        EncodageDBF = File.ReadAllText(NomFichierCpg, System.Text.Encoding.Default)
                        EncodageDBF = UCase(EncodageDBF)
                    Catch ex As Exception
                    End Try
                End If

                ' A missing DBF ends the whole application with End after the message, so nothing
                ' after this point runs.
                If New FileInfo(NomFichierDbf).Exists = False Then
                    MsgBox(RechercheResource("RSHP006") & vbCrLf & NomFichierDbf & vbCrLf & RechercheResource("RSHP007") & vbCrLf & NomFichierShp & vbCrLf & RechercheResource("RSHP008") & vbCrLf & PathCouverture & " ." & vbCrLf & vbCrLf & RechercheResource("RSHP009"), 16)
                    End
                End If

                nFichierEntree = nFichierEntree + 1

                nTotalEnregistrementsSHP = nTotalEnregistrementsSHP + 1

                Form3.RichTextBox1.Text = RechercheResource("RSHP010") & NomFichierShp
                Form3.RichTextBox1.Show()
                Application.DoEvents()


                ' LireDBF fills TabDbf, the field arrays and ListBox1, so it has to finish before
                ' the list is shown.
                LireDBF(NomFichierDbf, EncodageDBF)
                Form3.Panel1.Visible = True
                Form3.Button1.Show()
                Application.DoEvents()
                Form3.Label2.Show()
                Form3.ListBox1.Show()

                ' Busy wait: the flag is reset to 0, and the loop pumps window messages until code
                ' run from those messages sets it to a nonzero value; only then is the selection
                ' taken as final.
                Module1.ControleBoutonQuitter = 0
                While Module1.ControleBoutonQuitter = 0
                    Application.DoEvents()
                End While
                ' The form is locked during the extraction, so the ticked values that
                ' ExtraireSHP_DBF reads from CheckedListBox1 cannot change while it runs.
                Form3.Label2.Enabled = False
                Form3.Label3.Enabled = False
                Form3.ListBox1.Enabled = False
                Form3.CheckedListBox1.Enabled = False
                Form3.Panel3.Enabled = False
                Form3.Label3.Enabled = False
                Form3.Button1.Enabled = False
                Form3.Button2.Enabled = False
                Form3.Button2.Hide()
                Form3.Button11.Hide()
                Form3.Enabled = False
                Application.DoEvents()

                ' An empty cover name is passed; in single mode ExtraireSHP_DBF builds the output
                ' names from the DBF name and a resource suffix instead.
                ExtraireSHP_DBF(NomFichierDbf, NomFichierShp, NomFichierShx, RepertoireDestination, "")

                ' Reset so that any later wait starts from 0 again.
                ControleBoutonQuitter = 0

            End If

        Next

        Form3.Button1.Hide()
        Form3.Button11.Hide()

        ' Shown once after the folder scan, including when ExtraireSHP_DBF returned early because
        ' nothing was ticked.
        MsgBox(RechercheResource("RSHP004"), 64)

    End Sub

    ''' <summary>
    ''' Returns the full path picked in an open dialog limited to .shp files; cancelling shows a
    ''' message and ends the application, so callers always receive a path.
    ''' </summary>
    Private Function NommerFichierImporter() As String
        '------ NOMMER LE FICHIER A IMPORTER
        Dim FILE_NAME As String
        Dim TheDialog As OpenFileDialog = New OpenFileDialog()
        TheDialog.FileName = ""
        TheDialog.Title = RechercheResource("RSHP001")
        TheDialog.Filter = "SHP/DBF (*.shp)|*.shp"
        If TheDialog.ShowDialog() = DialogResult.OK Then
            FILE_NAME = TheDialog.FileName
        Else
            MsgBox(RechercheResource("RSHP002") & vbCrLf & RechercheResource("RSHP003"), 16)
            End
        End If
        Return FILE_NAME
    End Function

    ''' <summary>
    ''' Parses a dBase file into shared arrays: record count and header length from the fixed
    ''' header; names, types and widths from the 32-byte field descriptors; then every record into
    ''' TabDbf(field, record), where fields start at 1 and row 0 holds the field names. Values are
    ''' trimmed, stripped of null characters, passed through ImporterSHP.ChaineEncoding and put in
    ''' upper case. ExtraireSHP_DBF and RecoderDBF rebuild records from these arrays, so they must
    ''' follow a read of the same DBF.
    ''' </summary>
    Public Sub LireDBF(ByVal FichierDbf As String, ByVal EncodageDBF As String)

        Dim MonDbf As String
        ' The width and type arrays are reset to two slots; the ReDim Preserve calls in the
        ' descriptor loop then grow them to one slot per field.
        ReDim LongueurVarDbf(1)
        ReDim TypeVarDbf(1)

        ReDim Preserve LongueurVarDbf(0 To 1)


        Dim infoFichierDBF As New IO.FileInfo(FichierDbf)
        Dim TailleFichierDBF As Long

        TailleFichierDBF = infoFichierDBF.Length

        Dim LigneChamp As String
        Dim DebutLigneTitre As Long
        Dim TailleLigneTitre As Long
        Dim LongueurVar As Long
        Dim LargeurVarNomShp As Long
        Dim EnregistrementDBF As String
        Dim PositionEnregistrementDbf As Long
        Dim LongueurEnTete As Long
        Dim ValeurVariable As String
        Dim ValeurCaractere As Long

        Dim fs As System.IO.FileStream

        Try
            fs = New System.IO.FileStream(FichierDbf, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Catch ex As Exception
            Dim MessageErreur As String = RechercheResource("RAI844") & vbCrLf & vbCrLf & ex.Message.ToString() & vbCrLf & vbCrLf & RechercheResource("RAI845")
            MsgBox(MessageErreur, 16)
            End
        End Try

        Dim br = New System.IO.BinaryReader(fs)

        ' The dBase header holds the record count as a little-endian 32-bit integer at byte 4 and
        ' the header length as 16 bits at byte 8; BinaryReader reads little-endian, so no byte
        ' swap is needed.
        br.BaseStream.Seek(4, System.IO.SeekOrigin.Begin)
        NombreEnregistrementsDBF = br.ReadInt32()


        br.BaseStream.Seek(8, System.IO.SeekOrigin.Begin)
        LongueurEnTete = br.ReadInt16()

        br.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)

        ' The raw header bytes are kept in HeaderDBF: ExtraireSHP_DBF copies them as the start of
        ' its output, and RecoderDBF extends them with one more field descriptor.
        ReDim HeaderDBF(LongueurEnTete)
        HeaderDBF = br.ReadBytes(LongueurEnTete)

        ' The stream is closed before the whole file is opened again for the text read below.
        fs.Close()


        ' The file is read as one string in Encoding.Default and walked with 1-based Mid
        ' positions, so with a one-byte-per-character code page, position p stands for byte p - 1.
        MonDbf = File.ReadAllText(FichierDbf, System.Text.Encoding.Default)

        ' Field descriptors start at byte 32, which is position 33 for Mid.
        DebutLigneTitre = 33
        NombreDeVariablesDbf = 0

        TailleLigneTitre = 0

        ' Each pass reads one 32-byte descriptor in two steps of 16: the first 16 characters give
        ' the name and type, and the 17th gives the width. A carriage return (13) where a
        ' descriptor would start is the header terminator and ends the loop.
        Do

            LigneChamp = Mid(MonDbf, DebutLigneTitre, 16)

            DebutLigneTitre = DebutLigneTitre + 16

            'Sert à quitter la boucle : ASCII 13 = fin de l'enregistrement
            ValeurCaractere = Asc(Mid(LigneChamp, 1, 1))
            If ValeurCaractere = 13 Then Exit Do

            NombreDeVariablesDbf += 1

            ReDim Preserve NomVarDbf(0 To NombreDeVariablesDbf)
            ReDim Preserve TypeVarDbf(0 To NombreDeVariablesDbf)
            ReDim Preserve LongueurVarDbf(0 To NombreDeVariablesDbf)

            ' The name is the first 11 characters with nulls dropped and put in upper case by
            ' NettoyerVarNomShp; the type letter sits at offset 11 of the descriptor.
            Dim nomChamp = Mid(LigneChamp, 1, 11)
            nomChamp = NettoyerVarNomShp(nomChamp)

            NomVarDbf(NombreDeVariablesDbf) = nomChamp
            TypeVarDbf(NombreDeVariablesDbf) = Mid(LigneChamp, 12, 1)

            ' After the first step the position points at offset 16 of the descriptor, the width
            ' byte; the second step of 16 then moves to the next descriptor.
            LigneChamp = Mid(MonDbf, DebutLigneTitre, 1)

            DebutLigneTitre = DebutLigneTitre + 16

            LongueurVar = Asc(Mid(LigneChamp, 1, 1))

            LongueurVarDbf(NombreDeVariablesDbf) = LongueurVar
            ' The first field adds one to the running total for the deletion-flag byte that opens
            ' every record, while the stored width stays the real one. Example: widths 10 and 5
            ' give a record size of 16.
            If NombreDeVariablesDbf = 1 Then LongueurVar = LongueurVar + 1

            TailleLigneTitre = TailleLigneTitre + LongueurVar

        Loop Until ValeurCaractere = 13

        ' Only checks that .NET knows the encoding name; the Encoding object is not used
        ' afterwards, and a failure calls ErreurEncodage.
        Try
            Dim encodingDBF As System.Text.Encoding = System.Text.Encoding.GetEncoding(EncodageDBF)
        Catch ex As Exception
            ErreurEncodage(EncodageDBF)
        End Try

        ' TabDbf is sized (fields, records); column 0 stays empty and row 0 receives the field
        ' names.
        ReDim TabDbf(NombreDeVariablesDbf, NombreEnregistrementsDBF)

        For nombreVariables = 1 To NombreDeVariablesDbf
            TabDbf(nombreVariables, 0) = NomVarDbf(nombreVariables)
        Next

        ' On exit the position is 16 past the terminator, so subtracting 15 lands one past it, at
        ' the first record. Example with two fields: terminator at position 97, loop leaves 113,
        ' records start at 98, that is byte 97 = 32 + 2 × 32 + 1.
        DebutLigneTitre = DebutLigneTitre - 15

        For nombreEnregistrements = 1 To NombreEnregistrementsDBF

            ' Records are cut using the record size summed from the descriptors, not the record
            ' length stored in the header.
            EnregistrementDBF = Mid(MonDbf, DebutLigneTitre, TailleLigneTitre)

            DebutLigneTitre = DebutLigneTitre + TailleLigneTitre

            ' Position 2 skips the deletion flag; each field then follows at the running sum of
            ' the widths before it.
            PositionEnregistrementDbf = 2

            For nombreVariables = 1 To NombreDeVariablesDbf

                ValeurVariable = Mid(EnregistrementDBF, PositionEnregistrementDbf, LongueurVarDbf(nombreVariables))

                ValeurVariable = Trim(ValeurVariable)

                ValeurVariable = Replace(ValeurVariable, vbNullChar, "")
                ' Null padding is removed before the conversion, so ChaineEncoding only sees the
                ' visible value.
                ValeurVariable = ImporterSHP.ChaineEncoding(ValeurVariable, EncodageDBF)

                TabDbf(nombreVariables, nombreEnregistrements) = ValeurVariable
                PositionEnregistrementDbf += LongueurVarDbf(nombreVariables)

            Next

        Next

        ' Second pass: trims again and puts every value in upper case; the comparisons in
        ' RetenirEnregistrement and the values listed by Tabulation both come from this upper-case
        ' form.
        For nombreVariables = 1 To NombreDeVariablesDbf

            For nombreEnregistrements = 1 To NombreEnregistrementsDBF

                EnregistrementDBF = TabDbf(nombreVariables, nombreEnregistrements)
                EnregistrementDBF = RTrim(EnregistrementDBF)
                EnregistrementDBF = LTrim(EnregistrementDBF)
                TabDbf(nombreVariables, nombreEnregistrements) = UCase(EnregistrementDBF)

            Next

        Next

        ' The list is built only while DejaLuDBF is False, so when RecoderDBF reads the same DBF
        ' again the user's selection is kept. Item 0 is a heading and item i is field i, which
        ' lets SelectedIndex serve directly as a TabDbf field number.
        If DejaLuDBF = False Then

            Form3.ListBox1.Items.Clear()

            Form3.ListBox1.Items.Add(RechercheResource("RSHP011"))

            'Insertion des champs DBF dans la ListBox1 :
            For nombreVariables = 1 To NombreDeVariablesDbf
                Form3.ListBox1.Items.Add(NomVarDbf(nombreVariables))
            Next
            DejaLuDBF = True

        End If

    End Sub

    ''' <summary>
    ''' Same descriptor and record walk as LireDBF, with these differences: the text is read as
    ''' ASCII, values are neither stripped of nulls nor passed through ChaineEncoding, a progress
    ''' bar follows the record loop, and ListBox1 is refilled whatever DejaLuDBF says.
    ''' </summary>
    Private Sub LireDBFold(ByVal FichierDbf As String)

        Dim MonDbf As String
        ReDim LongueurVarDbf(1)
        ReDim TypeVarDbf(1)

        Dim infoFichierDBF As New IO.FileInfo(FichierDbf)
        Dim TailleFichierDBF As Long

        TailleFichierDBF = infoFichierDBF.Length

        Dim LigneChamp As String
        Dim DebutLigneTitre As Long
        Dim TailleLigneTitre As Long
        Dim LongueurVar As Long
        Dim LargeurVarNomShp As Long
        Dim EnregistrementDBF As String
        Dim PositionEnregistrementDbf As Long
        Dim LongueurEnTete As Long
        Dim ValeurVariable As String
        Dim ValeurCaractere As Long

        Dim fs = New System.IO.FileStream(FichierDbf, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Dim br = New System.IO.BinaryReader(fs)

        br.BaseStream.Seek(4, System.IO.SeekOrigin.Begin)
        NombreEnregistrementsDBF = br.ReadInt32()

        br.BaseStream.Seek(8, System.IO.SeekOrigin.Begin)
        LongueurEnTete = br.ReadInt16()

        br.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)

        ReDim HeaderDBF(LongueurEnTete)
        HeaderDBF = br.ReadBytes(LongueurEnTete)

        fs.Close()

        MonDbf = File.ReadAllText(FichierDbf, System.Text.Encoding.ASCII)

        DebutLigneTitre = 33
        NombreDeVariablesDbf = 0

        TailleLigneTitre = 0

        Do

            LigneChamp = Mid(MonDbf, DebutLigneTitre, 16)

            DebutLigneTitre = DebutLigneTitre + 16

            'Sert à quitter la boucle : ASCII 13 = fin de l'enregistrement
            ValeurCaractere = Asc(Mid(LigneChamp, 1, 1))
            If ValeurCaractere = 13 Then Exit Do

            NombreDeVariablesDbf += 1

            Dim nomChamp = Mid(LigneChamp, 1, 11)
            nomChamp = NettoyerVarNomShp(nomChamp)

            ReDim Preserve NomVarDbf(0 To NombreDeVariablesDbf)
            ReDim Preserve TypeVarDbf(0 To NombreDeVariablesDbf)

            NomVarDbf(NombreDeVariablesDbf) = nomChamp
            TypeVarDbf(NombreDeVariablesDbf) = Mid(LigneChamp, 12, 1)

            LigneChamp = Mid(MonDbf, DebutLigneTitre, 1)

            DebutLigneTitre = DebutLigneTitre + 16

            LongueurVar = Asc(Mid(LigneChamp, 1, 1))

            ReDim Preserve LongueurVarDbf(0 To NombreDeVariablesDbf)
            LongueurVarDbf(NombreDeVariablesDbf) = LongueurVar
            If NombreDeVariablesDbf = 1 Then LongueurVar = LongueurVar + 1

            TailleLigneTitre = TailleLigneTitre + LongueurVar

        Loop Until ValeurCaractere = 13

        ReDim TabDbf(NombreDeVariablesDbf, NombreEnregistrementsDBF)

        For nombreVariables = 1 To NombreDeVariablesDbf
            TabDbf(nombreVariables, 0) = NomVarDbf(nombreVariables)
        Next

        ' Same offset as in LireDBF: one position past the header terminator.
        DebutLigneTitre = DebutLigneTitre - 15

        Form3.ProgressBar1.Minimum = 0
        Form3.ProgressBar1.Maximum = NombreEnregistrementsDBF

        Form3.ProgressBar1.Show()

        For nombreEnregistrements = 1 To NombreEnregistrementsDBF

            Form3.ProgressBar1.Value = nombreEnregistrements

            Application.DoEvents()

            EnregistrementDBF = Mid(MonDbf, DebutLigneTitre, TailleLigneTitre)
            DebutLigneTitre = DebutLigneTitre + TailleLigneTitre
            PositionEnregistrementDbf = 2

            For nombreVariables = 1 To NombreDeVariablesDbf

                ValeurVariable = Mid(EnregistrementDBF, PositionEnregistrementDbf, LongueurVarDbf(nombreVariables))

                TabDbf(nombreVariables, nombreEnregistrements) = ValeurVariable
                PositionEnregistrementDbf += LongueurVarDbf(nombreVariables)

            Next

        Next

        Form3.ProgressBar1.Hide()

        For nombreVariables = 1 To NombreDeVariablesDbf

            For nombreEnregistrements = 1 To NombreEnregistrementsDBF

                ValeurVariable = TabDbf(nombreVariables, nombreEnregistrements)
                ValeurVariable = RTrim(ValeurVariable)
                ValeurVariable = LTrim(ValeurVariable)
                TabDbf(nombreVariables, nombreEnregistrements) = UCase(ValeurVariable)

            Next

        Next

        Form3.ListBox1.Items.Clear()

        Form3.ListBox1.Items.Add(RechercheResource("RSHP011"))

        'Insertion des champs DBF dans la ListBox1 :
        For nombreVariables = 1 To NombreDeVariablesDbf
            Form3.ListBox1.Items.Add(NomVarDbf(nombreVariables))
        Next

    End Sub


    ''' <summary>
    ''' Puts each character in upper case and drops null characters only; every other character is
    ''' kept. Example: "name" followed by seven nulls returns "NAME".
    ''' </summary>
    Private Function NettoyerVarNomShp(ByVal texte As String) As String

        'Supprime les caractères vicieux venus du dbase.

        Dim nouveauTexte = ""

        For i = 1 To Len(texte)

            Dim caractere As String = UCase(Mid(texte, i, 1))
            Dim nAscii = Asc(caractere)

            If nAscii = 0 Then Continue For

            nouveauTexte = nouveauTexte & caractere

        Next

        Return nouveauTexte

    End Function


    ''' <summary>
    ''' Lists the distinct values of the field selected in ListBox1 in CheckedListBox1, sorted. Only
    ''' NumCheckListBox = 1 is handled; any other number leaves the field index at 0 and fills no
    ''' list.
    ''' </summary>
    Public Sub Tabulation(ByVal NumCheckListBox As Long)
        '------ TABULATION DES MODALITES

        nModalites = 0
        Dim varModalite As String
        ' TabVariables holds a copy of the chosen column, indexed 1 to the record count like
        ' TabDbf.
        Dim TabVariables(NombreEnregistrementsDBF) As String
        ReDim Modalites(0)
        Dim metaVariableApresSelect As Long

        Select Case NumCheckListBox

            Case 1
                ' SelectedIndex equals the TabDbf field number because LireDBF put a heading at
                ' item 0.
                metaVariableApresSelect = Form3.ListBox1.SelectedIndex

        End Select

        For i = 1 To NombreEnregistrementsDBF
            TabVariables(i) = TabDbf(metaVariableApresSelect, i)
        Next

        Form3.ProgressBar1.Minimum = 0
        Form3.ProgressBar1.Maximum = NombreEnregistrementsDBF

        Form3.ProgressBar1.Show()

        nModalites = 0

        ' Distinct values are found by a linear search through the values already kept, so the
        ' cost grows with the number of records times the number of distinct values.
        For i = 1 To NombreEnregistrementsDBF

            If i / 100 = i / 100 Then
                Form3.ProgressBar1.Value = i
                Application.DoEvents()
            End If

            varModalite = TabVariables(i)

            For m = 1 To nModalites
                If Modalites(m) = varModalite Then GoTo NextValue
            Next

            ' Modalites grows in blocks: when the new count passes the upper bound, the array is
            ' resized to nModalites + 100. Example: the first value finds upper bound 0, so the
            ' array becomes 0 to 101; the next resize comes at the 102nd distinct value, to 0 to
            ' 202.
            Dim taille As Long = UBound(Modalites)
            nModalites += 1

            If taille < nModalites Then ReDim Preserve Modalites(0 To nModalites + 100)

            Modalites(nModalites) = varModalite

NextValue:
        Next

        Form3.ProgressBar1.Hide()

        ' Sorts only slots 1 to nModalites, so slot 0 and the spare slots at the end stay out of
        ' the sort.
        Array.Sort(Modalites, 1, nModalites)

        Form3.ProgressBar1.Minimum = 0
        Form3.ProgressBar1.Maximum = nModalites

        Form3.ProgressBar1.Show()

        Select Case NumCheckListBox

            Case 1

                ' The list is rebuilt from scratch, so any earlier ticks are lost.
                Form3.CheckedListBox1.Items.Clear()

                For i = 1 To nModalites
                    If i / 100 = i / 100 Then
                        Form3.ProgressBar1.Value = i
                        Application.DoEvents()
                    End If
                    Form3.CheckedListBox1.Items.Add(Modalites(i))
                Next

        End Select

        Form3.ProgressBar1.Hide()

    End Sub


    ''' <summary>
    ''' Writes a filtered copy of the shapefile, keeping a record when RetenirEnregistrement finds
    ''' its value among the ticked values. The DBF gets the original header, then the kept records
    ''' rebuilt from TabDbf at the original widths, and finally its record count patched. SHP and
    ''' SHX records first go to temporary files, because their headers carry a total length that is
    ''' known only after the loop; each final file is then a header followed by the temporary
    ''' content.
    ''' </summary>
    Private Sub ExtraireSHP_DBF(ByVal NomFichierDbf As String, ByVal NomFichierShp As String, ByVal NomFichierShx As String, ByVal RepertoireDestination As String, ByVal NomCouverture As String)
        '------ EXTRACTION DU SHP / DBF

        NomCouverture2 = NomFichierVerifie(NomCouverture)
        ' NomCouverture2, set just above from the cleaned cover name, stays shared after return;
        ' the MULTI loop in SelectionCodesDansListe builds the .prj name from it. The base name
        ' comes from the DBF path.
        NomFichierOrigine = Path.GetFileNameWithoutExtension(NomFichierDbf)
        Dim NomFichierCopyDbf As String
        Dim NomFichierCopyShp As String
        Dim NomFichierCopyShx As String
        Dim NomFichierCopyCpg As String

        ' Single mode uses the original base name plus a resource suffix; MULTI mode uses the
        ' first 30 characters of the cleaned cover name. Example: "Zone A_roads" becomes
        ' "Zone_A_roads.dbf". File names are appended to RepertoireDestination with no separator,
        ' so that path must already end with one.
        If YaMulti = False Then
            NomFichierCopyDbf = RepertoireDestination & NomFichierOrigine & RechercheResource("RSHP012") & ".dbf"
            NomFichierCopyShp = RepertoireDestination & NomFichierOrigine & RechercheResource("RSHP012") & ".shp"
            NomFichierCopyShx = RepertoireDestination & NomFichierOrigine & RechercheResource("RSHP012") & ".shx"
            NomFichierCopyCpg = RepertoireDestination & NomFichierOrigine & RechercheResource("RSHP012") & ".cpg"
        Else
            NomFichierCopyDbf = RepertoireDestination & Mid(NomCouverture2, 1, 30) & ".dbf"
            NomFichierCopyShp = RepertoireDestination & Mid(NomCouverture2, 1, 30) & ".shp"
            NomFichierCopyShx = RepertoireDestination & Mid(NomCouverture2, 1, 30) & ".shx"
            NomFichierCopyCpg = RepertoireDestination & Mid(NomCouverture2, 1, 30) & ".cpg"
        End If


        ' Fixed temporary names inside the destination folder; they are created with CreateNew and
        ' deleted at the end of the run.
        Dim NomFichierSHP4_4 = RepertoireDestination & "TempSHP"
        Dim NomFichierSHX_4_4 = RepertoireDestination & "TempSHX"
        Dim NombreDeVariables As Long
        Dim NombreDeVariablesDoublons As Long
        Dim NombreDeVariablesModif As Long
        Dim NombreDeVariablesListe As Long

        ' NombreDeVariablesModif and NombreDeVariablesListe are not assigned before these tests,
        ' so both stay 0 and NombreDeVariablesDoublons ends at 1, the only value for which
        ' RetenirEnregistrement can return True.
        NombreDeVariables = Form3.CheckedListBox1.CheckedItems.Count
        NombreDeVariablesDoublons = 3
        If NombreDeVariablesModif = 0 Then NombreDeVariablesDoublons = 2
        If NombreDeVariablesListe = 0 Then NombreDeVariablesDoublons = 1

        ' With nothing ticked the sub warns and returns before any output file is touched.
        If NombreDeVariables = 0 Then
            MsgBox(RechercheResource("RSHP013"), 48)
            Return
        End If

        ' The arrays are 1-based: slot 0 stays empty and the ticked values fill slots 1 to
        ' NombreDeVariables, matching the loop in RetenirEnregistrement.
        Dim variablesDeSelectionChkLstBox(NombreDeVariables) As String
        Dim variablesDeSelectionLstBox(NombreDeVariablesListe) As String
        Dim variablesModifiees(NombreDeVariablesModif) As String

        Select Case NombreDeVariablesDoublons

            Case 1, 2, 3

                Dim nVariables1 As Long = 0

                For Each itemCheck As String In Form3.CheckedListBox1.CheckedItems
                    nVariables1 += 1
                    variablesDeSelectionChkLstBox(nVariables1) = itemCheck
                Next

        End Select

        '--------------------------------------------------
        If File.Exists(NomFichierCopyDbf) Then
            File.Delete(NomFichierCopyDbf)
        End If

        ' The DBF copy starts out as the original header bytes only; a StreamWriter appends the
        ' records later, and the record count at byte 4 is overwritten at the end.
        Dim DestinationDBF = New FileStream(NomFichierCopyDbf, FileMode.CreateNew, FileAccess.Write)
        Dim DestinationDBFw As BinaryWriter = New BinaryWriter(DestinationDBF)

        DestinationDBFw.BaseStream.Seek(0, SeekOrigin.Begin)
        DestinationDBFw.Write(HeaderDBF)
        DestinationDBF.Close()
        DestinationDBF.Dispose()
        DestinationDBFw.Close()

        '--- Ouverture des fichiers SHP et SHX sources

        Dim SourceSHP = New FileStream(NomFichierShp, FileMode.Open, FileAccess.Read)
        Dim SourceSHPr As BinaryReader = New BinaryReader(SourceSHP)
        SourceSHPr.BaseStream.Seek(0, SeekOrigin.Begin)

        Dim SourceSHX = New FileStream(NomFichierShx, FileMode.Open, FileAccess.Read)
        Dim SourceSHXr As BinaryReader = New BinaryReader(SourceSHX)
        SourceSHXr.BaseStream.Seek(0, SeekOrigin.Begin)

        '--- Copie du fichier SHP dans un fichier SHP temporaire

        If File.Exists(NomFichierCopyShp) Then
            File.Delete(NomFichierCopyShp)
        End If

        ' CreateNew fails if a temporary file from an earlier run that did not reach the final
        ' delete is still present.
        Dim DestinationSHP = New FileStream(NomFichierSHP4_4, FileMode.CreateNew, FileAccess.Write)
        Dim DestinationSHPw As BinaryWriter = New BinaryWriter(DestinationSHP)
        DestinationSHPw.BaseStream.Seek(0, SeekOrigin.Begin)

        '--- Copie du fichier SHX dans un fichier SHX temporaire

        If File.Exists(NomFichierCopyShx) Then
            File.Delete(NomFichierCopyShx)
        End If

        Dim DestinationSHX = New FileStream(NomFichierSHX_4_4, FileMode.CreateNew, FileAccess.Write)
        Dim DestinationSHXw As BinaryWriter = New BinaryWriter(DestinationSHX)
        DestinationSHXw.BaseStream.Seek(0, SeekOrigin.Begin)

        ' The 100-byte shapefile header is split around the file-length field: 24 bytes before it,
        ' the 4-byte big-endian length counted in 16-bit words, and 72 bytes after it. Reading
        ' this also leaves the SHX reader at its first index entry.
        Dim EnTeteShp As Byte() = (SourceSHPr.ReadBytes(24))

        Dim LongueurTotaleShp As Byte() = (SourceSHPr.ReadBytes(4))

        Dim TypeShp As Byte() = (SourceSHPr.ReadBytes(72))

        Dim EnTeteShx As Byte() = (SourceSHXr.ReadBytes(24))

        Dim LongueurTotaleShx As Byte() = (SourceSHXr.ReadBytes(4))

        Dim TypeShx As Byte() = (SourceSHXr.ReadBytes(72))

        Dim DestinationDbfType As Object

        ' The StreamWriter appends after the header just written; the file is not empty, so
        ' StreamWriter writes no byte-order mark. An unknown encoding name falls back to
        ' Encoding.Default, and ErreurEncodage is called.
        Try
            Select Case ImporterSHP.EncodageDBF
                Case Is = "DEFAULT"
                    DestinationDbfType = New StreamWriter(NomFichierCopyDbf, True, System.Text.Encoding.Default)
                Case Else
                    DestinationDbfType = New StreamWriter(NomFichierCopyDbf, True, System.Text.Encoding.GetEncoding(ImporterSHP.EncodageDBF))
            End Select

        Catch ex As Exception

            DestinationDbfType = New StreamWriter(NomFichierCopyDbf, True, System.Text.Encoding.Default)

            ErreurEncodage(ImporterSHP.EncodageDBF)

        End Try

        ' 4-byte buffer reused for each SHX entry.
        Dim [Byte] As Byte() = New Byte(3) {}
        ' Byte offset of the next record in the new SHP; records begin after the 100-byte header.
        Dim PositionSHP As Long = 100
        Dim numeroEnregistrementsModifs As Long = 0

        Form3.ProgressBar1.Minimum = 0
        Form3.ProgressBar1.Maximum = NombreEnregistrementsDBF
        Form3.ProgressBar1.Show()

        Dim numEnreg As Long = 0

        ' Assumes one SHX entry per DBF record in the same order; the SHX entries are read one
        ' after another, with no seek.
        For i = 1 To NombreEnregistrementsDBF

            Form3.ProgressBar1.Value = i
            Application.DoEvents()

            '--- Recherche des Offsets SHP et SHX pour chaque enregistrement
            Dim OffsetByteDeBaseSHX As Byte() = SourceSHXr.ReadBytes(4)
            ' SHX offsets and lengths are big-endian counts of 16-bit words, so doubling gives
            ' bytes. Example: an offset of 50 words is byte 100, the first record after the
            ' header.
            Dim OffsetByteDeBase As Long = LireBigEndian32(OffsetByteDeBaseSHX)
            OffsetByteDeBase = OffsetByteDeBase * 2

            Dim OffsetByteDeLongueurSHX As Byte() = SourceSHXr.ReadBytes(4)
            Dim OffsetByteDeLongueur As Long = LireBigEndian32(OffsetByteDeLongueurSHX)

            ' The SHP reader jumps to the offset given by the index, so gaps or a different order
            ' of records in the SHP do not matter.
            SourceSHPr.BaseStream.Seek(OffsetByteDeBase, SeekOrigin.Begin)

            Dim OffsetByteDeBaseSHP As Byte() = SourceSHPr.ReadBytes(4)
            Dim ValeurOffsetByteDeBaseSHP As Long = LireBigEndian32(OffsetByteDeBaseSHP)

            Dim OffsetByteDeLongueurSHP As Byte() = SourceSHPr.ReadBytes(4)
            Dim ValeurOffsetByteDeLongueurSHP As Long = LireBigEndian32(OffsetByteDeLongueurSHP)

            ' A length that differs between the SHX and SHP only shows a warning; the SHX length
            ' is still used to read the content.
            If OffsetByteDeLongueur <> ValeurOffsetByteDeLongueurSHP Then MsgBox(RechercheResource("RSHP014"), 48)

            OffsetByteDeLongueur *= 2

            '--- Copie de l'enregistrement SHP
            Dim BytesContent As Byte() = New Byte(OffsetByteDeLongueur) {}
            ' The content is read without its 8-byte record header, which is kept separately in
            ' the two 4-byte arrays.
            BytesContent = SourceSHPr.ReadBytes(OffsetByteDeLongueur)

            '--- écriture du fichier dbf

            Dim retainRecord As Object = RetenirEnregistrement(variablesDeSelectionChkLstBox, variablesDeSelectionLstBox, variablesModifiees, NombreDeVariables, NombreDeVariablesListe, NombreDeVariablesModif, i, NombreDeVariablesDoublons)

            Dim ValeurADivid As String = ""

            ' Records that are not kept leave no trace in any output; kept records are numbered
            ' again from 1.
            If retainRecord = True Then

                ' A space as the first byte is the dBase flag for a record that is not deleted.
                Dim recordString As String = " "

                For iVar As Long = 1 To NombreDeVariablesDbf

                    ' The value comes from TabDbf, already trimmed and in upper case from LireDBF,
                    ' so the copy holds that form rather than the original bytes.
                    Dim strDbfField As String = Trim(TabDbf(iVar, i))

                    Dim recDataDbase() As Byte

                    ' The text is encoded in the DBF encoding first, so the width check below
                    ' counts bytes, as the field width does.
                    Try
                        Select Case ImporterSHP.EncodageDBF
                            Case Is = "DEFAULT"
                                recDataDbase = Encoding.Default.GetBytes(strDbfField)
                            Case Is = ""
                                recDataDbase = Encoding.Default.GetBytes(strDbfField)
                            Case Else
                                recDataDbase = Encoding.GetEncoding(ImporterSHP.EncodageDBF).GetBytes(strDbfField)
                        End Select

                    Catch ex As Exception
                        recDataDbase = Encoding.Default.GetBytes(strDbfField)
                    End Try

                    Dim taille1 = UBound(recDataDbase) + 1  '<- Le numéro d'index commence à 0

                    Dim recCopyDatabase As Byte() = New Byte(LongueurVarDbf(iVar) - 1) {}

                    ' Fits the value to the field width in bytes: longer values are cut; numeric
                    ' fields (type N) are right-aligned with leading spaces; other types are
                    ' left-aligned with trailing spaces. Example with width 5 and value "42": N
                    ' gives "   42", C gives "42   ".
                    If taille1 > LongueurVarDbf(iVar) Then

                        ReDim Preserve recDataDbase(0 To LongueurVarDbf(iVar) - 1)
                        For nbre = 0 To UBound(recDataDbase)
                            recCopyDatabase(nbre) = recDataDbase(nbre)
                        Next

                    Else

                        Select Case TypeVarDbf(iVar)

                            Case Is = "N"

                                Dim decalageIndex As Long = (LongueurVarDbf(iVar) - taille1)

                                For nbre = 0 To decalageIndex - 1 : recCopyDatabase(nbre) = &H20 : Next

                                For nbre = 0 To UBound(recDataDbase)
                                    recCopyDatabase(decalageIndex + nbre) = recDataDbase(nbre)
                                Next

                            Case Else

                                For nbre = 0 To UBound(recDataDbase)
                                    recCopyDatabase(nbre) = recDataDbase(nbre)
                                Next

                                For nbre = UBound(recDataDbase) + 1 To UBound(recCopyDatabase) : recCopyDatabase(nbre) = &H20 : Next

                        End Select

                    End If

                    ' The padded bytes are decoded back to text because the StreamWriter takes a
                    ' string and encodes it again with the same encoding.
                    Try

                        Select Case ImporterSHP.EncodageDBF
                            Case Is = "DEFAULT"
                                ValeurADivid = Encoding.Default.GetString(recCopyDatabase)
                            Case Is = ""
                                ValeurADivid = Encoding.Default.GetString(recCopyDatabase)
                            Case Else
                                ValeurADivid = Encoding.GetEncoding(ImporterSHP.EncodageDBF).GetString(recCopyDatabase)
                        End Select

                    Catch ex As Exception
                        ValeurADivid = Encoding.Default.GetString(recCopyDatabase)
                    End Try

                    recordString += ValeurADivid

                Next

                DestinationDbfType.Write(recordString)

                '--- écriture du fichier SHP

                numEnreg += 1

                numeroEnregistrementsModifs += 1

                ' The record number in the SHP record header is overwritten with the new sequence
                ' number; the content-length bytes are copied unchanged.
                EcrireBigEndian32(numEnreg, OffsetByteDeBaseSHP)
                DestinationSHPw.Write(OffsetByteDeBaseSHP)
                DestinationSHPw.Write(OffsetByteDeLongueurSHP)
                DestinationSHPw.Write(BytesContent)

                ' The SHX entry gives the record's start and length in words. Example: a first
                ' kept record with 40 content bytes gets the entry (50, 20); the next record
                ' starts at 100 + 40 + 8 = 148 bytes, that is offset 74.
                EcrireBigEndian32(PositionSHP / 2, [Byte])
                DestinationSHXw.Write([Byte])
                EcrireBigEndian32(OffsetByteDeLongueur / 2, [Byte])
                DestinationSHXw.Write([Byte])

                PositionSHP = PositionSHP + OffsetByteDeLongueur + 8

            End If

            BytesContent = Nothing

        Next

        Form3.ProgressBar1.Value = Form3.ProgressBar1.Maximum

        Application.DoEvents()

        Form3.ProgressBar1.Hide()

        DestinationDbfType.Write(Chr(26)) '<- "Substitute character".
        'ASCII 26 = EOF (end of file). 26 décimal = $1A hexa = Control+Z

        '------ FIN DU FICHIER DBF

        DestinationDbfType.Close()

        ' Closing the writers flushes them, so the temporary file sizes read below are final.
        SourceSHPr.Close()
        SourceSHP.Close()

        DestinationSHPw.Close()
        DestinationSHP.Close()

        SourceSHXr.Close()
        SourceSHX.Close()

        DestinationSHXw.Close()
        DestinationSHX.Close()


        '--- Copie du fichier SHP temporaire dans le fichier SHP définitif

        SourceSHP = New FileStream(NomFichierSHP4_4, FileMode.Open, FileAccess.Read)
        SourceSHPr = New BinaryReader(SourceSHP)
        SourceSHPr.BaseStream.Seek(0, SeekOrigin.Begin)
        DestinationSHP = New FileStream(NomFichierCopyShp, FileMode.CreateNew, FileAccess.Write)
        DestinationSHPw = New BinaryWriter(DestinationSHP)
        DestinationSHPw.BaseStream.Seek(0, SeekOrigin.Begin)

        ' Final SHP: the first 24 header bytes, the new file length, the other 72 original header
        ' bytes, then the records from the temporary file.
        DestinationSHPw.Write(EnTeteShp)

        Dim FichierSHPtemp As New IO.FileInfo(NomFichierSHP4_4)
        Dim TailleFichierSHP As Long = FichierSHPtemp.Length
        Dim TypeTailleFichierSHP(3) As Byte

        ' The file length is counted in 16-bit words and includes the 100-byte header. Example:
        ' 148 bytes of records give (148 + 100) / 2 = 124.
        EcrireBigEndian32((TailleFichierSHP + 100) / 2, TypeTailleFichierSHP)

        DestinationSHPw.Write(TypeTailleFichierSHP)

        DestinationSHPw.Write(TypeShp)

        Dim EnregistrementsSHP As Byte()

        EnregistrementsSHP = SourceSHPr.ReadBytes(TailleFichierSHP)

        DestinationSHPw.Write(EnregistrementsSHP)


        SourceSHPr.Close()
        SourceSHP.Close()

        DestinationSHPw.Close()
        DestinationSHP.Close()

        System.IO.File.Delete(NomFichierSHP4_4)

        '--- Copie du fichier SHX temporaire dans le fichier SHX définitif

        SourceSHX = New FileStream(NomFichierSHX_4_4, FileMode.Open, FileAccess.Read)
        SourceSHXr = New BinaryReader(SourceSHX)
        SourceSHXr.BaseStream.Seek(0, SeekOrigin.Begin)
        DestinationSHX = New FileStream(NomFichierCopyShx, FileMode.CreateNew, FileAccess.Write)
        DestinationSHXw = New BinaryWriter(DestinationSHX)
        DestinationSHXw.BaseStream.Seek(0, SeekOrigin.Begin)

        DestinationSHXw.Write(EnTeteShx)

        Dim FichierSHXtemp As New IO.FileInfo(NomFichierSHX_4_4)
        ' The SHX length follows the same rule, reusing the size variable of the SHP. Example: two
        ' 8-byte entries give (16 + 100) / 2 = 58.
        TailleFichierSHP = FichierSHXtemp.Length
        EcrireBigEndian32((TailleFichierSHP + 100) / 2, TypeTailleFichierSHP)
        DestinationSHXw.Write(TypeTailleFichierSHP)

        DestinationSHXw.Write(TypeShx)

        EnregistrementsSHP = SourceSHXr.ReadBytes(TailleFichierSHP)

        DestinationSHXw.Write(EnregistrementsSHP)


        SourceSHXr.Close()
        SourceSHX.Close()


        DestinationSHXw.Close()
        DestinationSHX.Close()

        System.IO.File.Delete(NomFichierSHX_4_4)

        ' Reopened with a BinaryWriter after the StreamWriter has been closed, to overwrite the
        ' 32-bit record count at byte 4 with the number of kept records, in the little-endian
        ' order dBase uses.
        DestinationDBF = New FileStream(NomFichierCopyDbf, FileMode.Open, FileAccess.Write)
        DestinationDBFw = New BinaryWriter(DestinationDBF)
        DestinationDBFw.BaseStream.Seek(4, SeekOrigin.Begin)


        ' Declared as Integer so that BinaryWriter writes exactly 4 bytes; a Long would write 8
        ' and run into the header-length field.
        Dim numEnregInt As Integer = numEnreg

        DestinationDBFw.Write(numEnregInt)

        DestinationDBF.Close()
        DestinationDBF.Dispose()
        DestinationDBFw.Close()

        ' The .prj is copied here only in single mode; in MULTI mode the caller copies it under
        ' the cover name.
        If YaMulti = False Then
            Dim FichierPrj As Object = New FileInfo(NomFichierPrj).Exists
            Dim FichierCopyPrj As String = ""

            If FichierPrj = True Then
                FichierCopyPrj = RepertoireDestination & NomCourtFichierEntree & RechercheResource("RSHP012") & ".prj"
                FileIO.FileSystem.CopyFile(NomFichierPrj, FichierCopyPrj, True)
            End If
        End If

        ' A .cpg holding the encoding name goes with the new DBF whenever a name other than
        ' DEFAULT was in use.
        If ImporterSHP.EncodageDBF <> "DEFAULT" Then
            Dim MonFichierCPG As New StreamWriter(NomFichierCopyCpg)
            MonFichierCPG.Write(ImporterSHP.EncodageDBF)
            MonFichierCPG.Close()
        End If

    End Sub


    ''' <summary>
    ''' Reads 4 bytes, most significant first, by building a hexadecimal literal string and
    ''' converting it. Example: bytes 00 00 00 32 give "&amp;H00000032", which is 50.
    ''' </summary>
    Private Function LireBigEndian32(ByVal ChaineBytes() As Byte) As Long
        Dim Chaine32 As String = ""
        Dim unByte As String
        Dim nByte As Long = 0
        Dim valeur32 As Long


        Do
            unByte = Hex(ChaineBytes(nByte))
            unByte = CompleteHexa(unByte)
            Chaine32 = Chaine32 & unByte
            nByte = nByte + 1
        Loop Until nByte > 3

        Chaine32 = "&H" & Chaine32

        valeur32 = CInt(Chaine32)

        Return valeur32

    End Function

    ''' <summary>
    ''' Pads a Hex result to two digits so each byte takes exactly two places: "A" becomes "0A" and
    ''' "" becomes "00".
    ''' </summary>
    Private Function CompleteHexa(ByVal Byte1 As String) As String

        Select Case Len(Byte1)
            Case Is = 0
                Byte1 = "00"
            Case Is = 1
                Byte1 = "0" & Byte1
        End Select

        CompleteHexa = Byte1

    End Function

    ''' <summary>
    ''' Writes Valeur into the first four slots of ChaineBytes, most significant byte first, by
    ''' padding its hexadecimal form with zeros to eight digits and parsing each pair. Example: 124
    ''' gives "0000007C" and the bytes 00 00 00 7C. The array needs at least four slots.
    ''' </summary>
    Private Sub EcrireBigEndian32(ByVal Valeur As Long, ByRef ChaineBytes() As Byte)
        Dim chaine32 As String = Hex(Valeur)
        Dim lenChaine32 As Long = Len(chaine32)

        For i = 1 To (8) - lenChaine32
            chaine32 = "0" & chaine32
        Next

        Dim uneValeur As Long

        uneValeur = Convert.ToInt32(Mid(chaine32, 1, 2), 16)
        ChaineBytes(0) = uneValeur
        uneValeur = Convert.ToInt32(Mid(chaine32, 3, 2), 16)
        ChaineBytes(1) = uneValeur
        uneValeur = Convert.ToInt32(Mid(chaine32, 5, 2), 16)
        ChaineBytes(2) = uneValeur
        uneValeur = Convert.ToInt32(Mid(chaine32, 7, 2), 16)
        ChaineBytes(3) = uneValeur

    End Sub


    ''' <summary>
    ''' Decides whether record j is kept: its value in the field selected in ListBox1, trimmed and
    ''' in upper case, is compared with the entries of TabModal1 from slot 1 to kList1. Only
    ''' nVariablesSelection = 1 can give True; with 2 or 3 the comparison runs but the result stays
    ''' False.
    ''' </summary>
    Private Function RetenirEnregistrement(ByVal TabModal1() As String, ByVal TabModal2() As String, ByVal TabModal3() As String, kList1 As Long, kList2 As Long, kList3 As Long, j As Long, nVariablesSelection As Long) As Boolean
        Dim Select1 As Long
        Dim ControleOK1 As Boolean = False

        RetenirEnregistrement = False
        Select Case nVariablesSelection
            Case 1, 2, 3
                Select1 = Form3.ListBox1.SelectedIndex
                For SiChoisi As Long = 1 To kList1
                    If UCase(Trim(TabDbf(Select1, j))) = UCase(Trim(TabModal1(SiChoisi))) Then
                        ControleOK1 = True
                        Exit For
                    End If
                Next
        End Select

        Select Case nVariablesSelection
            Case 1
                If ControleOK1 = True Then RetenirEnregistrement = True
        End Select

    End Function


    ''' <summary>
    ''' Asks for a code-list file. On OK it returns the path and True through the ByRef parameters;
    ''' on cancel it only sets the flag to False and leaves the path unchanged. The title changes
    ''' when ImporterSHP.RecoderSHP is set.
    ''' </summary>
    Public Sub OuvrirFichierListeCodes(ByRef NomFichierListeCode As String, ByRef FichierNomme As Boolean)

        Dim FiltreBase As String = RechercheResource("RSHP025")
        Dim Titre1 As String = RechercheResource("RSHP026")
        Dim Titre2 As String = RechercheResource("RSHP027")

        If ImporterSHP.RecoderSHP = True Then Titre1 = RechercheResource("RSHP057")

        Dim TheDialog As OpenFileDialog = New OpenFileDialog()

        TheDialog.FileName = ""
        TheDialog.Filter = FiltreBase
        TheDialog.Title = Titre1

        If TheDialog.ShowDialog() = DialogResult.OK Then
            NomFichierListeCode = TheDialog.FileName
            FichierNomme = True
        Else
            FichierNomme = False

        End If

    End Sub


    ''' <summary>
    ''' Reverses the given array in place, then reads it with BitConverter, which uses the machine's
    ''' byte order; on a little-endian machine this turns big-endian bytes into their value. The
    ''' caller's array stays reversed afterwards.
    ''' </summary>
    Public Function BigEndian32(ByVal ChaineBytes() As Byte) As Long

        Array.Reverse(ChaineBytes)
        BigEndian32 = BitConverter.ToInt32(ChaineBytes, 0)

    End Function


    ''' <summary>
    ''' Turns any text into a file-name part: spaces, apostrophes and tabs become underscores;
    ''' characters not allowed in Windows file names are dropped; accented Latin letters become
    ''' their plain letter; ASCII letters, digits and underscores stay; anything else is dropped.
    ''' </summary>
    Public Function NomFichierVerifie(ByVal NomFichier As String) As String
        '---- Sélection des caractères acceptés

        Dim cpte1 As Long
        Dim len1 As Long
        Dim Monbyte1 As String

        Dim carNomFichier As String = ""
        Dim nouveauNom As String = ""

        len1 = Len(NomFichier)

        For cpte1 = 1 To len1

            carNomFichier = Mid(NomFichier, cpte1, 1)

            Select Case carNomFichier

                Case " ", "'", vbTab
                    carNomFichier = "_"

                Case """", "/", "\", "*", "?", "<", ">", "|", ":"
                    carNomFichier = ""

                Case "À", "Á", "Â", "Ã", "Ä", "Å", "Æ"   '326:Ã - 327:Ä - 328:Å - 329:Æ

                    carNomFichier = "A"

                Case "Ç"

                    carNomFichier = "C"

                Case "È", "É", "Ê", "Ë"

                    carNomFichier = "E"

                Case "Ì", "Í", "Î", "Ï"

                    carNomFichier = "I"

                Case "Ñ"

                    carNomFichier = "N"

                Case "Ò", "Ó", "Ô", "Õ", "Ö", "Ø"

                    carNomFichier = "O"

                Case "Ù", "Ú", "Û", "Ü"

                    carNomFichier = "U"

                Case "à", "á", "â", "ã", "ä", "å", "æ"

                    carNomFichier = "a"

                Case "ç"

                    carNomFichier = "c"

                Case "è", "é", "ê", "ë"

                    carNomFichier = "e"

                Case "ì", "í", "î", "ï"

                    carNomFichier = "i"

                Case "ñ"

                    carNomFichier = "n"

                Case "ð", "ò", "ó", "ô", "õ", "ö", "ø"

                    carNomFichier = "o"

                Case "ù", "ú", "û", "ü"

                    carNomFichier = "u"

                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"

                    carNomFichier = carNomFichier

                Case "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"

                    carNomFichier = carNomFichier

                Case "a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", "q", "r", "s", "t", "u", "v", "w", "x", "y", "z"

                    carNomFichier = carNomFichier

                Case "_"

                    carNomFichier = "_"

                Case Else

                    carNomFichier = ""

            End Select

            nouveauNom = nouveauNom & carNomFichier


        Next

        ' A single Replace pass: two underscores become one, but three become two. Example: "Zone
        ' A" gives "Zone__A", then "Zone_A".
        nouveauNom = nouveauNom.Replace("__", "_")

        ' An empty result gets a resource text instead, and a result longer than 255 characters is
        ' cut to 255.
        If Len(nouveauNom) = 0 Then nouveauNom = RechercheResource("RSHP028") 'SANS NOM
        If Len(nouveauNom) > 255 Then nouveauNom = Mid(nouveauNom, 1, 255)

        Return nouveauNom

    End Function


    ''' <summary>
    ''' Loads the translation table from a file next to the executable, located by cutting the
    ''' assembly path at the executable name searched for. Each line that does not start with "*" is
    ''' stored in ResourceTraduction from slot 1; the array must already be large enough, since
    ''' slots are filled before the final resize.
    ''' </summary>
    Public Sub LireTraduction()
        Dim FichierTrad As String = Reflection.Assembly.GetExecutingAssembly().Location
        Dim ControleEclats As Long = InStr(1, FichierTrad, "Eclats.exe")
        FichierTrad = Mid(FichierTrad, 1, ControleEclats - 1) & "Sprache.spr"

        Dim fichierLecture As System.IO.Stream = File.OpenRead(FichierTrad)
        Dim monFichierLecture As New StreamReader(fichierLecture, System.Text.Encoding.Default)
        Dim maLigneTrad As String

        nRessource = 0

        ' In VB a String equal to "" also compares equal to Nothing, so reading stops at the first
        ' blank line as well as at end of file. That last empty read is stored too, and the minus
        ' one below removes it.
        Do
            maLigneTrad = monFichierLecture.ReadLine()
            Dim FirstCar As String = ""
            If Len(maLigneTrad) > 0 Then FirstCar = Mid(maLigneTrad, 1, 1)
            If FirstCar <> "*" Then
                nRessource += 1
                ResourceTraduction(nRessource) = maLigneTrad
            End If
        Loop Until maLigneTrad = Nothing

        nRessource = nRessource - 1
        ReDim Preserve ResourceTraduction(0 To nRessource)

        monFichierLecture.Close()
        fichierLecture.Close()

        ' Every lookup appends this suffix to its key in RechercheResource.
        LangueShort = "_A"

    End Sub


    ''' <summary>
    ''' Returns the text after the first tab of the first loaded line that starts with the key plus
    ''' LangueShort. Example: "RSHP001" looks for a line starting with "RSHP001_A"; a matching line
    ''' with no tab is returned whole. Returns "" while no translation is loaded.
    ''' </summary>
    Public Function RechercheResource(ByVal NomResource As String) As String
        Dim PositionTab As Long
        Dim ResourceChoisie As String

        RechercheResource = ""

        If nRessource = 0 Then Exit Function

        ResourceChoisie = NomResource & LangueShort
        Dim Transfert As String = ""

        For PositionTab = 1 To nRessource
            If InStr(1, ResourceTraduction(PositionTab), ResourceChoisie) = 1 Then
                Transfert = ResourceTraduction(PositionTab)
                Dim CptTab = InStr(1, Transfert, vbTab) + 1
                Transfert = Mid(Transfert, CptTab)
                RechercheResource = Transfert
                Exit Function
            End If
        Next

        ' A missing key shows an OK/Cancel prompt built from two other resources; Cancel (2) ends
        ' the application, and OK returns an empty string.
        If Transfert = "" Then
            Dim Reponse = MsgBox(RechercheResource("RSHP029") & NomResource, 1, RechercheResource("RSHP030"))
            If Reponse = 2 Then End
        End If

    End Function

    ''' <summary>
    ''' Returns the first line of the language-choice file in the user's documents folder, or an
    ''' empty string when the file cannot be read.
    ''' </summary>
    Public Function LireLangue() As String
        Dim monFichierChoixLangue
        LireLangue = ""
        Try
            monFichierChoixLangue = New StreamReader(CheminMesDocumentsRennodex & "ChoixLangue.ttt", System.Text.Encoding.Default)
            LireLangue = monFichierChoixLangue.ReadLine
            monFichierChoixLangue.Close()
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Overwrites the language-choice file with one line; any write error is caught and not shown.
    ''' </summary>
    Public Sub EcrireLangue(ByVal Langue As String)

        Dim monFichierChoixLangue

        Try
            monFichierChoixLangue = New StreamWriter(Module1.CheminMesDocumentsRennodex & "ChoixLangue.ttt", False, System.Text.Encoding.Default)
            monFichierChoixLangue.writeline(Langue)
            monFichierChoixLangue.close()
        Catch ex As Exception
            Langue = "Français"
        End Try

    End Sub

    ''' <summary>
    ''' Ticks values in CheckedListBox1 from a code-list file. For "nouveau" it asks for the file,
    ''' and a name starting with MULTI switches to group mode; any other TypeFichier leaves the
    ''' local flag False and stops at the message below. Simple mode only ticks the listed values;
    ''' MULTI mode runs ExtraireSHP_DBF once per group of codes, each into its own folder.
    ''' </summary>
    Public Sub SelectionCodesDansListe(ByVal TypeFichier As String)

        '----- Sélection des codes mis dans la checkedlistbox1

        Dim monFichierListeCodes As System.IO.Stream
        Dim maLigneCode As String
        Dim FichierNomme As Boolean
        Dim NombreOK As Long

        If TypeFichier = "nouveau" Then

            FichierNomme = False
            NomFichierListeCode = ""
            Call OuvrirFichierListeCodes(NomFichierListeCode, FichierNomme)

            Dim NomFichierLocal As String
            NomFichierLocal = Path.GetFileName(NomFichierListeCode)
            ' InStr returns 1 only when the chosen file name begins with MULTI.
            Dim ControleMultiLocal As Long = InStr(1, NomFichierLocal, "MULTI")

            If ControleMultiLocal = 1 Then
                Form3.Panel1.Hide()
                Application.DoEvents()
                YaMulti = True
            Else
                YaMulti = False
            End If

        End If

        If FichierNomme = False Then
            MsgBox(RechercheResource("RSHP027"), 48)
            Exit Sub
        End If

        monFichierListeCodes = System.IO.File.OpenRead(NomFichierListeCode)
        Dim MonFichierlistecodes1 As New StreamReader(monFichierListeCodes, System.Text.Encoding.Default)

        nLignesCodes = 0

        Dim LignesCodes(0) As String

        ' Reads lines into slots 1 to nLignesCodes; at least one ReadLine runs, so an empty file
        ' gives a single entry of Nothing.
        Do
            nLignesCodes = nLignesCodes + 1
            ReDim Preserve LignesCodes(0 To nLignesCodes)
            LignesCodes(nLignesCodes) = MonFichierlistecodes1.ReadLine()
        Loop While (MonFichierlistecodes1.EndOfStream <> True)

        ' Sorting on the whole line puts the lines of one MULTI group next to each other, which
        ' the group count and the group loop rely on. Descending order moves the empty slot 0 to
        ' the end, so the nLignesCodes lines are LignesCodes(0) to LignesCodes(nLignesCodes - 1).
        Array.Sort(LignesCodes)
        Array.Reverse(LignesCodes)

        ReDim Preserve LignesCodes(0 To nLignesCodes)

        ReDim Preserve ListeCodes(0 To nLignesCodes)
        ReDim Preserve ListeMulti(0 To nLignesCodes)

        Dim nLigneACocher As Long
        Dim MaLigneCodes As String
        Dim nTab As Long
        Dim nTemp As Long
        Dim ValeurCodeMulti As String
        Dim ValeurCodesElements As String
        Dim MsgErreur As String

        For n = 1 To nLignesCodes

            ' After the sort and reverse, line n of this loop is LignesCodes(n - 1), stored into
            ' slot n of ListeCodes and ListeMulti.
            MaLigneCodes = LignesCodes(n - 1)

            Select Case YaMulti

                Case False

                    ' Simple mode: a code is the text before the first tab, or the whole line when
                    ' there is none. Example: "12<tab>Park" gives "12".
                    nTab = InStr(1, MaLigneCodes, vbTab)

                    If nTab > 0 Then
                        ValeurCodeMulti = Mid(MaLigneCodes, 1, nTab - 1)
                    Else
                        ValeurCodeMulti = MaLigneCodes
                    End If

                    MaLigneCodes = ValeurCodeMulti

                    ListeCodes(n) = MaLigneCodes

                Case True

                    ' MULTI mode: each line needs a tab that is not its last character; the group
                    ' name is before it, and the code runs from it to the next tab. Example:
                    ' "ZoneA<tab>12<tab>x" gives group "ZoneA" and code "12". A bad line ends the
                    ' application.
                    nTab = InStr(1, MaLigneCodes, vbTab)

                    If nTab = 0 Or nTab = Len(MaLigneCodes) Then
                        MsgErreur = RechercheResource("RSHP016") & vbCrLf & vbCrLf & RechercheResource("RSHP017") & Str(nLignesCodes) & " du fichier de codes de sélection MULTI  !"
                        MsgBox(MsgErreur, 16)
                        End
                    End If

                    ValeurCodeMulti = Mid(MaLigneCodes, 1, nTab - 1)

                    nTemp = InStr(nTab + 1, MaLigneCodes, vbTab)

                    If nTemp > 0 Then
                        ValeurCodesElements = Mid(MaLigneCodes, nTab + 1, nTemp - nTab - 1)
                    Else
                        ValeurCodesElements = Mid(MaLigneCodes, nTab + 1)
                    End If

                    ListeCodes(n) = ValeurCodesElements

                    ListeMulti(n) = ValeurCodeMulti

            End Select

        Next n


        ' Counts groups by changes between neighbouring entries, which equals the number of
        ' distinct groups only because equal group names sit next to each other after the sort.
        NbElementsListeMulti = 1

        For i = 2 To nLignesCodes
            If ListeMulti(i) <> ListeMulti(i - 1) Then NbElementsListeMulti = NbElementsListeMulti + 1
        Next


        Form3.ProgressBar2.Maximum = NbElementsListeMulti

        MonFichierlistecodes1.Dispose()
        monFichierListeCodes.Dispose()

        Select Case YaMulti

            Case False

                Dim NombreCodesSlctionnes As Long = 0
                Dim NomCouv As String

                ' An item is ticked when it equals one of the codes; items carry the upper-case
                ' form produced by LireDBF, so codes must be written the same way.
                For i = 0 To Form3.CheckedListBox1.Items.Count - 1

                    NomCouv = Form3.CheckedListBox1.Items(i)

                    For iListe = 1 To nLignesCodes

                        If NomCouv = ListeCodes(iListe) Then
                            Form3.CheckedListBox1.SetItemChecked(i, True)
                            NombreCodesSlctionnes = NombreCodesSlctionnes + 1
                            Exit For
                        End If

                    Next

                Next

                Form3.Label5.Text = RechercheResource("RSHP045") & Form3.CheckedListBox1.CheckedItems.Count.ToString
                Form3.Label5.Show()

                ' In simple mode the .prj is copied here, into the folder set by OuvrirFichierSHP,
                ' with the same resource suffix that ExtraireSHP_DBF uses.
                If NombreCodesSlctionnes > 0 Then

                    Form3.Button2.Show()

                    Dim FichierPrj As Object = New FileInfo(NomFichierPrj).Exists
                    Dim FichierCopyPRJ As String = ""

                    If FichierPrj = True Then
                        FichierCopyPRJ = RepertoireDestination & NomCourtFichierEntree & RechercheResource("RSHP012") & ".prj"
                        FileIO.FileSystem.CopyFile(NomFichierPrj, FichierCopyPRJ, True)
                    End If

                End If

            Case True

                NombreOK = 0
                Dim NombreCodesSlctionnes As Long = 0
                Dim NomCouv As String
                Dim MonFichierPRJcode As String

                Form3.Label16.Text = RechercheResource("RSHP018") & Str(NbElementsListeMulti)
                Form3.Label17.Text = ""
                Form3.Label18.Text = ""

                Form3.Panel1.Hide()

                Application.DoEvents()

                Form3.GroupBox2.Left = 65
                Form3.GroupBox2.Top = 175
                Form3.GroupBox2.Show()

                Form3.Label8.Text = Path.GetFileNameWithoutExtension(NomFichierShp)

                Application.DoEvents()

                Dim i As Long
                Dim iMemorise As Long
                Dim nMultiSuivant As Long = 0

                i = 1

                Do

                    ValeurCodeMulti = ListeMulti(i)
                    Dim nCodeMultiSuivant As Long = 0
                    For j = i To nLignesCodes
                        If ListeMulti(j) <> ValeurCodeMulti Then nCodeMultiSuivant = j - 1
                        If j = nLignesCodes And nCodeMultiSuivant = 0 Then nCodeMultiSuivant = j
                        iMemorise = j
                        If nCodeMultiSuivant > 0 Then Exit For
                    Next

                    nMultiSuivant += 1

                    ' The group counter, not the line index, ends the loop: once every group has
                    ' been handled, Exit Select leaves both the loop and the Select.
                    If nMultiSuivant > NbElementsListeMulti Then Exit Select

                    Form3.Label17.Text = RechercheResource("RSHP019") & Str(nMultiSuivant)
                    Form3.ProgressBar2.Value = nMultiSuivant

                    Application.DoEvents()

                    NombreCodesSlctionnes = 0

                    ' Ticks only the items matching a code of the current group; the box is
                    ' cleared again at the end of each pass.
                    For NumCodesInListeCouvrMulti = 0 To Form3.CheckedListBox1.Items.Count - 1

                        NomCouv = Form3.CheckedListBox1.Items(NumCodesInListeCouvrMulti)

                        For NumLignesCodes = i To nCodeMultiSuivant

                            If NomCouv = ListeCodes(NumLignesCodes) Then
                                Form3.CheckedListBox1.SetItemChecked(NumCodesInListeCouvrMulti, True)
                                NombreCodesSlctionnes = NombreCodesSlctionnes + 1
                                Exit For
                            End If

                        Next

                    Next

                    ' A group with no matching value produces no folder and no files, and is not
                    ' counted in NombreOK.
                    If Form3.CheckedListBox1.CheckedItems.Count > 0 Then

                        Dim StreamCoucherChoisie = New DirectoryInfo(Path.GetDirectoryName(Module1.FichierSHP)).GetFiles()
                        RepertoireOrigine = Path.GetDirectoryName(Module1.FichierSHP)
                        NomFichierOrigine = Path.GetFileNameWithoutExtension(Module1.FichierSHP)

                        'Repertoire d'extraction des fichiers
                        RepertoireDestination = RepertoireOrigine & RechercheResource("RSHP005")

                        'Effacer si nécessaire le répertoire d'extraction des fichiers principal
                        If Directory.Exists(RepertoireDestination) Then
                            ' The code waits in 5 ms steps until the folder no longer exists
                            ' before going on.
                            Directory.Delete(RepertoireDestination, True)
                            Do While Directory.Exists(RepertoireDestination)
                                Threading.Thread.Sleep(5)
                            Loop
                        End If

                        NomCouverture = ListeMulti(i)

                        ' Each group writes into its own subfolder, named from the cleaned group
                        ' name and ending with a backslash so ExtraireSHP_DBF can append file
                        ' names directly.
                        Dim sousRepertoire As String = "\" & NomFichierVerifie(NomCouverture) & "\"
                        RepertoireDestination = RepertoireOrigine & sousRepertoire

                        If Directory.Exists(RepertoireDestination) Then

                            ' An existing group folder is emptied and recreated only when
                            ' CheckBox1 is checked; otherwise it is reused, and ExtraireSHP_DBF
                            ' replaces its own files by name.
                            If Form3.CheckBox1.CheckState = CheckState.Checked Then

                                Directory.Delete(RepertoireDestination, True)

                                Do While Directory.Exists(RepertoireDestination)
                                    Threading.Thread.Sleep(5)
                                Loop

                                'création du répertoire "NomCouverture"...
                                Directory.CreateDirectory(RepertoireDestination)
                            End If

                        Else

                            Do While Directory.Exists(RepertoireDestination) = True
                                Threading.Thread.Sleep(5)
                            Loop

                            'création du répertoire "NomCouverture"...
                            Directory.CreateDirectory(RepertoireDestination)

                        End If

                        Form3.Label18.Text = NomCouverture

                        Application.DoEvents()

                        ' The cover name is the group name, an underscore and the source base
                        ' name; ExtraireSHP_DBF cleans it into NomCouverture2 and uses its first
                        ' 30 characters for the file names.
                        ExtraireSHP_DBF(NomFichierDbf, NomFichierShp, NomFichierShx, RepertoireDestination, NomCouverture & "_" & Path.GetFileNameWithoutExtension(NomFichierShx))

                        Dim FichierPRJcodes As Object = New FileInfo(NomFichierPrj).Exists
                        MonFichierPRJcode = ""

                        If FichierPRJcodes = True Then
                            ' Relies on NomCouverture2 set by the ExtraireSHP_DBF call just above,
                            ' so the .prj gets the same base name as the other output files.
                            MonFichierPRJcode = RepertoireDestination & Mid(NomCouverture2, 1, 30) & ".prj"
                            FileIO.FileSystem.CopyFile(NomFichierPrj, MonFichierPRJcode, True)
                        End If

                        NombreOK = NombreOK + 1

                    End If

                    Application.DoEvents()

                    If nCodeMultiSuivant > nLignesCodes Then Exit Do

                    ' Moves to the first line of the next group; the ticks of this group are
                    ' cleared so they do not carry over into the next extraction.
                    i = iMemorise

                    'décocher toutes les cases
                    For NumCodesInListeCouvrMulti = 0 To Form3.CheckedListBox1.Items.Count - 1
                        Form3.CheckedListBox1.SetItemChecked(NumCodesInListeCouvrMulti, False)
                    Next

                Loop

                Form3.Hide()

        End Select

        Form3.GroupBox2.Hide()

        ' MULTI summary: reports the source folder and how many groups produced files, resets
        ' DejaLuDBF so the next read rebuilds the field list, then returns to Form0.
        If YaMulti = True Then

            Dim messAffich As String = RechercheResource("RSHP021") & vbCrLf & vbCrLf
            messAffich = messAffich & RechercheResource("RSHP022") & vbCrLf & RepertoireOrigine & vbCrLf & vbCrLf
            messAffich = messAffich & RechercheResource("RSHP023") & Str(NombreOK) & vbCrLf & vbCrLf
            messAffich = messAffich & RechercheResource("RSHP024")    'Ouverture fichier Multi

            MsgBox(messAffich, 64)
            DejaLuDBF = False

            Form3.GroupBox2.Hide()

            Form3.Hide()
            Form0.Show()

        End If

    End Sub

    ''' <summary>
    ''' Recode run: asks for a .shp, empties and recreates a recode output folder beside it, and
    ''' reads the recode table with LireRECODE. Then, for each .shp in that folder, it reads the
    ''' DBF, waits until the field and the column have been chosen, and calls RecoderDBF.
    ''' </summary>
    Public Sub OuvrirFichierSHP_RECODE()

        '------ OUVRIR LE FICHIER SHP ET MAINTENIR LES VARIABLES
        Form3.Label3.Location = New Point(285, 116)

        Form3.Button11.Hide()
        Form3.Panel3.Hide()

        Form3.Label2.Text = RechercheResource("RSHP055")
        Form3.Label3.Text = RechercheResource("RSHP056")
        Form3.Label2.Show()
        Form3.Label3.Show()

        FichierSHP = NommerFichierImporter()

        Form3.BackColor = Color.Teal

        Dim PathCouverture As String

        'Chemin et Noms de tous les fichiers d'un shapefile
        PathCouverture = Path.GetDirectoryName(FichierSHP)
        Dim PathCouv As DirectoryInfo = New DirectoryInfo(PathCouverture)
        Dim toutesLesCouvsShp = PathCouv.GetFiles()

        RepertoireOrigine = Path.GetDirectoryName(FichierSHP)
        NomFichierOrigine = Path.GetFileNameWithoutExtension(FichierSHP)

        'Repertoire d'extraction des fichiers
        RepertoireDestination = RepertoireOrigine & RechercheResource("RSHP052")

        'Effacer si nécessaire le répertoire d'extraction des fichiers principal
        If Directory.Exists(RepertoireDestination) Then
            ' The output folder is wiped and polled until it is gone, so each recode run starts
            ' from an empty folder.
            Directory.Delete(RepertoireDestination, True)
            Do While Directory.Exists(RepertoireDestination)
                Threading.Thread.Sleep(5)
            Loop
        End If

        'Créer le répertoire d'extraction des fichiers
        Directory.CreateDirectory(RepertoireDestination)

        LireRECODE()

        For Each toutesLesCouvShp In toutesLesCouvsShp

            Form3.ListBox1.Items.Clear()
            ' LireDBF refills the list only when DejaLuDBF is False.
            DejaLuDBF = False
            Form3.CheckedListBox1.Items.Clear()

            Application.DoEvents()

            Dim extLu As String = UCase(Path.GetExtension(toutesLesCouvShp.name))
            Dim nomFichierCouverture As String

            ' Unlike OuvrirFichierSHP, every .shp file in the folder is handled here, not only the
            ' chosen one.
            If UCase(extLu) = ".SHP" Then

                nomFichierCouverture = toutesLesCouvShp.Name
                Dim pointPosition As Long = InStr(1, UCase(nomFichierCouverture), extLu) - 1
                NomCourtFichierEntree = Mid(nomFichierCouverture, 1, pointPosition)    '<- ATTENTION : SI DES POINTS DANS LE NOM ?

                NomFichierShp = PathCouverture & "\" & NomCourtFichierEntree & ".shp"
                NomFichierDbf = PathCouverture & "\" & NomCourtFichierEntree & ".dbf"
                NomFichierShx = PathCouverture & "\" & NomCourtFichierEntree & ".shx"
                NomFichierPrj = PathCouverture & "\" & NomCourtFichierEntree & ".prj"
                Dim NomFichierCpg As String = PathCouverture & "\" & NomCourtFichierEntree & ".cpg"
                Dim ExisteFichierCpg = New FileInfo(NomFichierCpg).Exists
                EncodageDBF = "DEFAULT"
                If ExisteFichierCpg = True Then
                    Try
                        EncodageDBF = File.ReadAllText(NomFichierCpg, System.Text.Encoding.Default)
                        EncodageDBF = UCase(EncodageDBF)
                    Catch ex As Exception
                    End Try
                End If

                If New FileInfo(NomFichierDbf).Exists = False Then
                    MsgBox(RechercheResource("RSHP006") & vbCrLf & NomFichierDbf & vbCrLf & RechercheResource("RSHP007") & vbCrLf & NomFichierShp & vbCrLf & RechercheResource("RSHP008") & vbCrLf & PathCouverture & " ." & vbCrLf & vbCrLf & RechercheResource("RSHP009"), 16)
                    End
                End If

                LireDBF(NomFichierDbf, EncodageDBF)
                Form3.RichTextBox1.Hide()
                Form3.Panel1.Visible = True
                Form3.Button1.Show()

                Form3.CheckedListBox1.Hide()
                Form3.Label2.Show()
                Form3.ListBox2.Show()
                Form3.ListBox1.Show()

                ' Same busy wait as in OuvrirFichierSHP: window messages are pumped until the
                ' shared flag is set to a nonzero value.
                Module1.ControleBoutonQuitter = 0

                While Module1.ControleBoutonQuitter = 0
                    Application.DoEvents()
                End While

                ' RecoderDBF reads the DBF again; DejaLuDBF is now True, so ListBox1 and its
                ' selection survive that second read.
                RecoderDBF(NomFichierDbf, RepertoireDestination, PathCouverture)

                ControleBoutonQuitter = 0

            End If

        Next

        Form3.Button1.Hide()

        Form3.Button11.Hide()

    End Sub

    ''' <summary>
    ''' Reads a tab-separated, two-column recode file into CodesRecodage. The first line supplies
    ''' the two column titles shown in ListBox2; each later line n puts the code to replace in (1,
    ''' n) and its replacement in (2, n), both trimmed. nLignesRecode ends as the number of data
    ''' lines.
    ''' </summary>
    Public Sub LireRECODE()

        ReDim CodesRecodage(0 To 2, 0 To 1000)

        Form3.ListBox2.Items.Clear()

        Dim MaLigneRecodage As String
        Dim PositionTab As Long
        Dim CodeAremplacer As String
        Dim CodeRemplacement As String
        Dim FichierNommeRECODE As Boolean

        OuvrirFichierListeCodes(NomFichierListeCode, FichierNommeRECODE)

        If FichierNommeRECODE = False Then
            MsgBox(RechercheResource("RSHP060") & vbCrLf & RechercheResource("RAI158"), 16)
            End
        End If

        'Lire le fichier RECODE et mettre les paires de valeurs dans une matrice
        Dim fichierLecture As System.IO.Stream = File.OpenRead(NomFichierListeCode)
        Dim monFichierLecture As New StreamReader(fichierLecture, System.Text.Encoding.Default)

        ' Starts at -1 so the title line gets index 0 and the data lines start at 1. Example: a
        ' title line and three data lines leave nLignesRecode at 3.
        nLignesRecode = -1

        Do
            MaLigneRecodage = monFichierLecture.ReadLine()
            ' A blank line also compares equal to Nothing in VB, so it ends the read like the end
            ' of file does.
            If MaLigneRecodage = Nothing Then Exit Do
            nLignesRecode = nLignesRecode + 1

            PositionTab = InStr(1, MaLigneRecodage, vbTab)

            ' A line with no tab ends the application after an error message.
            If PositionTab <= 0 Then
                MsgBox(RechercheResource("RAI844") & vbCrLf & vbCrLf & RechercheResource("RAI845"), 16)
                End
            End If

            CodeAremplacer = Mid(MaLigneRecodage, 1, PositionTab - 1)
            CodeAremplacer = Trim(CodeAremplacer)
            CodeRemplacement = Mid(MaLigneRecodage, PositionTab + 1)
            CodeRemplacement = Trim(CodeRemplacement)

            If nLignesRecode = 0 Then
                Form3.ListBox2.Items.Add(CodeAremplacer)
                Form3.ListBox2.Items.Add(CodeRemplacement)
                Form3.ListBox2.Show()
                Application.DoEvents()
            Else
                If nLignesRecode > UBound(CodesRecodage) Then ReDim Preserve CodesRecodage(0 To 2, 0 To UBound(CodesRecodage, 2) + 100)
                CodesRecodage(1, nLignesRecode) = CodeAremplacer
                CodesRecodage(2, nLignesRecode) = CodeRemplacement
            End If

        Loop Until MaLigneRecodage = Nothing

        monFichierLecture.Close()
        fichierLecture.Close()

    End Sub

    ''' <summary>
    ''' Writes a recoded copy of one DBF: the original fields plus a new 254-wide character field
    ''' that holds, for each record, the replacement found in CodesRecodage for the value of the
    ''' field selected in ListBox1. The header gets one more 32-byte descriptor and a longer record
    ''' length; the .shp, .shx and .prj are copied unchanged beside the new DBF with the same
    ''' suffix.
    ''' </summary>
    Private Sub RecoderDBF(ByVal NomFichierDbf As String, ByVal RepertoireDestination As String, ByVal RepertoireOrigine As String)

        '------ Recherche l'éventuel fichier CPG pour récupérer le type et l'encodage du fichier DBF

        Dim NomFichierCPg As String
        Dim NomCourtFich As String
        Dim ExisteFich As Object

        NomCourtFich = Path.GetFileNameWithoutExtension(NomFichierDbf) & ".cpg"

        NomFichierCPg = RepertoireOrigine & "\" & NomCourtFich

        ExisteFich = New FileInfo(NomFichierCPg).Exists

        EncodageDBF = "DEFAULT"

        If ExisteFich = True Then
            Try
                EncodageDBF = File.ReadAllText(NomFichierCPg, System.Text.Encoding.Default)
                EncodageDBF = UCase(EncodageDBF)
            Catch ex As Exception
            End Try
        End If

        ' Reads the DBF again so that TabDbf, HeaderDBF and the field arrays match this file.
        LireDBF(NomFichierDbf, EncodageDBF)

        Dim Octet1 As Long
        Dim Octet2 As Byte
        Dim Octet3 As Long
        Dim MonDbf As String
        Dim CptTemp As Long

        NomFichierOrigine = Path.GetFileNameWithoutExtension(NomFichierDbf)

        Dim NomFichierCopyDbf As String

        NomFichierCopyDbf = RepertoireDestination & NomFichierOrigine & RechercheResource("RSHP053") & ".dbf"

        If System.IO.File.Exists(NomFichierCopyDbf) Then
            System.IO.File.Delete(NomFichierCopyDbf)
        End If

        Dim DestinationDBF = New FileStream(NomFichierCopyDbf, FileMode.CreateNew, FileAccess.Write)
        Dim DestinationDBFw As BinaryWriter = New BinaryWriter(DestinationDBF)

        DestinationDBFw.BaseStream.Seek(0, SeekOrigin.Begin)


        Dim t0 As Byte()
        Dim t1 As Byte()
        Dim t2 As Byte()

        '--- Début de l'écriture du Header.

        ' Implémentation prudente : on travaille en tableau de byte


        ' Longueur de l'En-Tête

        Octet1 = System.BitConverter.ToInt16(HeaderDBF, 8)
        ' The header grows by one 32-byte descriptor. Example: 98 bytes become 130, and the array
        ' is resized to 0 to 129.
        Octet3 = Octet1 + 32

        t0 = BitConverter.GetBytes(CShort(Octet3))
        HeaderDBF(8) = t0(0)
        HeaderDBF(9) = t0(1)

        ReDim Preserve HeaderDBF(0 To Octet3 - 1)

        ' Longueur d'un enregistrement (du fichier DBF)
        Octet3 = System.BitConverter.ToInt16(HeaderDBF, 10) + 254

        ' Bytes 10 and 11 hold the record length; adding 254 makes room for the new field in every
        ' record.
        t1 = BitConverter.GetBytes(CShort(Octet3))
        HeaderDBF(10) = t1(0)
        HeaderDBF(11) = t1(1)

        '--- Insertion des valeurs de Champs en fin de Header ----

        'Determine la variable choisie
        MonDbf = Form3.ListBox2.SelectedItem.ToString

        ' The new field's name is the ListBox2 title chosen by the user, cut or padded with nulls
        ' to 11 characters, followed by type C, four zero bytes, width 254, and zeros up to 32
        ' bytes.
        If Len(MonDbf) > 11 Then
            MonDbf = Mid(MonDbf, 1, 11)
        Else
            ' Ajout de caractères nuls (Chr(0)) jusqu'à obtenir une longueur totale de 11.
            For n = Len(MonDbf) + 1 To 11
                MonDbf = MonDbf & Chr(0)
            Next
        End If

        MonDbf = MonDbf & "C" & Chr(0) & Chr(0) & Chr(0) & Chr(0)
        MonDbf = MonDbf & Chr(254)

        For n = Len(MonDbf) + 1 To 32
            MonDbf = MonDbf & Chr(0)
        Next

        ' The descriptor is written from index Octet1 - 1, over the old terminator byte, where the
        ' old descriptors end. Example: with an old header of 98 bytes, the terminator is at 97,
        ' the new descriptor fills 97 to 128, and the new terminator goes at 129.
        CptTemp = Octet1 - 2

        For n = 1 To Len(MonDbf)
            HeaderDBF(CptTemp + n) = Asc(Mid(MonDbf, n, 1))
        Next

        ' Ajout du caractère arrêt de ligne (Chr(13) = 13)
        t2 = BitConverter.GetBytes(13)
        ' Only the low byte of the Integer 13 is used, as the new header terminator at the last
        ' index.
        HeaderDBF(UBound(HeaderDBF)) = t2(0)

        DestinationDBFw.Write(HeaderDBF)

        '------ Mise en place du fichier DBF recodé

        DestinationDBF.Close()
        DestinationDBF.Dispose()
        DestinationDBFw.Close()

        Dim DestinationDbfType As Object

        Try
            Select Case ImporterSHP.EncodageDBF
                Case Is = "DEFAULT"
                    DestinationDbfType = New StreamWriter(NomFichierCopyDbf, True, System.Text.Encoding.Default)
                Case Else
                    DestinationDbfType = New StreamWriter(NomFichierCopyDbf, True, System.Text.Encoding.GetEncoding(ImporterSHP.EncodageDBF))
            End Select

        Catch ex As Exception

            DestinationDbfType = New StreamWriter(NomFichierCopyDbf, True, System.Text.Encoding.Default)

            ErreurEncodage(ImporterSHP.EncodageDBF)

        End Try

        ' The ListBox1 index equals the TabDbf field number, because item 0 is a heading.
        numVarRecode = Form3.ListBox1.SelectedIndex
        ' The chosen title picks the column written into the new field; the other column is
        ' matched. Example: choosing the second title gives cptNumValeurs 2, so values are looked
        ' up in column 1 and replaced by column 2.
        Dim cptNumValeurs As Integer = Form3.ListBox2.SelectedIndex + 1
        Dim cptNumValeursPrinc As Integer = 0

        If cptNumValeurs = 1 Then

            cptNumValeursPrinc = 2

        Else

            cptNumValeursPrinc = 1

        End If

        Dim nEnregistrements As Long = 0
        Dim modifSurValeur As String = ""
        Dim modifSurValeur_Neras As Long = 0
        Dim DbfRecode As String = ""
        Dim recordString As String

        For numEnregistrement As Long = 1 To NombreEnregistrementsDBF

            recordString = " "
            modifSurValeur = ""

            For iVar As Long = 1 To NombreDeVariablesDbf

                Dim strDbfField1 As String = Trim(TabDbf(iVar, numEnregistrement))

                ' Si valeur Modifiée
                If iVar = numVarRecode Then

                    ' The first matching row wins. TabDbf values are in upper case after LireDBF
                    ' while codes keep their case, so only codes written in upper case can match.
                    For nLigneRecode As Long = 1 To nLignesRecode

                        If strDbfField1 = CodesRecodage(cptNumValeursPrinc, nLigneRecode) Then
                            modifSurValeur = CodesRecodage(cptNumValeurs, nLigneRecode)
                            Exit For
                        End If

                    Next

                End If

                ' Existing fields are rebuilt at their original widths as in ExtraireSHP_DBF: cut
                ' when too long, N fields right-aligned, and other fields left-aligned with
                ' spaces.
                Dim recDataDbase() As Byte

                Try
                    Select Case ImporterSHP.EncodageDBF

                        Case Is = "DEFAULT"
                            recDataDbase = Encoding.Default.GetBytes(strDbfField1)
                        Case Is = ""
                            recDataDbase = Encoding.Default.GetBytes(strDbfField1)
                        Case Else
                            recDataDbase = Encoding.GetEncoding(ImporterSHP.EncodageDBF).GetBytes(strDbfField1)
                    End Select

                Catch ex As Exception
                    recDataDbase = Encoding.Default.GetBytes(strDbfField1)

                End Try

                Dim taille1 = UBound(recDataDbase) + 1   '<- Le numéro d'index commence à 0

                Dim recCopyDatabase As Byte() = New Byte(LongueurVarDbf(iVar) - 1) {}

                If taille1 > LongueurVarDbf(iVar) Then

                    ReDim Preserve recDataDbase(0 To LongueurVarDbf(iVar) - 1)

                    For nbre = 0 To UBound(recDataDbase)
                        recCopyDatabase(nbre) = recDataDbase(nbre)
                    Next

                Else

                    Select Case TypeVarDbf(iVar)

                        Case Is = "N"

                            Dim decalageIndex As Long = LongueurVarDbf(iVar) - taille1

                            ' Cadrage à droite : espaces en tête
                            For nbre = 0 To decalageIndex - 1
                                recCopyDatabase(nbre) = &H20
                            Next

                            For nbre = 0 To UBound(recDataDbase)
                                recCopyDatabase(decalageIndex + nbre) = recDataDbase(nbre)
                            Next

                        Case Else

                            For nbre = 0 To UBound(recDataDbase)
                                recCopyDatabase(nbre) = recDataDbase(nbre)
                            Next

                            For nbre = UBound(recDataDbase) + 1 To UBound(recCopyDatabase)
                                recCopyDatabase(nbre) = &H20
                            Next

                    End Select

                End If

                Try
                    Select Case ImporterSHP.EncodageDBF

                        Case Is = "DEFAULT"
                            DbfRecode = Encoding.Default.GetString(recCopyDatabase)
                        Case Is = ""
                            DbfRecode = Encoding.Default.GetString(recCopyDatabase)
                        Case Else
                            DbfRecode = Encoding.GetEncoding(ImporterSHP.EncodageDBF).GetString(recCopyDatabase)
                    End Select

                Catch ex As Exception
                    DbfRecode = Encoding.Default.GetString(recCopyDatabase)

                End Try

                recordString += DbfRecode

            Next

            ' Records with no match are counted for the final message, and their new field holds
            ' 254 spaces.
            If modifSurValeur = "" Then

                modifSurValeur_Neras = modifSurValeur_Neras + 1

            End If

            ' Ajout d'espaces jusqu'à obtenir une longueur totale de 254.
            For n = 1 To 254 - Len(modifSurValeur)
                modifSurValeur = modifSurValeur & " "
            Next

            ' The new value is padded with spaces to the 254 characters declared in the
            ' descriptor, so each record matches the new record length.
            recordString += modifSurValeur

            Dim TailleEnregistrement As Object = Len(recordString)

            DestinationDbfType.Write(recordString)

            nEnregistrements += 1

        Next

        ' The progress bar is only set to full here; nothing updates it during the record loop.
        Form3.ProgressBar1.Value = Form3.ProgressBar1.Maximum
        Application.DoEvents()

        Form3.ProgressBar1.Hide()

        DestinationDbfType.Write(Chr(26)) '<- "Substitute character".
        'ASCII 26 = EOF (end of file). 26 décimal = $1A hexa = Control+Z

        DestinationDbfType.close()

        ' ----------------- FIN DE  L'ECRITURE DE DBF RECODE --------------------

        Dim ExisteFichierPrjDestination As Object = New FileInfo(NomFichierPrj).Exists
        ' The geometry stays the same, so .prj, .shp and .shx are copied unchanged with the recode
        ' suffix; only the DBF gets the extra field.
        Dim FichierCopyDestinationRECODEdbfPrj = ""

        If ExisteFichierPrjDestination = True Then
            FichierCopyDestinationRECODEdbfPrj = RepertoireDestination & NomCourtFichierEntree & RechercheResource("RSHP053") & ".prj"
            FileIO.FileSystem.CopyFile(NomFichierPrj, FichierCopyDestinationRECODEdbfPrj, True)
        End If

        ' Sources are taken from the RepertoireOrigine parameter, which the caller passes as the
        ' shapefile's folder.
        Dim MonNomFichierShp = RepertoireOrigine & "\" & NomCourtFichierEntree & ".shp"

        Dim ExisteSHPtemp = New FileInfo(MonNomFichierShp).Exists
        Dim FichierCopyDestinationRECODE = ""

        If ExisteSHPtemp = True Then
            FichierCopyDestinationRECODE = RepertoireDestination & NomCourtFichierEntree & RechercheResource("RSHP053") & ".shp"
            FileIO.FileSystem.CopyFile(MonNomFichierShp, FichierCopyDestinationRECODE, True)
        End If

        Dim MonNomFichierShx As Object = RepertoireOrigine & "\" & NomCourtFichierEntree & ".shx"

        Dim ExisteSHXtemp = New FileInfo(MonNomFichierShx).Exists
        Dim FichierCopyDestinationRECODEshx = ""

        If ExisteSHXtemp = True Then
            FichierCopyDestinationRECODEshx = RepertoireDestination & NomCourtFichierEntree & RechercheResource("RSHP053") & ".shx"
            FileIO.FileSystem.CopyFile(MonNomFichierShx, FichierCopyDestinationRECODEshx, True)
        End If

        ' Writes a .cpg with the encoding name whenever a name other than DEFAULT was read, as
        ' ExtraireSHP_DBF does.
        If ImporterSHP.EncodageDBF <> "DEFAULT" Then
            Dim NomFichierCopyCPG As String = Path.GetFileNameWithoutExtension(NomFichierDbf) & RechercheResource("RSHP053") & ".cpg"
            NomFichierCopyCPG = RepertoireDestination & "\" & NomFichierCopyCPG
            Dim MonFichierCPG As New StreamWriter(NomFichierCopyCPG)
            MonFichierCPG.Write(ImporterSHP.EncodageDBF)
            MonFichierCPG.Close()
        End If

        ' Reports how many records found no replacement, with a singular or plural text, or a
        ' success text when every record matched.
        If modifSurValeur_Neras > 0 Then
            If modifSurValeur_Neras > 1 Then
                MsgBox(modifSurValeur_Neras.ToString & RechercheResource("RSHP058"), 64)
            Else
                MsgBox(modifSurValeur_Neras.ToString & RechercheResource("RSHP059"), 64)
            End If
        Else
            MsgBox(RechercheResource("RSHP054"), 64)
        End If

    End Sub

    ''' <summary>
    ''' First step of a rename: keeps the chosen shapefile's folder in PathRoot and shows its base
    ''' name in Form4, where the new name is typed; RenommerSHP does the renaming.
    ''' </summary>
    Public Sub OuvrirFichierSHP_RENOMMER()
        '------ OUVRIR LE FICHIER SHP ET MAINTENIR LES VARIABLES
        FichierSHP = NommerFichierImporter()

        PathRoot = Path.GetDirectoryName(FichierSHP)

        Dim NomCourtFichier As String = Path.GetFileNameWithoutExtension(FichierSHP)

        Form4.TextBox1.Text = NomCourtFichier

        Form4.Panel1.Show()
        Form4.TextBox2.Select(1, 1)
        Form4.TextBox2.Focus()
        Form4.TextBox2.BringToFront()

    End Sub


    ''' <summary>
    ''' Renames every file in PathRoot whose name without its last extension equals TextBox1,
    ''' keeping the extension and taking TextBox2 as the new base. Example: roads.shp and roads.dbf
    ''' become streets.shp and streets.dbf, while roads.shp.xml is skipped because its base name is
    ''' roads.shp. Any rename error shows a message and ends the application.
    ''' </summary>
    Public Sub RenommerSHP()

        '------TRAITEMENT DES FICHIERS SHP ET DBF

        Dim fichiersDirectory = New DirectoryInfo(ShapeSelect.PathRoot).GetFiles()
        Dim fichier As String

        For Each fichierObjet In fichiersDirectory

            fichier = fichierObjet.Name
            Dim NomFichierEntree As String = Path.GetFileNameWithoutExtension(fichier)
            Dim ExtensionFichier = Path.GetExtension(fichier)

            If NomFichierEntree = Form4.TextBox1.Text Then

                Dim nvNomFichier As String = Form4.TextBox2.Text & ExtensionFichier

                ' Each rename is listed in ListBox1 before it is attempted.
                Form4.ListBox1.Items.Add(fichier & " " & ChrW(9658) & " " & nvNomFichier)

                Try
                    My.Computer.FileSystem.RenameFile(ShapeSelect.PathRoot & "\" & fichier, nvNomFichier)
                Catch ex As Exception
                    Dim MessageErreur As String = RechercheResource("RAI844") & vbCrLf & vbCrLf & ex.Message.ToString() & vbCrLf & vbCrLf & RechercheResource("RAI845")
                    MsgBox(MessageErreur, 16)
                    End
                End Try

            End If

        Next

        '------ SUPPRESSION DU BOUTON

        Form4.Button7.Hide()
        Form4.Label3.Show()
        Form4.ListBox1.Show()

    End Sub

End Module
