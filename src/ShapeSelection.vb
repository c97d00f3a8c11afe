' Drives three shapefile tasks behind the Form3 and Form4 windows. The first extracts the records
' whose value in a chosen DBF column is among the ticked values. The second appends a recoded
' 254-byte character column to a DBF from a tab-separated code table. The third renames every file
' that shares a shapefile's base name. Each task sets module-wide paths, reads the .cpg and .dbf,
' then pumps Application.DoEvents until a form handler sets ControleBoutonQuitter. Extraction
' rebuilds the .shp, .shx and .dbf through temporary files and patches header lengths and the
' record count last; RechercheResource supplies the translated text.
Imports System.IO

Module ShapeSelection

    ''' <summary>
    ''' Folder of the shapefile chosen for renaming; OuvrirFichierSHP_RENOMMER sets it and
    ''' RenommerSHP reads it, so RenommerSHP must run after it.
    ''' </summary>
    Public CheminShapefileATraiter As String

    ''' <summary>
    ''' Selection entry point: asks for a .shp file, checks that its .shx and .dbf exist beside it,
    ''' reads the table, then waits for the user's choice on Form3 before calling ExtraireSHP_DBF
    ''' once for that file.
    ''' </summary>
    Public Sub OuvrirFichierSHP_SELECTIONNER()

        ' An empty name means the dialog was cancelled; Form3 is disposed and the main menu Form0
        ' comes back.
        FichierSHP = NommerFichierImporter()
        If FichierSHP = "" Then
            Form3.Hide()
            Form3.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()
            Exit Sub
        End If

        Dim RepertoireFichier As String = Path.GetDirectoryName(FichierSHP)
        ' The whole folder is listed, but the loop below acts only on the entry whose name equals
        ' the chosen file, so at most one shapefile is processed.
        Dim FichiersRepertoire As Object = New IO.DirectoryInfo(RepertoireFichier).GetFiles
        RepertoireOrigine = Path.GetDirectoryName(FichierSHP)
        NomFichierOrigine = Path.GetFileNameWithoutExtension(FichierSHP)
        ' ExtraireSHP_DBF appends output file names directly to this path, so the resource text is
        ' expected to end with a path separator.
        RepertoireDestination = RepertoireOrigine & RechercheResource("T0059")

        If Not IO.Directory.Exists(RepertoireDestination) Then IO.Directory.CreateDirectory(RepertoireDestination)

        Dim Nfichiers As Long = 0
        For Each File As Object In FichiersRepertoire
            ' Every control is re-enabled and then hidden on each iteration, so the form starts
            ' from the same blank state whichever directory entry matches.
            Form3.ListBox1.Items.Clear()
            Form3.CheckedListBox1.Items.Clear()
            Form3.Label2.Enabled = True
            Form3.Label3.Enabled = True
            Form3.ListBox1.Enabled = True
            Form3.CheckedListBox1.Enabled = True
            Form3.Panel3.Enabled = True
            Form3.Label3.Enabled = True
            Form3.Button1.Enabled = True
            Form3.Button2.Enabled = True
            Form3.Enabled = True
            Application.DoEvents()

            Form3.Label10.Hide()
            Form3.Label2.Hide()
            Form3.Label3.Hide()
            Form3.ListBox1.Hide()
            Form3.CheckedListBox1.Hide()
            Form3.Button11.Hide()
            Form3.Panel3.Hide()
            Form3.Label3.Hide()
            Application.DoEvents()

            ' The extension test is case-insensitive through UCase, while the name must match the
            ' chosen file exactly.
            If UCase(Path.GetExtension(File.name)) = ".SHP" And File.name = Path.GetFileName(FichierSHP) Then
                NomCourtFichierEntree = Path.GetFileNameWithoutExtension(File.Name)

                NomFichierShp = RepertoireFichier & "\" & NomCourtFichierEntree & ".shp"
                NomFichierDbf = RepertoireFichier & "\" & NomCourtFichierEntree & ".dbf"
                NomFichierShx = RepertoireFichier & "\" & NomCourtFichierEntree & ".shx"
                NomFichierPrj = RepertoireFichier & "\" & NomCourtFichierEntree & ".prj"
                Dim NomFichierCpg As String = RepertoireFichier & "\" & NomCourtFichierEntree & ".cpg"
                ' When both companions are missing, the second assignment wins, so the message
                ' names the .dbf file.
                Dim FichierManquant As String = ""
                Dim VerifShx As Object = IO.File.Exists(NomFichierShx)
                Dim VerifDbf As Object = IO.File.Exists(NomFichierDbf)
                If VerifShx = False Then FichierManquant = NomFichierShx
                If VerifDbf = False Then FichierManquant = NomFichierDbf
                If VerifShx = False Or VerifDbf = False Then
                    MsgBox(RechercheResource("T0060") & vbNewLine &
                            FichierManquant & vbNewLine & vbNewLine &
                            RechercheResource("T0061") & vbNewLine &
                            NomFichierShp & vbNewLine & vbNewLine &
                            RechercheResource("T0062") & vbNewLine &
                            RepertoireFichier & " ." & vbNewLine & vbNewLine &
                            RechercheResource("T0239"),
                    MsgBoxStyle.Critical, "Eclats")

                    Form3.Hide()
                    Form3.Dispose()
                    Application.DoEvents()
                    Form0.Show()
                    Application.DoEvents()
                    Exit Sub
                End If

                ' Counts processed shapefiles; with the name match above it reaches at most 1.
                Nfichiers = Nfichiers + 1
                Form3.Label10.Text = RechercheResource("T0064") & NomFichierShp
                Form3.Label10.Show()
                Application.DoEvents()

                LireCPG(NomFichierCpg, EncodageDBF)
                LireDBF(NomFichierDbf, EncodageDBF)
                Form3.Panel1.Visible = True
                Form3.Button1.Show()
                Application.DoEvents()

                Form3.Label2.Show()
                Form3.ListBox1.Show()
                Application.DoEvents()
                ControleBoutonQuitter = 0
                ' Busy wait: DoEvents keeps Form3 responsive until one of its handlers sets
                ' ControleBoutonQuitter to a nonzero value. Any value other than 2 falls through
                ' to extraction.
                Do While ControleBoutonQuitter = 0
                    Application.DoEvents()
                Loop
                ' 2 : Form3's Button2 goes back to the menu without extraction.
                If ControleBoutonQuitter = 2 Then Exit Sub
                ' The flag is cleared for the next wait, and the form is locked so the ticked list
                ' cannot change while ExtraireSHP_DBF reads CheckedItems.
                ControleBoutonQuitter = 0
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
                ' An empty cover name keeps single-file mode naming, built from the source name
                ' and resource T0066, as long as YaMulti is False.
                ExtraireSHP_DBF(NomFichierDbf, NomFichierShp, NomFichierShx, RepertoireDestination, "")
            End If
        Next
        Form3.Button1.Hide()
        Form3.Button11.Hide()
        Application.DoEvents()
    End Sub 'OuvrirFichierSHP

    ''' <summary>
    ''' Shows an open dialog limited to *.shp and returns the full path, or an empty string after
    ''' showing a message when the dialog is not confirmed.
    ''' </summary>
    Private Function NommerFichierImporter() As String

        Dim NfichierChoisi As String = ""

        Dim OpenFileDialogShp As New OpenFileDialog
        With OpenFileDialogShp
            .FileName = ""
            .Title = RechercheResource("T0058")
            .Filter = "SHP/DBF (*.shp)|*.shp"
        End With
        If OpenFileDialogShp.ShowDialog = vbOK Then
            NfichierChoisi = OpenFileDialogShp.FileName
        Else
            MsgBox(RechercheResource("T0245") & vbNewLine & vbNewLine &
                    RechercheResource("T0239"),
                    MsgBoxStyle.Critical, "Eclats")
        End If

        Return NfichierChoisi

    End Function 'NommerFichierImporter

    ''' <summary>
    ''' Builds the sorted list of distinct values of the column selected in ListBox1 and fills
    ''' CheckedListBox1 with them, showing two progress phases on Form3. Modalites and nModalites
    ''' are left holding the result, 1-based.
    ''' </summary>
    Public Sub TabulationModalites()

        nModalites = 0
        ReDim Modalites(nModalites)

        '   Permet de trier la colonne d'enregistrement à analyser
        Form3.CheckedListBox1.Hide()
        Dim NumVarModalites As Long = Form3.ListBox1.SelectedIndex
        ' Copy of the chosen column for records 1 to NombreEnregistrementsDBF; slot 0 is never
        ' filled.
        Dim ColonneEnregVarModal(NombreEnregistrementsDBF) As String
        For kEnreg As Long = 1 To NombreEnregistrementsDBF
            ColonneEnregVarModal(kEnreg) = TabDbf(NumVarModalites, kEnreg)
        Next

        '   Affichage de la barre de progression
        Form3.ProgressBar1.Minimum = 0
        Form3.ProgressBar1.Maximum = NombreEnregistrementsDBF + 1
        Form3.ProgressBar1.Value = 0
        Form3.Label11.Text = RechercheResource("T0088") & " " & RechercheResource("T0246")
        Form3.Label11.Show()
        Form3.ProgressBar1.Show()
        Application.DoEvents()

        '   Lecture des valeurs de la variable
        Dim NumeroEnregistrement As Long
        ' The bar is stepped about every hundredth of the records. With 500 records the factor is
        ' 5, so each time the record number passes the running threshold the bar advances by 5 and
        ' the threshold rises by 5.
        Dim FacteurProgression1 As Double = NombreEnregistrementsDBF / 100
        Dim ProgressionBarre1 As Double = 0
        For NumeroEnregistrement = 1 To NombreEnregistrementsDBF
            Try
                ' Select Case takes the first matching case, so the final Value assignment only
                ' runs for the last record when it has not crossed the threshold.
                Select Case NumeroEnregistrement
                    Case Is > ProgressionBarre1
                        Form3.ProgressBar1.Increment(FacteurProgression1)
                        Threading.Thread.Sleep(1)
                        ProgressionBarre1 = ProgressionBarre1 + FacteurProgression1
                    Case NombreEnregistrementsDBF
                        Form3.ProgressBar1.Value = NombreEnregistrementsDBF
                        Threading.Thread.Sleep(100)
                End Select
            Catch
            End Try

            Dim ValeurModalite = ColonneEnregVarModal(NumeroEnregistrement)
            ' Linear search over the values found so far, with a plain string comparison, so the
            ' work grows with records times distinct values.
            For kModalite As Long = 1 To nModalites
                If Modalites(kModalite) = ValeurModalite Then GoTo VariableDejaPresente
            Next kModalite

            Dim LimiteSupDefault = UBound(Modalites)
            nModalites = nModalites + 1
            '  On ajuste la taille de la table de réception 
            If LimiteSupDefault < nModalites Then ReDim Preserve Modalites(nModalites + 1000)

            Modalites(nModalites) = ValeurModalite
VariableDejaPresente:
        Next NumeroEnregistrement
        ' Trims the spare slots so UBound equals nModalites.
        ReDim Preserve Modalites(nModalites)

        '   Tri par ordre alphabétique
        Array.Sort(Modalites, 1, CInt(nModalites))

        '   Affichage de la liste des modalités
        '   Affichage de la barre de progression
        Form3.ProgressBar1.Minimum = 0
        Form3.ProgressBar1.Maximum = nModalites + 1
        Form3.ProgressBar1.Value = 0
        Form3.Label11.Text = RechercheResource("T0088") & " " & RechercheResource("T0247")
        Form3.Label11.Show()
        Form3.ProgressBar1.Show()
        Application.DoEvents()

        '   Lecture des valeurs de la variable

        Dim kModalite1 As Long
        Dim FacteurProgression As Double = nModalites / 100
        Dim ProgressionBarre As Double = 0
        For kModalite1 = 1 To nModalites
            ' An empty value is shown as X, the same substitution RetenirEnregistrement makes when
            ' it compares records against the ticked items.
            If Modalites(kModalite1) = "" Then Modalites(kModalite1) = "X"
            Form3.CheckedListBox1.Items.Add(Modalites(kModalite1))
            Try
                Select Case kModalite1
                    Case Is > ProgressionBarre
                        Form3.ProgressBar1.Increment(FacteurProgression)
                        Threading.Thread.Sleep(1)
                        ProgressionBarre = ProgressionBarre + FacteurProgression
                    Case nModalites
                        Form3.ProgressBar1.Value = nModalites
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)
                End Select
            Catch
            End Try
        Next kModalite1
        Form3.Label11.Text = RechercheResource("T0088")
        Form3.Label11.Show()
        Application.DoEvents()

    End Sub 'TabulationModalites

    ''' <summary>
    ''' Writes the records kept by RetenirEnregistrement into a new .dbf, .shp and .shx in
    ''' RepertoireDestination. DBF fields are taken from TabDbf and padded to the widths in
    ''' LongueurVarDbf; geometry is copied record by record through the .shx index. The shapefile
    ''' headers are rebuilt afterwards with the new lengths, records are renumbered from 1, and a
    ''' .cpg is written, plus a .prj in single mode.
    ''' </summary>
    Private Sub ExtraireSHP_DBF(NomFichierDbf As String, NomFichierShp As String, NomFichierShx As String, RepertoireDestination As String, NomCouverture As String)

        ' Registers the code-page provider so Encoding.GetEncoding can resolve legacy code pages
        ' named in the .cpg file.
        Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance) '<------ IMPORTANT

        ' Sets the module-wide NomCouvertureACreer, which SelectionCodesDansListe reads after this
        ' call to name the copied .prj.
        NomCouvertureACreer = NomFichierVerifie(NomCouverture)
        NomFichierOrigine = Path.GetFileNameWithoutExtension(NomFichierDbf)

        Dim NfichierSortieDbf As String
        Dim NfichierSortieShp As String
        Dim NfichierSortieShx As String
        Dim NfichierSortieCPG As String
        ' In multi mode the outputs are named after the first 30 characters of the cleaned cover
        ' name; otherwise after the source name plus resource T0066.
        If YaMulti = False Then
            NfichierSortieDbf = RepertoireDestination & NomFichierOrigine & RechercheResource("T0066") & ".dbf"
            NfichierSortieShp = RepertoireDestination & NomFichierOrigine & RechercheResource("T0066") & ".shp"
            NfichierSortieShx = RepertoireDestination & NomFichierOrigine & RechercheResource("T0066") & ".shx"
            NfichierSortieCPG = RepertoireDestination & NomFichierOrigine & RechercheResource("T0066") & ".cpg"
        Else
            NfichierSortieDbf = RepertoireDestination & Mid(NomCouvertureACreer, 1, 30) & ".dbf"
            NfichierSortieShp = RepertoireDestination & Mid(NomCouvertureACreer, 1, 30) & ".shp"
            NfichierSortieShx = RepertoireDestination & Mid(NomCouvertureACreer, 1, 30) & ".shx"
            NfichierSortieCPG = RepertoireDestination & Mid(NomCouvertureACreer, 1, 30) & ".cpg"
        End If

        ' Geometry and index records are first written without headers to these temporary files,
        ' because the final headers need the total lengths.
        Dim NfichierTempSHP As String = RepertoireDestination & "TempSHP"
        Dim NfichierTempSHX As String = RepertoireDestination & "TempSHX"

        '   NOMBRE DE VARIABLES A EXTRAIRE 
        Dim NombreVariablesAextraire As Long = Form3.CheckedListBox1.CheckedItems.Count
        '   Selon le NOMBRE DE VARIABLES A EXTRAIRE
        Select Case NombreVariablesAextraire
            ' Nothing ticked means nothing to keep, so the method returns before creating any
            ' file.
            Case Is = 0
                MsgBox(RechercheResource("T0067"), vbExclamation, "Eclats")
                Exit Sub
        End Select

        '   LISTE DES VARIABLES A EXTRAIRE 
        Dim NumVarExtraire As Long
        ' Ticked item texts, indexed from 1 to NombreVariablesAextraire, as RetenirEnregistrement
        ' expects.
        Dim TabVarExtraire(NombreVariablesAextraire) As String
        NumVarExtraire = 0
        For Each Ligne As Object In Form3.CheckedListBox1.CheckedItems
            NumVarExtraire += 1
            TabVarExtraire(NumVarExtraire) = Ligne
        Next

        '   FICHIER DBF DE DESTINATION
        If IO.File.Exists(NfichierSortieDbf) Then IO.File.Delete(NfichierSortieDbf)
        ' The input header bytes are written unchanged; the record count at offset 4 is patched at
        ' the end, once the number of kept records is known.
        Dim csvSortie1 As New FileStream(NfichierSortieDbf, FileMode.CreateNew, FileAccess.Write)
        Dim bw As New BinaryWriter(csvSortie1)
        bw.BaseStream.Seek(0, SeekOrigin.Begin)
        bw.Write(HeaderDBF)
        csvSortie1.Close()
        csvSortie1.Dispose()
        bw.Close()
        bw.Dispose()

        '   FICHIERS CSV D'ENTREE
        Dim csvEntree As FileStream
        Dim br As BinaryReader
        csvEntree = New FileStream(NomFichierShp, FileMode.Open, FileAccess.Read)
        br = New BinaryReader(csvEntree)
        br.BaseStream.Seek(0, SeekOrigin.Begin)

        Dim csvEntree2 As FileStream
        Dim br2 As BinaryReader
        csvEntree2 = New FileStream(NomFichierShx, FileMode.Open, FileAccess.Read)
        br2 = New BinaryReader(csvEntree2)
        br2.BaseStream.Seek(0, SeekOrigin.Begin)

        '   FICHIERS CSV DE SORTIE SHP-SHX
        If IO.File.Exists(NfichierSortieShp) Then IO.File.Delete(NfichierSortieShp)
        If IO.File.Exists(NfichierSortieShx) Then IO.File.Delete(NfichierSortieShx)


        If IO.File.Exists(NfichierTempSHP) Then IO.File.Delete(NfichierTempSHP)
        If IO.File.Exists(NfichierTempSHX) Then IO.File.Delete(NfichierTempSHX)
        Dim csvSortie As New FileStream(NfichierTempSHP, FileMode.CreateNew, FileAccess.Write)
        Dim bw2 As New BinaryWriter(csvSortie)
        bw2.BaseStream.Seek(0, SeekOrigin.Begin)

        Dim csvSortie3 As New FileStream(NfichierTempSHX, FileMode.CreateNew, FileAccess.Write)
        Dim bw3 As New BinaryWriter(csvSortie3)
        bw3.BaseStream.Seek(0, SeekOrigin.Begin)

        '   declaration d'un tableau de byte pour lire l'entete du fichier 
        Dim buffer As Object = br.ReadBytes(24)
        br.ReadBytes(4)
        Dim buffer1 As Object = br.ReadBytes(72)
        Dim buffer2 As Object = br2.ReadBytes(24)
        br2.ReadBytes(4)
        Dim buffer3 As Object = br2.ReadBytes(72)

        Dim csvSortieDBF As Object
        Try
            ' Appends to the DBF that already holds the header. An encoding name that GetEncoding
            ' rejects falls back to Encoding.Default instead of failing.
            Select Case EncodageDBF
                Case "DEFAULT"
                    csvSortieDBF = New StreamWriter(NfichierSortieDbf, True, System.Text.Encoding.Default)
                Case Else
                    csvSortieDBF = New StreamWriter(NfichierSortieDbf, True, System.Text.Encoding.GetEncoding(EncodageDBF))
            End Select
        Catch
            csvSortieDBF = New StreamWriter(NfichierSortieDbf, True, System.Text.Encoding.Default)
        End Try

        ' NbCaracteresShp is the byte offset of the next record in the final .shp; it starts at
        ' 100 to leave room for the header.
        Dim TempBytes4Shx(3) As Byte
        Dim NbCaracteresShp As Long = 100
        Dim NumEnregistrementSHP As Long = 0
        Dim NombreEnregistrementsSortie As Long = 0
        Form3.ProgressBar1.Minimum = 0
        Form3.ProgressBar1.Maximum = NombreEnregistrementsDBF
        Form3.ProgressBar1.Show()
        Form3.Label11.Show()
        ' One .shx entry is read for each DBF record, so the index and the table are assumed to
        ' hold the same records in the same order.
        For i As Long = 1 To NombreEnregistrementsDBF
            Form3.ProgressBar1.Value = i
            Application.DoEvents()

            '   Lecture de l'index SHX
            Dim Offset2 As Object = br2.ReadBytes(4)
            ' Index offsets are big-endian counts of 16-bit words; doubling gives the byte
            ' position of the record in the .shp.
            Dim Offset As Long = LireBigEndian32(Offset2)
            Offset = Offset * 2

            Dim RecordLength2 As Object = br2.ReadBytes(4)
            Dim RecordLength2Int32 As Long = LireBigEndian32(RecordLength2)

            '   Lecture du SHP
            br.BaseStream.Seek(Offset, SeekOrigin.Begin)
            Dim NumeroEnregistrement As Object = br.ReadBytes(4)
            NumEnregistrementSHP = LireBigEndian32(NumeroEnregistrement)
            Dim RecordLength As Object = br.ReadBytes(4)
            Dim RecordLengthInt32 As Long = LireBigEndian32(RecordLength)

            ' A length mismatch between the index and the record header is reported but not fatal;
            ' the index length is the one used to read the content.
            If RecordLength2Int32 <> RecordLengthInt32 Then
                MsgBox(RechercheResource("T0068"), vbExclamation, "Eclats")
            End If

            ' Converts the content length from words to bytes; the value stays doubled for the
            ' writes below.
            RecordLength2Int32 = RecordLength2Int32 * 2
            Dim buffer6(RecordLength2Int32) As Byte
            buffer6 = br.ReadBytes(RecordLength2Int32)

            Dim LigneEnregDBF As String
            Dim buffer3Char As String = ""
            Dim BuffDBFvar As Byte()
            Dim BuffDBFoutput As Byte()
            '   --------------------------------

            If RetenirEnregistrement(TabVarExtraire, NombreVariablesAextraire, i) = True Then

                ' The leading blank is the dBase deletion flag, meaning the record is not deleted.
                LigneEnregDBF = " " 'pour laisser un blanc comme premier caractère dans le fichier dbf
                For k As Long = 1 To NombreDeVariablesDbf
                    ' boucle permettant de lire une ligne de varibles : variable par variable
                    'lecture d'une variable de la ligne courante et longueur correspondante
                    Dim LaVarTrimmed As String = Trim(TabDbf(k, i))
                    Try
                        Select Case EncodageDBF
                            Case "DEFAULT", ""
                                BuffDBFvar = Text.Encoding.Default.GetBytes(LaVarTrimmed)
                            Case Else
                                BuffDBFvar = Text.Encoding.GetEncoding(EncodageDBF).GetBytes(LaVarTrimmed)
                        End Select
                    Catch
                        BuffDBFvar = Text.Encoding.Default.GetBytes(LaVarTrimmed)
                    End Try

                    ' Length in encoded bytes, not characters, since DBF field widths are byte
                    ' counts.
                    Dim LongueurVariable As Long = UBound(BuffDBFvar) + 1

                    '   Complète par des espaces si nécessaire
                    ReDim BuffDBFoutput(LongueurVarDbf(k) - 1)
                    ' Values longer than the field are cut to LongueurVarDbf(k) bytes.
                    If LongueurVariable > LongueurVarDbf(k) Then
                        ReDim Preserve BuffDBFvar(LongueurVarDbf(k) - 1)
                        For nbytes As Long = 0 To UBound(BuffDBFvar)
                            BuffDBFoutput(nbytes) = BuffDBFvar(nbytes)
                        Next nbytes
                    Else
                        Select Case TypeVarDbf(k)
                            ' Numeric fields are right-aligned: width 5 and value 42 give three
                            ' spaces then 42. Other types are left-aligned, so the same value in a
                            ' character field gives 42 then three spaces.
                            Case "N"
                                Dim Decalage As Long = LongueurVarDbf(k) - LongueurVariable
                                For LoopDecalage = 0 To Decalage - 1
                                    BuffDBFoutput(LoopDecalage) = 32
                                Next LoopDecalage
                                For nbytes As Long = 0 To UBound(BuffDBFvar)
                                    BuffDBFoutput(Decalage + nbytes) = BuffDBFvar(nbytes)
                                Next nbytes
                            Case Else
                                For nbytes As Long = 0 To UBound(BuffDBFvar)
                                    BuffDBFoutput(nbytes) = BuffDBFvar(nbytes)
                                Next nbytes
                                For EspDroite As Long = UBound(BuffDBFvar) + 1 To UBound(BuffDBFoutput)
                                    BuffDBFoutput(EspDroite) = 32
                                Next EspDroite
                        End Select
                    End If

                    '   buffer3Char est la chaine ALPHA correspondant à la variable du fichier CSV d'entrée
                    Try
                        Select Case EncodageDBF
                            Case "DEFAULT", ""
                                buffer3Char = Text.Encoding.Default.GetString(BuffDBFoutput)
                            Case Else
                                buffer3Char = Text.Encoding.GetEncoding(EncodageDBF).GetString(BuffDBFoutput)
                        End Select
                    Catch
                        buffer3Char = Text.Encoding.Default.GetString(BuffDBFoutput)
                    End Try


                    ' --- Ecriture des variables extraites --- 
                    LigneEnregDBF = LigneEnregDBF & buffer3Char

                    '   FIN DE L'ECRITURE DES VARIABLES EXTRAITES  Stockage ligne variable dans le tableau de sortie  --- 
                Next k 'variables

                ' The record is written only when RetenirEnregistrement keeps it; skipped records
                ' leave no trace in any of the three outputs.
                csvSortieDBF.write(LigneEnregDBF)

                NombreEnregistrementsSortie += 1
                NumEnregistrementSHP += 1

                ' Kept records are renumbered 1, 2, 3 in the new .shp. The byte arrays are reused:
                ' LireBigEndian32 reversed them in place, but EcrireBigEndian32 overwrites all
                ' four bytes before they are written.
                EcrireBigEndian32(NombreEnregistrementsSortie, NumeroEnregistrement)
                bw2.Write(NumeroEnregistrement)
                EcrireBigEndian32(RecordLengthInt32, RecordLength)
                bw2.Write(RecordLength)
                bw2.Write(buffer6)


                '   Ecriture SHX
                EcrireBigEndian32(NbCaracteresShp / 2, TempBytes4Shx)
                bw3.Write(TempBytes4Shx)
                EcrireBigEndian32(RecordLength2Int32 / 2, TempBytes4Shx)
                bw3.Write(TempBytes4Shx)

                ' Advances past the 8-byte record header and the content just written.
                NbCaracteresShp = NbCaracteresShp + RecordLength2Int32 + 8
            End If

            BuffDBFvar = Nothing
            BuffDBFoutput = Nothing
        Next i 'enregistrement

        ' Character 26 is the dBase end-of-file marker, written after the last record.
        csvSortieDBF.Write(Chr(26))
        csvSortieDBF.close()

        br.Close()
        csvEntree.Close()
        bw2.Close()
        csvSortie.Close()
        br2.Close()
        csvEntree2.Close()
        bw3.Close()
        csvSortie3.Close()

        Form3.ProgressBar1.Value = Form3.ProgressBar1.Maximum
        Application.DoEvents()
        Form3.ProgressBar1.Hide()

        Application.DoEvents()

        '   -----------------------------
        '   - Fichier SHP
        '   -----------------------------

        csvEntree = New FileStream(NfichierTempSHP, FileMode.Open, FileAccess.Read)
        br = New BinaryReader(csvEntree)
        br.BaseStream.Seek(0, SeekOrigin.Begin)

        csvSortie = New FileStream(NfichierSortieShp, FileMode.CreateNew, FileAccess.Write)
        bw2 = New BinaryWriter(csvSortie)
        bw2.BaseStream.Seek(0, SeekOrigin.Begin)
        ' Final .shp: the original first 24 header bytes, the new length, the original remaining
        ' 72 bytes (shape type and bounding box left unchanged), then the records from the
        ' temporary file.
        bw2.Write(buffer)

        Dim longueurFichier As Long = New FileInfo(NfichierTempSHP).Length
        Dim longueurFichierArray(3) As Byte
        ' The header length counts 16-bit words including the 100-byte header: 1000 bytes of
        ' records give (1000 + 100) / 2 = 550.
        EcrireBigEndian32((longueurFichier + 100) / 2, longueurFichierArray)
        bw2.Write(longueurFichierArray)
        bw2.Write(buffer1)
        buffer = br.ReadBytes(longueurFichier)
        bw2.Write(buffer)

        br.Close()
        csvEntree.Close()
        bw2.Close()
        csvSortie.Close()
        IO.File.Delete(NfichierTempSHP)

        '   -----------------------------
        '   - Fichier SHX
        '   -----------------------------

        csvEntree2 = New FileStream(NfichierTempSHX, FileMode.Open, FileAccess.Read)
        br2 = New BinaryReader(csvEntree2)
        br2.BaseStream.Seek(0, SeekOrigin.Begin)

        csvSortie3 = New FileStream(NfichierSortieShx, FileMode.CreateNew, FileAccess.Write)
        bw3 = New BinaryWriter(csvSortie3)
        bw3.BaseStream.Seek(0, SeekOrigin.Begin)
        bw3.Write(buffer2)

        longueurFichier = New FileInfo(NfichierTempSHX).Length
        ' Same rule for the index: three kept records make 24 bytes, so (24 + 100) / 2 = 62 words.
        EcrireBigEndian32((longueurFichier + 100) / 2, longueurFichierArray)
        bw3.Write(longueurFichierArray)
        bw3.Write(buffer3)
        buffer = br2.ReadBytes(longueurFichier)
        bw3.Write(buffer)

        br2.Close()
        csvEntree2.Close()
        bw3.Close()
        csvSortie3.Close()
        IO.File.Delete(NfichierTempSHX)

        '   -----------------------------
        '   - Modifier le nombre de records dans header dbf
        '   -----------------------------

        Dim csvSortie4 As FileStream
        Dim bw4 As BinaryWriter

        csvSortie4 = New FileStream(NfichierSortieDbf, FileMode.Open, FileAccess.Write)
        bw4 = New BinaryWriter(csvSortie4)
        ' The dBase record count sits at bytes 4 to 7 as a little-endian 32-bit integer, which
        ' BinaryWriter writes for an Integer.
        bw4.BaseStream.Seek(4, SeekOrigin.Begin)

        Dim NombreEnregistrementsDBFout As Integer = NombreEnregistrementsSortie
        bw4.Write(NombreEnregistrementsDBFout)

        csvSortie4.Close()
        csvSortie4.Dispose()
        bw4.Close()

        Form3.Label11.Hide()

        '   -----------------------------
        '   - Fichier PROJECTION
        '   -----------------------------

        If YaMulti = False Then
            Dim YaFichierPrj As Object = New FileInfo(NomFichierPrj).Exists
            Dim NfichierSortiePrj As String = ""
            If YaFichierPrj = True Then
                NfichierSortiePrj = RepertoireDestination & NomCourtFichierEntree & RechercheResource("T0066") & ".prj"
                FileIO.FileSystem.CopyFile(NomFichierPrj, NfichierSortiePrj, True)
            End If
        End If

        '   -----------------------------
        '   - Fichier CODE PAGE
        '   -----------------------------
        Dim csvSortieCPG As New StreamWriter(NfichierSortieCPG)

        ' An empty or DEFAULT encoding is replaced in the shared EncodageDBF by the default
        ' encoding's name, so later calls take the GetEncoding branch with that name.
        Select Case EncodageDBF
            Case "", "DEFAULT"
                EncodageDBF = System.Text.Encoding.Default.BodyName
        End Select
        csvSortieCPG.Write(EncodageDBF)
        csvSortieCPG.Close()

    End Sub 'ExtraireSHP_DBF

    ''' <summary>
    ''' Reverses the 4-byte array in place, then reads it with BitConverter, so bytes 00 00 00 32
    ''' become 32 00 00 00 and give 50 on a little-endian machine. The caller's array is left
    ''' reversed.
    ''' </summary>
    Private Function LireBigEndian32(ChaineBytes() As Byte) As Long

        Array.Reverse(ChaineBytes)
        '   BitConverter.cs : in low-endian order with lowest order bytes first and highest order bytes last.
        Return BitConverter.ToInt32(ChaineBytes, 0)

    End Function

    ''' <summary>
    ''' Writes Valeur as four big-endian bytes into ChaineBytes through an 8-digit hex string: 50
    ''' gives 32, padded to 00000032, then bytes 00 00 00 32. It expects an array of at least four
    ''' bytes and a value that fits in eight hex digits.
    ''' </summary>
    Public Sub EcrireBigEndian32(Valeur As Long, ByRef ChaineBytes() As Byte)

        Dim HexValue As String = Hex(Valeur)
        Dim LongueurHex As Long = Len(HexValue)
        For LoopCompleter = 1 To 8 - LongueurHex
            HexValue = "0" & HexValue
        Next LoopCompleter
        '  INVERSION POUR FORMAT BIG ENDIAN
        Dim ByteValue As Long

        ByteValue = Convert.ToInt32(Mid(HexValue, 1, 2), 16)
        ChaineBytes(0) = ByteValue

        ByteValue = Convert.ToInt32(Mid(HexValue, 3, 2), 16)
        ChaineBytes(1) = ByteValue

        ByteValue = Convert.ToInt32(Mid(HexValue, 5, 2), 16)
        ChaineBytes(2) = ByteValue

        ByteValue = Convert.ToInt32(Mid(HexValue, 7, 2), 16)
        ChaineBytes(3) = ByteValue

    End Sub 'EcrireBigEndian32

    ''' <summary>
    ''' Keeps a record when its value in the column selected in ListBox1, trimmed and upper-cased,
    ''' equals any ticked item treated the same way, so the case of the letters never affects the
    ''' match.
    ''' </summary>
    Private Function RetenirEnregistrement(TabModal() As String, NombreModal As Long, kEnregistrement As Long) As Boolean

        RetenirEnregistrement = False
        Dim kVariable As Long = Form3.ListBox1.SelectedIndex
        ' An empty value is listed, and so ticked, as X.
        Dim Valeur As String = UCase(Trim(TabDbf(kVariable, kEnregistrement)))
        If Valeur = "" Then Valeur = "X"
        For kModal = 1 To NombreModal
            If Valeur = UCase(Trim(TabModal(kModal))) Then
                RetenirEnregistrement = True
                Exit For
            End If
        Next kModal

    End Function 'RetenirEnregistrement

    ''' <summary>
    ''' Opens the code-list dialog and returns the chosen path through the ByRef argument, or an
    ''' empty string when the dialog is not confirmed.
    ''' </summary>
    Public Sub OuvrirFichierListeCodes(ByRef NomFichierListeCode As String)

        Dim FiltreFichier As String = RechercheResource("T0077")
        Dim Titre As String = RechercheResource("T0078")
        ' The recode workflow shows its own dialog title.
        If RecoderSHP = True Then Titre = RechercheResource("T0109")

        NomFichierListeCode = ""

        Dim OpenFileDialogCodes As New OpenFileDialog
        With OpenFileDialogCodes
            .FileName = ""
            .Filter = FiltreFichier
            .Title = Titre
        End With
        If OpenFileDialogCodes.ShowDialog = vbOK Then
            NomFichierListeCode = OpenFileDialogCodes.FileName
        End If

    End Sub 'OuvrirFichierListeCodes

    ''' <summary>
    ''' Turns a cover name into a folder and file name: space, apostrophe and tab become
    ''' underscores, characters that Windows forbids in file names are dropped, accented Latin
    ''' letters lose their accent, and ASCII letters, digits and underscores are kept. Anything else
    ''' is dropped, so Zone d'été becomes Zone_d_ete.
    ''' </summary>
    Private Function NomFichierVerifie(NomFichier As String) As String

        '   Les noms de fichier : caractères alphanumériques, pas d'accent, pas de caractères spéciaux, pas d'espaces
        Dim FichierRetenu As String = ""
        For k As Long = 1 To Len(NomFichier)
            Dim LettreCourante As String = Mid(NomFichier, k, 1)
            Select Case LettreCourante
                Case " ", "'", vbTab
                    LettreCourante = "_"
                Case """", "/", "\", "*", "?", "<", ">", "|", ":"
                    LettreCourante = ""
                Case "À", "Á", "Â", "Ã", "Ä", "Å", "Æ"
                    LettreCourante = "A"
                Case "Ç"
                    LettreCourante = "C"
                Case "È", "É", "Ê", "Ë"
                    LettreCourante = "E"
                Case "Ì", "Í", "Î", "Ï"
                    LettreCourante = "I"
                Case "Ñ"
                    LettreCourante = "N"
                Case "Ò", "Ó", "Ô", "Õ", "Ö", "Ø"
                    LettreCourante = "O"
                Case "Ù", "Ú", "Û", "Ü"
                    LettreCourante = "U"
                Case "à", "á", "â", "ã", "ä", "å", "æ"
                    LettreCourante = "a"
                Case "ç"
                    LettreCourante = "c"
                Case "è", "é", "ê", "ë"
                    LettreCourante = "e"
                Case "ì", "í", "î", "ï"
                    LettreCourante = "i"
                Case "ñ"
                    LettreCourante = "n"
                Case "ð", "ò", "ó", "ô", "õ", "ö", "ø"
                    LettreCourante = "o"
                Case "ù", "ú", "û", "ü"
                    LettreCourante = "u"
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                    LettreCourante = LettreCourante
                Case "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"
                    LettreCourante = LettreCourante
                Case "a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", "q", "r", "s", "t", "u", "v", "w", "x", "y", "z"
                    LettreCourante = LettreCourante
                Case "_"
                    LettreCourante = "_"

                Case Else
                    LettreCourante = ""
            End Select
            FichierRetenu = FichierRetenu & LettreCourante
        Next k
        ' A single Replace pass halves runs of underscores without always reducing them to one:
        ' three underscores give two.
        FichierRetenu = FichierRetenu.Replace("__", "_")

        ' A name with no usable character falls back to the resource T0080 text.
        If Len(FichierRetenu) = 0 Then FichierRetenu = RechercheResource("T0080")
        If Len(FichierRetenu) > 255 Then FichierRetenu = Mid(FichierRetenu, 1, 255)

        Return FichierRetenu

    End Function 'NomFichierVerifie

    ''' <summary>
    ''' Loads the translation lines from Sprache.spr into ResourceTraduction, ready for
    ''' RechercheResource, and fixes the language suffix to _A.
    ''' </summary>
    Public Sub LireTraduction()

        ' Sprache.spr is read from the folder of the running assembly, whose path must contain
        ' Eclats.exe for this to work.
        Dim CheminTraduction As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim PositionNomExe = InStr(1, CheminTraduction, "Eclats.exe")
        CheminTraduction = Mid(CheminTraduction, 1, PositionNomExe - 1) & "Sprache.spr"

        '   SpracheREAD
        Dim LecteurSprache = New StreamReader(CheminTraduction, Text.Encoding.Default)
        nRessource = 0
        Dim LigneRessource As String
        Do
            LigneRessource = LecteurSprache.ReadLine
            Dim Car1 As String = ""
            If Len(LigneRessource) > 0 Then Car1 = Mid(LigneRessource, 1, 1)
            ' Lines starting with an asterisk are skipped.
            If Car1 <> "*" Then
                nRessource = nRessource + 1
                ResourceTraduction(nRessource) = LigneRessource
            End If
        Loop Until LigneRessource = Nothing
        ' The line that ended the loop was stored too, so the count drops by one and the array is
        ' trimmed to the kept lines.
        nRessource = nRessource - 1
        ReDim Preserve ResourceTraduction(nRessource)
        LecteurSprache.Close()
        LangueShort = "_A"

    End Sub 'LireTraduction

    ''' <summary>
    ''' Returns the text after the first tab on the first translation line that starts with the key
    ''' plus LangueShort, for example T0059_A.
    ''' </summary>
    Public Function RechercheResource(NomResource As String) As String

        RechercheResource = ""
        Dim ResourceDemand As String = ""
        ' Before LireTraduction has loaded anything, every lookup quietly returns an empty string.
        If nRessource <> 0 Then
            Dim ValeurRecherchee As String = NomResource & LangueShort
            Dim Rang As Long
            For k As Long = 1 To nRessource
                If InStr(1, ResourceTraduction(k), ValeurRecherchee) = 1 Then
                    ResourceDemand = ResourceTraduction(k)
                    ' With no tab on the line, InStr gives 0, so Rang is 1 and the whole line is
                    ' returned.
                    Rang = InStr(1, ResourceDemand, vbTab) + 1
                    ResourceDemand = Mid(ResourceDemand, Rang)
                    RechercheResource = ResourceDemand
                    Exit Function
                End If
            Next k
            If ResourceDemand = "" Then
                ' A missing key asks OK or Cancel; Cancel ends the whole application with End.
                If MsgBox(RechercheResource("T0081") & NomResource,
                          vbOKCancel, RechercheResource("T0082")) = vbCancel Then End
            End If
        End If

    End Function 'RechercheResource

    ''' <summary>
    ''' Reads the saved language from the first line of ChoixLangue.ttt; any failure, such as a
    ''' missing file, yields Français.
    ''' </summary>
    Public Function LireLangue() As String

        LireLangue = ""
        Dim LecteurChoixLangue As StreamReader
        Try
            LecteurChoixLangue = New StreamReader(CheminMesDocumentsRennodex & "ChoixLangue.ttt", Text.Encoding.Default)
            LireLangue = LecteurChoixLangue.ReadLine
            LecteurChoixLangue.Close()
        Catch
            LireLangue = "Français"
        End Try

    End Function 'LireLangue

    ''' <summary>
    ''' Saves the language name as the single line of ChoixLangue.ttt; write errors are swallowed.
    ''' </summary>
    Public Sub EcrireLangue(Langue As String)

        Dim NomFichierChoixLangue As String = "ChoixLangue.ttt"
        Dim csvSortieWRITE As Object
        Try
            csvSortieWRITE = New StreamWriter(CheminMesDocumentsRennodex & NomFichierChoixLangue, False, Text.Encoding.Default)
            csvSortieWRITE.writeline(Langue)
            csvSortieWRITE.close()
        Catch
            Langue = "Français"
        End Try

    End Sub 'EcrireLangue

    ''' <summary>
    ''' Reads one character so the StreamReader has checked for a byte-order mark; without one it
    ''' reports its default, UTF-8.
    ''' </summary>
    Private Function GetFileEncoding(filePath As String) As Text.Encoding

        Using stream = New StreamReader(filePath, True)

            ' lire le premier octet afin que CurrentEncoding soit peuplé
            ' https://msdn.microsoft.com/en-us/library/system.io.streamreader.currentencoding(v=vs.110).aspx
            stream.Read()

            Return stream.CurrentEncoding

        End Using

    End Function

    ''' <summary>
    ''' Reads a code list and ticks the matching items in CheckedListBox1. A plain list only ticks
    ''' the items and copies the .prj, then returns. A list whose file name starts with MULTI holds
    ''' cover-name and code pairs, and ExtraireSHP_DBF runs once per cover, each into its own
    ''' folder, with only that cover's codes ticked.
    ''' </summary>
    Public Sub SelectionCodesDansListe()

        '   Déclaration des variables
        Dim Nfichiers As Long
        Dim NumDebutMulti As Long
        Dim NumFinMulti As Long
        Dim NumDebutSuivant As Long
        Dim KLigne As Long

        '   Début des calculs
        Dim Saisie As Boolean = True  'variable booléenne 
        NomFichierListeCode = ""
        OuvrirFichierListeCodes(NomFichierListeCode)
        If NomFichierListeCode = "" Then
            MsgBox(RechercheResource("T0079") & vbNewLine & vbNewLine & RechercheResource("T0239"), vbCritical, "Eclats")
            Exit Sub
        End If

        '   Vérif si fichier Multi couverture
        Dim NomCsv As String = Path.GetFileName(NomFichierListeCode)
        ' Multi mode is chosen only when the file name itself begins with MULTI, in capitals.
        If InStr(1, NomCsv, "MULTI") = 1 Then
            Form3.Panel1.Hide()
            Application.DoEvents()
            YaMulti = True
        Else
            YaMulti = False
        End If

        '   Lecture du fichier codes
        Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance) '<------ IMPORTANT
        ' Windows-1251 is used only if encoding detection throws; otherwise the detected or
        ' default UTF-8 encoding is used.
        Dim encoding As Text.Encoding = System.Text.Encoding.GetEncoding("Windows-1251")
        Try
            encoding = GetFileEncoding(NomFichierListeCode)
        Catch ex As Exception
        End Try

        '   Lecture des codes dans le fichier texte
        ' Ouvre un fichier texte.
        Dim fs As IO.FileStream
        fs = System.IO.File.OpenRead(NomFichierListeCode)
        Dim reader As New System.IO.StreamReader(fs, encoding)
        Dim LigneDOS As String
        Dim PosTab As Long
        nLignesCodes = 0
        Dim LigneCode() As String = New String(0) {}
        ' Lines go into indexes 1 to nLignesCodes, slot 0 holding an empty string; at least one
        ' line is read, even from an empty file.
        Do
            nLignesCodes = nLignesCodes + 1
            ReDim Preserve LigneCode(nLignesCodes)
            LigneCode(nLignesCodes) = reader.ReadLine()
        Loop While Not reader.EndOfStream
        ' ferme les fichiers
        reader.Close()
        reader.Dispose()
        fs.Close()
        fs.Dispose()

        ' Sorting, reversing and shifting down by one leaves the lines in descending order in 1 to
        ' n and drops the empty slot. Lines b, a, c give c, b, a. Equal cover names thus sit next
        ' to each other, which the grouping below depends on.
        Array.Sort(LigneCode)
        Array.Reverse(LigneCode)
        For kLigne = nLignesCodes To 1 Step -1
            LigneCode(kLigne) = LigneCode(kLigne - 1)
        Next kLigne

        ReDim Preserve ListeCodes(nLignesCodes)
        ReDim Preserve ListeMulti(nLignesCodes)

        For KligneDOS As Long = 1 To nLignesCodes
            LigneDOS = LigneCode(KligneDOS)

            ' Saisie is always True, so Case Saisie is the multi-mode branch and Case Else is
            ' never reached.
            Select Case YaMulti
                Case False
                    ' Tab trim to kill extra chars
                    LigneDOS = Trim(LigneDOS)
                    ListeCodes(KligneDOS) = LigneDOS
                    Continue For
                Case Saisie
                    '   Pas de cahneg
                Case Else
                    Continue For
            End Select

            Dim ChaineAvant As String = ""
            ' A multi line must hold a tab with text after it; the cover name comes before the
            ' first tab and the trimmed code after it.
            PosTab = InStr(1, LigneDOS, vbTab)
            If PosTab = 0 Or PosTab = Len(LigneDOS) Then
                Dim MessageErreurLigne As String = RechercheResource("T0069") & vbNewLine & vbNewLine &
                    RechercheResource("T0070") & Str(nLignesCodes) & " du fichier de codes de sélection MULTI  !"
                MsgBox(MessageErreurLigne, vbCritical, "Eclats")
                Exit Sub
            Else
                ChaineAvant = Mid(LigneDOS, 1, PosTab - 1)
            End If

            Dim ChaineApres As String = ""
            Dim Pos2Tab As Long = PosTab + 1
            If Pos2Tab <= Len(LigneDOS) Then
                ChaineApres = Mid(LigneDOS, Pos2Tab)
                ChaineApres = Trim(ChaineApres)
            End If
            ListeCodes(KligneDOS) = ChaineApres
            ListeMulti(KligneDOS) = ChaineAvant

        Next KligneDOS


        '   Comptage des enregistrements de couverture de sélection
        NbElementsListeMulti = 1
        For k = 2 To nLignesCodes
            If ListeMulti(k) <> ListeMulti(k - 1) Then
                NbElementsListeMulti = NbElementsListeMulti + 1
            End If
        Next k

        Select Case YaMulti
            ' Plain list: items are ticked on an exact, case-sensitive match with a code, and
            ' nothing is extracted here.
            Case False
                Dim Ncodes As Long = 0
                For kMod As Long = 0 To Form3.CheckedListBox1.Items.Count - 1
                    Dim VariModal As String = Form3.CheckedListBox1.Items(kMod)
                    For kCodes As Long = 1 To nLignesCodes
                        If VariModal = ListeCodes(kCodes) Then
                            Form3.CheckedListBox1.SetItemChecked(kMod, True)
                            Ncodes = Ncodes + 1
                            Exit For
                        End If
                    Next kCodes
                Next kMod
                ' With no match the method returns silently, without copying the .prj or showing
                ' the final message.
                If Ncodes <= 0 Then Exit Sub
                Dim YaFichierPrj As Object = New FileInfo(NomFichierPrj).Exists
                Dim NfichierSortiePrj As String = ""
                If YaFichierPrj = True Then
                    NfichierSortiePrj = RepertoireDestination & NomCourtFichierEntree & RechercheResource("T0066") & ".prj"
                    FileIO.FileSystem.CopyFile(NomFichierPrj, NfichierSortiePrj, True)
                End If
                Exit Sub

            ' Multi mode: one pass of the loop below per cover group.
            Case Saisie
                Nfichiers = 0
                '   Affichage de la barre de progression
                Form3.Label16.Text = RechercheResource("T0071") & Str(NbElementsListeMulti)
                Form3.Label17.Text = ""
                Form3.Label18.Text = ""
                Form3.Panel1.Hide()
                Application.DoEvents()
                Form3.GroupBox2.Left = 65
                Form3.GroupBox2.Top = 175
                Form3.GroupBox2.Show()
                Form3.Label8.Text = Path.GetFileNameWithoutExtension(NomFichierShp)
                Application.DoEvents()
                Form3.ProgressBar2.Maximum = NbElementsListeMulti
                Application.DoEvents()

                NumDebutMulti = 1
                KLigne = 0
                Do
                    Dim NomCouv As String = ListeMulti(NumDebutMulti)
                    NumFinMulti = 0
                    ' Finds the last line of the current group and the first line of the next.
                    ' Covers B, A, A give the group 1 to 1, then the group 2 to 3.
                    For NumFin = NumDebutMulti To nLignesCodes
                        If ListeMulti(NumFin) <> NomCouv Then NumFinMulti = NumFin - 1
                        If NumFin = nLignesCodes And NumFinMulti = 0 Then NumFinMulti = NumFin
                        NumDebutSuivant = NumFin
                        If NumFinMulti > 0 Then Exit For
                    Next NumFin

                    KLigne = KLigne + 1
                    ' The loop ends here: once every group is done, KLigne passes the group count
                    ' and Exit Select leaves both the loop and the Select.
                    If KLigne > NbElementsListeMulti Then Exit Select
                    Form3.ProgressBar2.Value = KLigne
                    Application.DoEvents()
                    Threading.Thread.Sleep(250)
                    Form3.Label17.Text = RechercheResource("T0072") & Str(KLigne)
                    Application.DoEvents()

                    ' Only the codes of the current group are matched, so each cover gets its own
                    ' ticked items.
                    Dim Ncodes As Long = 0
                    For kMod As Long = 0 To Form3.CheckedListBox1.Items.Count - 1
                        Dim VariModal As String = Form3.CheckedListBox1.Items(kMod)
                        For kCodes As Long = NumDebutMulti To NumFinMulti
                            If VariModal = ListeCodes(kCodes) Then
                                Form3.CheckedListBox1.SetItemChecked(kMod, True)
                                Ncodes = Ncodes + 1
                                Exit For
                            End If
                        Next kCodes
                    Next kMod

                    If Form3.CheckedListBox1.CheckedItems.Count > 0 Then

                        RepertoireOrigine = Path.GetDirectoryName(FichierSHP)
                        NomFichierOrigine = Path.GetFileNameWithoutExtension(FichierSHP)
                        RepertoireDestination = RepertoireOrigine & RechercheResource("T0059")
                        ' The single-mode output folder is removed first, and the loop waits until
                        ' the deletion is visible on disk.
                        If IO.Directory.Exists(RepertoireDestination) Then
                            IO.Directory.Delete(RepertoireDestination, True)
                            Do Until IO.Directory.Exists(RepertoireDestination) = False
                                Threading.Thread.Sleep(100)
                            Loop
                        End If

                        NomCouverture = ListeMulti(NumDebutMulti)
                        Dim NomRepCouverture As String = "\" & NomFichierVerifie(NomCouverture) & "\"
                        RepertoireDestination = RepertoireOrigine & NomRepCouverture
                        If IO.Directory.Exists(RepertoireDestination) Then
                            ' A CheckState of 1 (checked) wipes an existing cover folder;
                            ' unchecked, the folder is reused and ExtraireSHP_DBF replaces
                            ' same-named outputs.
                            If Form3.CheckBox1.CheckState = 1 Then
                                IO.Directory.Delete(RepertoireDestination, True)
                                Do Until IO.Directory.Exists(RepertoireDestination) = False
                                    Threading.Thread.Sleep(100)
                                Loop
                                IO.Directory.CreateDirectory(RepertoireDestination)
                            End If
                        Else
                            IO.Directory.CreateDirectory(RepertoireDestination)
                            Do Until IO.Directory.Exists(RepertoireDestination) = True
                                Threading.Thread.Sleep(100)
                            Loop
                        End If

                        Form3.Label18.Text = NomCouverture
                        Application.DoEvents()

                        ' The cover name is joined to the source base name, so outputs are named
                        ' Cover_Source, cleaned and cut to 30 characters.
                        ExtraireSHP_DBF(NomFichierDbf, NomFichierShp, NomFichierShx, RepertoireDestination, NomCouverture & "_" & Path.GetFileNameWithoutExtension(NomFichierShx))

                        Dim YaFichierPrj As Object = New FileInfo(NomFichierPrj).Exists
                        Dim NfichierSortiePrj As String = ""
                        If YaFichierPrj = True Then
                            ' Uses the NomCouvertureACreer set by the extraction just above, so
                            ' the .prj matches the other outputs' names.
                            NfichierSortiePrj = RepertoireDestination & Mid(NomCouvertureACreer, 1, 30) & ".prj"
                            FileIO.FileSystem.CopyFile(NomFichierPrj, NfichierSortiePrj, True)
                        End If
                        Nfichiers = Nfichiers + 1
                    End If
                    Threading.Thread.Sleep(2000)
                    Application.DoEvents()

                    If NumFinMulti > nLignesCodes Then Exit Do
                    NumDebutMulti = NumDebutSuivant
                    ' All ticks are cleared so the next cover starts from an empty selection.
                    For kCodesChecked As Long = 0 To Form3.CheckedListBox1.Items.Count - 1
                        Form3.CheckedListBox1.SetItemChecked(kCodesChecked, False)
                    Next kCodesChecked
                Loop

                Form3.Hide()

        End Select

        Form3.GroupBox2.Hide()

        ' Only multi mode reaches this summary; it reports the origin folder and the number of
        ' covers written.
        Dim MessageFin As String = RechercheResource("T0073") & vbNewLine & vbNewLine
        MessageFin = MessageFin & RechercheResource("T0074") & vbNewLine & RepertoireOrigine & vbNewLine & vbNewLine
        MessageFin = MessageFin & RechercheResource("T0075") & Str(Nfichiers) & vbNewLine & vbNewLine
        MessageFin = MessageFin & RechercheResource("T0076")
        MsgBox(MessageFin, vbInformation, "Eclats")
        DejaLuDBF = False
        Form3.Hide()
        Form0.Show()
        Application.DoEvents()

    End Sub 'SelectionCodesDansListe

    ''' <summary>
    ''' Recode entry point: asks for a shapefile, wipes and recreates the T0104 output folder, loads
    ''' the code table, then for each shapefile in the folder waits for the user's column choices
    ''' and calls RecoderDBF.
    ''' </summary>
    Public Sub OuvrirFichierSHP_RECODER()

        '   Début des calculs
        Form3.Button11.Hide()
        Form3.Panel3.Hide()
        Form3.Label2.Text = RechercheResource("T0107")
        Form3.Label3.Text = RechercheResource("T0108")
        Form3.Label2.Show()
        Form3.Label3.Show()
        FichierSHP = NommerFichierImporter()
        If FichierSHP = "" Then
            Form3.Hide()
            Form3.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()
            Exit Sub
        End If

        Dim RepertoireFichier As String = Path.GetDirectoryName(FichierSHP)
        Dim FichiersRepertoire As Object = New IO.DirectoryInfo(RepertoireFichier).GetFiles
        RepertoireOrigine = Path.GetDirectoryName(FichierSHP)
        NomFichierOrigine = Path.GetFileNameWithoutExtension(FichierSHP)
        ' The output folder is deleted recursively and recreated, so earlier recode results in it
        ' are lost.
        RepertoireDestination = RepertoireOrigine & RechercheResource("T0104")
        If IO.Directory.Exists(RepertoireDestination) Then
            IO.Directory.Delete(RepertoireDestination, True)
            Do Until IO.Directory.Exists(RepertoireDestination) = False
                Threading.Thread.Sleep(5)
            Loop
        End If
        IO.Directory.CreateDirectory(RepertoireDestination)

        Form3.ListBox2.Items.Clear()
        Application.DoEvents()

        '   Lecture du fichier dbf d'origine et creation du fichier dbf corrige
        LireRECODE()
        If NomFichierListeCode = "" Then
            Form3.Hide()
            Form3.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()
            Exit Sub
        End If

        ' Unlike selection, every .shp in the folder is processed in turn, not only the chosen
        ' one.
        For Each File As Object In FichiersRepertoire
            Form3.ListBox1.Items.Clear()
            Application.DoEvents()

            '  Vérifier que le shape est accessible
            Dim ExtensionFichier As String = UCase(Path.GetExtension(File.name))
            If ExtensionFichier = ".SHP" Then
                Dim Filename As String = File.Name
                ' The base name ends at the first .SHP found in the upper-cased name.
                Dim LongueurNomFichier As Long = (InStr(1, UCase(Filename), ExtensionFichier)) - 1
                NomCourtFichierEntree = Mid(Filename, 1, LongueurNomFichier)
                NomFichierShp = RepertoireFichier & "\" & NomCourtFichierEntree & ".shp"
                NomFichierDbf = RepertoireFichier & "\" & NomCourtFichierEntree & ".dbf"
                NomFichierShx = RepertoireFichier & "\" & NomCourtFichierEntree & ".shx"
                NomFichierPrj = RepertoireFichier & "\" & NomCourtFichierEntree & ".prj"

                Dim NomFichierCpg As String = RepertoireFichier & "\" & NomCourtFichierEntree & ".cpg"
                LireCPG(NomFichierCpg, EncodageDBF)

                If IO.File.Exists(NomFichierDbf) = False Then
                    MsgBox((RechercheResource("T0060") & vbNewLine &
                            NomFichierDbf & vbNewLine &
                            RechercheResource("T0061") & vbNewLine &
                            NomFichierShp & vbNewLine &
                            RechercheResource("T0062") & vbNewLine &
                            RepertoireFichier & " .") & vbNewLine & vbNewLine &
                           RechercheResource("T0063"), MsgBoxStyle.Critical, "Eclats")
                    Form3.Hide()
                    Form3.Dispose()
                    Application.DoEvents()
                    Form0.Show()
                    Application.DoEvents()
                    Exit Sub
                End If 'Existence DBF

                '   Lecture des autres fichiers : CPG et DBF
                LireCPG(NomFichierCpg, EncodageDBF)
                LireDBF(NomFichierDbf, EncodageDBF)

                Form3.Label10.Hide()
                Form3.Panel1.Visible = True
                Form3.Button1.Show()
                Form3.CheckedListBox1.Hide()

                Form3.Label2.Show()
                Form3.ListBox2.Show()
                Form3.ListBox1.Show()

                ControleBoutonQuitter = 0

                ' Same busy wait as in selection: DoEvents until a Form3 handler sets
                ' ControleBoutonQuitter.
                Do While ControleBoutonQuitter = 0
                    Application.DoEvents()
                Loop
                ' 2 : Form3's Button2 goes back to the menu; Form0 closes Form3.
                If ControleBoutonQuitter = 2 Then Exit Sub

                ' Runs with the column chosen in ListBox1 and the target column chosen in
                ' ListBox2.
                RecoderDBF(NomFichierDbf, RepertoireDestination, RepertoireFichier)
                ControleBoutonQuitter = 0
            End If 'extension SHP

        Next 'Fichiers du répertoire

        Form3.Hide()
        Form3.Dispose()
        Application.DoEvents()
        Form0.Show()
        Application.DoEvents()

        Exit Sub

    End Sub 'OuvrirFichierSHP

    ''' <summary>
    ''' Loads the tab-separated recode table. The first line gives the column names shown in
    ''' ListBox2; later lines fill CodesRecodage(column, line), both counted from 1.
    ''' </summary>
    Private Sub LireRECODE()

        '   Creation du tableau des codes pour recodage
        Dim nCodesColonne As Long = 1
        ReDim CodesRecodage(1, nCodesColonne)

        '   Ouverture du fichier des codes : NomFichierListeCode
        Form3.ListBox1.Items.Clear()
        Form3.ListBox2.Items.Clear()
        OuvrirFichierListeCodes(NomFichierListeCode)
        If NomFichierListeCode = "" Then
            MsgBox(RechercheResource("T0112") & vbNewLine & vbNewLine & RechercheResource("T0239"), vbCritical, "Eclats")
            Exit Sub
        End If
        Dim fs1 As New System.IO.StreamReader(NomFichierListeCode, System.Text.Encoding.Default)
        ' Starting at -1 makes the header line number 0 and the first data line number 1.
        nLignesRecode = -1
        Dim BuffRecod As String
        Dim nColonnesRecode As Long
        Do
            BuffRecod = fs1.ReadLine()
            nLignesRecode = nLignesRecode + 1
            ' As an empty string equals Nothing, a blank line ends the table just like the end of
            ' the file.
            If BuffRecod = Nothing Then Exit Do
            Dim tabsplit() As String = BuffRecod.Split({vbTab}, StringSplitOptions.None)
            nColonnesRecode = UBound(tabsplit) + 1
            '   Creation du tableau des codes pour recodage
            If nLignesRecode = 0 Then
                ReDim CodesRecodage(nColonnesRecode, 1)
                For kColonne = 1 To nColonnesRecode
                    ' An empty header is shown as X in ListBox2.
                    If tabsplit(kColonne - 1) = "" Then tabsplit(kColonne - 1) = "X"
                    Form3.ListBox2.Items.Add(tabsplit(kColonne - 1))
                Next kColonne
                Form3.ListBox2.Show()
                Application.DoEvents()
            Else
                ' Rows are added ten at a time. ReDim Preserve can only change the last dimension,
                ' so each line is expected to have as many columns as the header.
                If nCodesColonne < nLignesRecode Then
                    nCodesColonne = nCodesColonne + 10
                    ReDim Preserve CodesRecodage(nColonnesRecode, nCodesColonne)
                End If
                For kColonne = 1 To nColonnesRecode
                    CodesRecodage(kColonne, nLignesRecode) = tabsplit(kColonne - 1)
                Next kColonne
            End If
        Loop Until BuffRecod = Nothing
        ' The final size keeps one more row than there are data lines, left empty by the last
        ' pass, so nLignesRecode is the data line count plus 1.
        ReDim Preserve CodesRecodage(nColonnesRecode, nLignesRecode)
        fs1.Close()

    End Sub 'LireRECODE

    ''' <summary>
    ''' Writes a copy of the input DBF with one added 254-byte character field holding each record's
    ''' recoded value, then copies the .prj, .shp and .shx unchanged beside it. A .cpg is written
    ''' and the recoded and non-recoded counts are reported.
    ''' </summary>
    Private Sub RecoderDBF(NomFichierDbf As String, RepertoireDestination As String, RepertoireOrigine As String)

        LireCPG(RepertoireOrigine & "\" & Path.GetFileNameWithoutExtension(NomFichierDbf) & ".cpg", EncodageDBF)

        NomFichierOrigine = Path.GetFileNameWithoutExtension(NomFichierDbf)
        Dim NfichierSortieDbf As String = RepertoireDestination & NomFichierOrigine & RechercheResource("T0105") & ".dbf"

        '   FICHIER DBF DE DESTINATION
        If IO.File.Exists(NfichierSortieDbf) Then IO.File.Delete(NfichierSortieDbf)

        '   Ecriture de l'entete adaptee du fichier DBF de sortie 
        Dim csvSortie1 As FileStream
        Dim bw As BinaryWriter
        csvSortie1 = New FileStream(NfichierSortieDbf, FileMode.CreateNew, FileAccess.Write)
        bw = New BinaryWriter(csvSortie1)
        bw.BaseStream.Seek(0, SeekOrigin.Begin)

        '   Corriger le header DBF pour modifier la largeur de la table
        Dim OctetsInt16 As Byte()
        ' The header length is at bytes 8 and 9 and grows by one 32-byte field descriptor. A
        ' 97-byte header (32 + two fields of 32 + terminator) becomes 129.
        Dim LongueurEnTete As Long = BitConverter.ToInt16(HeaderDBF, 8)
        Dim NouvelleLongueurEnTete As Long = LongueurEnTete + 32
        Dim LongueurEnregistrement As Long
        OctetsInt16 = BitConverter.GetBytes(CType(NouvelleLongueurEnTete, Short))
        HeaderDBF(8) = OctetsInt16(0)
        HeaderDBF(9) = OctetsInt16(1)
        ' HeaderDBF is grown and modified in place, so afterwards it no longer matches the input
        ' file.
        ReDim Preserve HeaderDBF(NouvelleLongueurEnTete - 1)
        '     Corriger le header DBF pour modifier la longeur de l'enregistrement
        LongueurEnregistrement = BitConverter.ToInt16(HeaderDBF, 10) + 254
        OctetsInt16 = BitConverter.GetBytes(CType(LongueurEnregistrement, Short))
        HeaderDBF(10) = OctetsInt16(0)
        HeaderDBF(11) = OctetsInt16(1)

        ' The descriptor starts with the column name chosen in ListBox2, cut or NUL-padded to 11
        ' bytes.
        Dim NomVarARecoder As String = Form3.ListBox2.SelectedItem.ToString
        '   Reduction a 11 carqctères
        If Len(NomVarARecoder) > 11 Then
            NomVarARecoder = Mid(NomVarARecoder, 1, 11)
        Else
            For InomVar = Len(NomVarARecoder) + 1 To 11
                NomVarARecoder = NomVarARecoder & Chr(0)
            Next
        End If
        NomVarARecoder = NomVarARecoder & "C" & Chr(0) & Chr(0) & Chr(0) & Chr(0) ' nom de 11 caractères au lieu de 10
        '   Ajout de la longeur (taille) de la variable : 1 caractère, soit 1 byte
        Dim LongueurDeLaChaine As Byte = BitConverter.GetBytes(254)(0)
        NomVarARecoder = NomVarARecoder & Chr(LongueurDeLaChaine)
        For IcarCom = Len(NomVarARecoder) + 1 To 32
            NomVarARecoder = NomVarARecoder & Chr(0)
        Next

        ' The descriptor starts on the old terminator byte: with a 97-byte header it fills indexes
        ' 96 to 127.
        For k = 1 To Len(NomVarARecoder)
            HeaderDBF(LongueurEnTete - 2 + k) = Asc(Mid(NomVarARecoder, k, 1))
        Next
        ' Byte 13 marks the end of the field descriptors, now at index 128 of a 129-byte header.
        HeaderDBF(UBound(HeaderDBF)) = BitConverter.GetBytes(13)(0)

        bw.Write(HeaderDBF)
        csvSortie1.Close()
        csvSortie1.Dispose()
        bw.Close()

        '   Ouverture du fichier DBF de sortie 
        Dim csvSortieDBF As Object
        Try
            Select Case EncodageDBF
                Case "DEFAULT"
                    csvSortieDBF = New StreamWriter(NfichierSortieDbf, True, System.Text.Encoding.Default)
                Case Else
                    csvSortieDBF = New StreamWriter(NfichierSortieDbf, True, System.Text.Encoding.GetEncoding(EncodageDBF))
            End Select
        Catch
            csvSortieDBF = New StreamWriter(NfichierSortieDbf, True, System.Text.Encoding.Default)
        End Try

        '   Ouverture de la boucle  pour ecrire la table
        '   Modifie le tableau TabDbf avant écriture du fichier
        '   Ajout du champ de recodage :
        numVarRecode = Form3.ListBox1.SelectedIndex
        ' Column 1 of the code file holds the source values. ColonneCible points at the column chosen in
        ' ListBox2, counted from 1.
        Dim ColonneCible As Integer = Form3.ListBox2.SelectedIndex + 1
        ' Column 1 of CodesRecodage is compared with the field value.
        Dim ColonneSource As Integer = 1
        Dim NombreTotalEnregistrements As Long = 0
        Dim CodeRecodage As String = ""
        Dim NombreEnregistrementsNonRecodes As Long = 0
        Dim NombreEnregistrementsRecodes As Long = 0
        Dim buffer3Char As String = ""
        ' Every record is written, so the record count in the header stays right without patching.
        For kEnreg As Long = 1 To NombreEnregistrementsDBF
            '   MODIF DONC CHAQUE VARIABLE AVANT L'ECRITURE DU FICHIER ----
            Dim LigneEnregDBF As String = " " 'pour laisser un blanc comme premier caractère dans le fichier dbf
            CodeRecodage = ""
            For k As Long = 1 To NombreDeVariablesDbf 'variables
                Dim LaVarTrimmed As String = Trim(TabDbf(k, kEnreg))
                '   RECODAGE
                If k = numVarRecode Then
                    For i As Long = 1 To nLignesRecode
                        If LaVarTrimmed = CodesRecodage(ColonneSource, i) Then
                            CodeRecodage = CodesRecodage(ColonneCible, i)
                            Exit For
                        End If
                    Next i
                End If
                '   Gestion EN UTF8
                Dim BuffDBFvar As Byte()
                Try
                    Select Case EncodageDBF
                        Case "DEFAULT", ""
                            BuffDBFvar = Text.Encoding.Default.GetBytes(LaVarTrimmed)
                        Case Else
                            BuffDBFvar = Text.Encoding.GetEncoding(EncodageDBF).GetBytes(LaVarTrimmed)
                    End Select
                Catch
                    BuffDBFvar = Text.Encoding.Default.GetBytes(LaVarTrimmed)
                End Try
                '   Complete par des espaces si nécessaire
                Dim LongueurVariable As Long = UBound(BuffDBFvar) + 1
                Dim BuffDBFoutput(LongueurVarDbf(k) - 1) As Byte
                If LongueurVariable > LongueurVarDbf(k) Then
                    ReDim Preserve BuffDBFvar(LongueurVarDbf(k) - 1)
                    For nbytes As Long = 0 To UBound(BuffDBFvar)
                        BuffDBFoutput(nbytes) = BuffDBFvar(nbytes)
                    Next nbytes
                Else
                    Select Case TypeVarDbf(k)
                        Case "N"
                            Dim Decalage As Long = LongueurVarDbf(k) - LongueurVariable
                            For LoopDecalage = 0 To Decalage - 1
                                BuffDBFoutput(LoopDecalage) = 32
                            Next LoopDecalage
                            For nbytes As Long = 0 To UBound(BuffDBFvar)
                                BuffDBFoutput(Decalage + nbytes) = BuffDBFvar(nbytes)
                            Next nbytes
                        Case Else
                            For nbytes As Long = 0 To UBound(BuffDBFvar)
                                BuffDBFoutput(nbytes) = BuffDBFvar(nbytes)
                            Next nbytes
                            For EspDroite As Long = UBound(BuffDBFvar) + 1 To UBound(BuffDBFoutput)
                                BuffDBFoutput(EspDroite) = 32
                            Next EspDroite
                    End Select
                End If
                '   buffer3Char est la chaine ALPHA correspondant à la variable du fichier DBF d'entrée
                Try
                    Select Case EncodageDBF
                        Case "DEFAULT", ""
                            buffer3Char = Text.Encoding.Default.GetString(BuffDBFoutput)
                        Case Else
                            buffer3Char = Text.Encoding.GetEncoding(EncodageDBF).GetString(BuffDBFoutput)
                    End Select
                Catch
                    buffer3Char = Text.Encoding.Default.GetString(BuffDBFoutput)
                End Try
                LigneEnregDBF = LigneEnregDBF & buffer3Char
            Next k
            ' A record counts as recoded when its lookup returned a non-empty value.
            If CodeRecodage = "" Then
                NombreEnregistrementsNonRecodes = NombreEnregistrementsNonRecodes + 1
            Else
                NombreEnregistrementsRecodes = NombreEnregistrementsRecodes + 1
            End If
            ' The recoded value is cut or padded to 254 bytes in the writer's encoding and appended
            ' after the existing fields, to match the descriptor added to the header. Records with
            ' no match, or that match the blank last line of the codes, get 254 spaces.
            CodeRecodage = If(CodeRecodage, "")
            Do While csvSortieDBF.Encoding.GetByteCount(CodeRecodage) > 254
                CodeRecodage = Left(CodeRecodage, Len(CodeRecodage) - 1)
            Loop
            For IcarComplet As Long = 1 To 254 - csvSortieDBF.Encoding.GetByteCount(CodeRecodage)
                CodeRecodage = CodeRecodage & " "
            Next IcarComplet
            LigneEnregDBF = LigneEnregDBF & CodeRecodage
            '   ----
            csvSortieDBF.write(LigneEnregDBF)


            '   ---- Fin du travail de modif de la ligne dbf avant ecrituire dans le fichier dbf ----


            NombreTotalEnregistrements = NombreTotalEnregistrements + 1

        Next 'enregistrement
        ''   END OF FILE DBF 
        csvSortieDBF.write(Chr(26))
        csvSortieDBF.close()
        Form3.ProgressBar1.Value = Form3.ProgressBar1.Maximum
        Application.DoEvents()
        Form3.ProgressBar1.Hide()
        Form3.Label11.Hide()

        '   -----------------------------
        '   - Fichier PROJECTION
        '   -----------------------------

        Dim YaFichierPrj As Object = New FileInfo(NomFichierPrj).Exists
        Dim NfichierSortiePrj As String = ""
        If YaFichierPrj = True Then
            NfichierSortiePrj = RepertoireDestination & NomCourtFichierEntree & RechercheResource("T0105") & ".prj"
            FileIO.FileSystem.CopyFile(NomFichierPrj, NfichierSortiePrj, True)
        End If

        '   -----------------------------
        '   - Fichier SHP
        '   -----------------------------

        Dim NfichierEntreeShp As String = RepertoireOrigine & "\" & NomCourtFichierEntree & ".shp"
        Dim YaFichierShp As Object = New FileInfo(NfichierEntreeShp).Exists
        Dim NfichierSortieShp As String = ""
        If YaFichierShp = True Then
            NfichierSortieShp = RepertoireDestination & NomCourtFichierEntree & RechercheResource("T0105") & ".shp"
            FileIO.FileSystem.CopyFile(NfichierEntreeShp, NfichierSortieShp, True)
        End If

        '   -----------------------------
        '   - Fichier SHX
        '   -----------------------------

        Dim NfichierEntreeShx As String = RepertoireOrigine & "\" & NomCourtFichierEntree & ".shx"
        Dim YaFichierShx As Object = New FileInfo(NfichierEntreeShx).Exists
        Dim NfichierSortieShx As String = ""
        If YaFichierShx = True Then
            NfichierSortieShx = RepertoireDestination & NomCourtFichierEntree & RechercheResource("T0105") & ".shx"
            FileIO.FileSystem.CopyFile(NfichierEntreeShx, NfichierSortieShx, True)
        End If

        '   -----------------------------
        '   - Fichier CODE PAGE
        '   -----------------------------

        Dim NomFichierCPG As String = Path.GetFileNameWithoutExtension(NomFichierDbf) & RechercheResource("T0105") & ".cpg"
        NomFichierCPG = RepertoireDestination & "\" & NomFichierCPG
        Dim csvSortieCPG As New StreamWriter(NomFichierCPG)
        Select Case EncodageDBF
            Case "", "DEFAULT"
                EncodageDBF = System.Text.Encoding.Default.BodyName
        End Select
        csvSortieCPG.Write(EncodageDBF)
        csvSortieCPG.Close()

        ' Picks singular or plural resource texts by the two counts: 3 not recoded and 1 recoded
        ' use T0110 then T0249.
        Dim MessageChangeFin As String = ""
        If NombreEnregistrementsNonRecodes > 0 Then
            If NombreEnregistrementsNonRecodes > 1 Then
                MessageChangeFin = NombreEnregistrementsNonRecodes.ToString & RechercheResource("T0110")
                If NombreEnregistrementsRecodes > 1 Then MessageChangeFin = MessageChangeFin & vbNewLine & vbNewLine & NombreEnregistrementsRecodes.ToString & RechercheResource("T0248")
                If NombreEnregistrementsRecodes = 1 Then MessageChangeFin = MessageChangeFin & vbNewLine & vbNewLine & NombreEnregistrementsRecodes.ToString & RechercheResource("T0249")
                If NombreEnregistrementsRecodes = 0 Then MessageChangeFin = MessageChangeFin & vbNewLine & vbNewLine & RechercheResource("T0250")
            End If
            If NombreEnregistrementsNonRecodes = 1 Then
                MessageChangeFin = NombreEnregistrementsNonRecodes.ToString & RechercheResource("T0111")
                If NombreEnregistrementsRecodes > 1 Then MessageChangeFin = MessageChangeFin & vbNewLine & vbNewLine & NombreEnregistrementsRecodes.ToString & RechercheResource("T0248")
                If NombreEnregistrementsRecodes = 1 Then MessageChangeFin = MessageChangeFin & vbNewLine & vbNewLine & NombreEnregistrementsRecodes.ToString & RechercheResource("T0249")
                If NombreEnregistrementsRecodes = 0 Then MessageChangeFin = MessageChangeFin & vbNewLine & vbNewLine & RechercheResource("T0250")
            End If
        Else
            If NombreEnregistrementsRecodes > 1 Then MessageChangeFin = MessageChangeFin & vbNewLine & vbNewLine & NombreEnregistrementsRecodes.ToString & RechercheResource("T0248")
            If NombreEnregistrementsRecodes = 1 Then MessageChangeFin = MessageChangeFin & vbNewLine & vbNewLine & NombreEnregistrementsRecodes.ToString & RechercheResource("T0249")
            If NombreEnregistrementsRecodes = 0 Then MessageChangeFin = MessageChangeFin & vbNewLine & vbNewLine & RechercheResource("T0250")
        End If
        If MessageChangeFin = "" Then
            MsgBox(RechercheResource("T0106") & vbNewLine & vbNewLine & RechercheResource("T0243") & vbNewLine & RepertoireDestination,
                   MsgBoxStyle.Information, "Eclats")
            Exit Sub
        End If
        MsgBox(MessageChangeFin & vbNewLine & vbNewLine & RechercheResource("T0106") & vbNewLine & vbNewLine &
                RechercheResource("T0243") & vbNewLine & RepertoireDestination,
                   MsgBoxStyle.Information, "Eclats")
    End Sub 'RecoderDBF

    ''' <summary>
    ''' Rename entry point: asks for a shapefile, puts its base name in TextBox1 and focuses
    ''' TextBox2 for the new name; RenommerSHP does the renaming.
    ''' </summary>
    Public Sub OuvrirFichierSHP_RENOMMER()

        '   Début des calculs
        FichierSHP = NommerFichierImporter()
        If FichierSHP = "" Then
            Form4.Hide()
            Form4.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()
            Exit Sub
        End If


        CheminShapefileATraiter = Path.GetDirectoryName(FichierSHP)
        Form4.TextBox1.Text = Path.GetFileNameWithoutExtension(FichierSHP)
        Form4.Panel1.Show()
        Application.DoEvents()
        Form4.TextBox2.Select(1, 1)
        Form4.TextBox2.Focus()
        Form4.TextBox2.BringToFront()
        Application.DoEvents()

    End Sub 'OuvrirFichierSHP

    ''' <summary>
    ''' Renames every file in the folder whose name without extension equals TextBox1 exactly,
    ''' keeping its extension: roads.shp and roads.dbf become routes.shp and routes.dbf.
    ''' roads.shp.xml keeps its name, since its base is roads.shp.
    ''' </summary>
    Public Sub RenommerSHP()

        Dim Files As Object = New IO.DirectoryInfo(CheminShapefileATraiter).GetFiles
        For Each File As Object In Files
            Dim NomComplet As String = File.Name
            Dim NomSansExt As String = Path.GetFileNameWithoutExtension(NomComplet)
            Dim ExtOnly As String = Path.GetExtension(NomComplet)
            If NomSansExt = Form4.TextBox1.Text Then
                Dim NouveauNom As String = Form4.TextBox2.Text & ExtOnly
                Try
                    My.Computer.FileSystem.RenameFile(CheminShapefileATraiter & "\" & NomComplet, NouveauNom)
                Catch ex As Exception
                    MsgBox(RechercheResource("T0131") & vbNewLine &
                           vbNewLine & ex.Message.ToString & vbNewLine &
                           vbNewLine & RechercheResource("T0239"), vbCritical, "Eclats")
                    ' The first failure stops the loop; files already renamed keep their new names
                    ' and stay listed.
                    GoTo Renommage
                End Try
                ' Each successful rename is listed as the old name then the new one.
                Form4.ListBox1.Items.Add(NomComplet & " ► " & NouveauNom)
            End If
        Next 'fichiers

Renommage:

        Form4.Button7.Hide()
        Form4.Label3.Show()
        Form4.ListBox1.Show()
        Application.DoEvents()

    End Sub 'RenommerSHP

End Module
