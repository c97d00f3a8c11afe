Imports System.IO
Imports System.Text

Module Module4
    '-------------------------------------------------------------------------------
    ' overview:	Routines pour la génération de shapefiles à partir d'un fichier DBF
    '			ou de tableurs (.csv ou .txt avec séparateur : virgule, point virgule,
    '			tabulation, espace ou autre caractère saisi par l'utilisateur)
    '-------------------------------------------------------------------------------

    '-------------------------------------------------------------------------------
    ' Routines pour la génération de shapefiles à partir d'un fichier DBF
    '-------------------------------------------------------------------------------

    Public RepertoireSelection As String


    Public Sub VersShapefileFichierDBFOuvrir()

        ShapeLecture.FichierDBF = VersShapefileFichierDBFNommer()
        If ShapeLecture.FichierDBF = "" Then
            Exit Sub
        End If
        RepertoireOrigine = IO.Path.GetDirectoryName(ShapeLecture.FichierDBF)
        NomFichierOrigine = IO.Path.GetFileNameWithoutExtension(ShapeLecture.FichierDBF)

        ' Sélection du répertoire où sera installé le série 'normalisée' par Libellés
        Dim FolderBrowserDialogCarto As New FolderBrowserDialog With {
            .ShowNewFolderButton = True,
            .RootFolder = Environment.SpecialFolder.Desktop,
            .Description = ShapeSelection.RechercheResource("T0185")
        }
        If FolderBrowserDialogCarto.ShowDialog() = DialogResult.OK Then
            ' The trailing backslash lets file names be appended directly and matches the
            ' comparison with RepertoireOrigine & "\" below.
            RepertoireSelection = FolderBrowserDialogCarto.SelectedPath
            RepertoireSelection += "\"
        Else
            RepertoireSelection = ""
            Exit Sub
        End If

        ' Choosing the source folder skips the prompt. Answering Yes deletes the chosen folder
        ' with all its contents and recreates it empty. Each loop repeats until Directory.Exists
        ' agrees with the step just taken.
        If RepertoireSelection <> RepertoireOrigine & "\" _
            Then
            Dim Reponse = MsgBox(ShapeSelection.RechercheResource("T0186") & vbCrLf &
                                  RepertoireSelection & "  ?", MsgBoxStyle.YesNo, "Eclats")
            If Reponse = vbYes Then
                Do While IO.Directory.Exists(RepertoireSelection) = True
                    IO.Directory.Delete(RepertoireSelection, True)
                Loop
                Do Until IO.Directory.Exists(RepertoireSelection)
                    IO.Directory.CreateDirectory(RepertoireSelection)
                Loop
            End If
        End If

        Dim Texte$, PositionAntiSlash&
        Texte = ShapeLecture.FichierDBF
        Dim LongueurTexte& = Len(Texte)
        ' Paths over 60 characters are shown from their last backslash, e.g. "...\points.dbf".
        If LongueurTexte > 60 Then
            For i& = LongueurTexte To 1 Step -1
                If Mid(Texte, i, 1) = "\" Then
                    PositionAntiSlash = i
                    Exit For
                End If
            Next
            If PositionAntiSlash > 0 Then
                Texte = Mid(Texte, PositionAntiSlash)
            End If
            Texte = "..." & Texte
        End If

        Form6.Label5.Text = ShapeSelection.RechercheResource("T0187") & Texte
        Form6.Label5.Show()
        Application.DoEvents()

        ' This makes DBF2SHP keep the types and widths read from the dBase file instead of
        ' deriving them from the values.
        YaFichierDBF = True

        ' Lecture des fichiers .cpg et .dbf

        ShapeLecture.LireCPG(RepertoireOrigine & "\" & IO.Path.GetFileNameWithoutExtension(ShapeLecture.FichierDBF) & ".cpg", ShapeLecture.EncodageDBF)
        ShapeLecture.LireDBF(ShapeLecture.FichierDBF, ShapeLecture.EncodageDBF)

        VersShapefileFichierDBFLire(ShapeLecture.FichierDBF)

    End Sub

    ''' <summary>
    ''' This returns "" when the dialog is cancelled, and callers treat "" as a cancel and stop.
    ''' </summary>
    Public Function VersShapefileFichierDBFNommer() As String
        Dim TexteRetour As String = ""

        Dim OpenFileDialogDbf As New OpenFileDialog With {
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop),
            .FileName = "",
            .Filter = "dBase|*.dbf",
            .Title = ShapeSelection.RechercheResource("T0184")
        }
        If OpenFileDialogDbf.ShowDialog() = DialogResult.OK Then
            TexteRetour = OpenFileDialogDbf.FileName
        End If
        Return TexteRetour

    End Function

    ' Lecture du dBASE et affichage des variables dans les ListBox
    Private Sub VersShapefileFichierDBFLire(FichierDbf As String)

        Dim i As Long

        Form6.ListBox2.Items.Clear()
        Form6.ListBox3.Items.Clear()
        Form6.ListBox1.Items.Clear()

        ' An empty field name is listed as "X".
        For i = 1 To NombreDeVariablesDbf
            If NomVarDbf(i) = "" Then
                NomVarDbf(i) = "X"
            End If
            Form6.ListBox2.Items.Add(NomVarDbf(i))
            Form6.ListBox3.Items.Add(NomVarDbf(i))
            Form6.ListBox1.Items.Add(NomVarDbf(i))
        Next

        Form6.GroupBox3.Visible = True
        Form6.ListBox2.Visible = True
        Form6.ListBox3.Visible = True
        Form6.ListBox1.Visible = True
        Form6.Label2.Show()

        Form6.Panel1.Show()
        Form6.Show()

        Application.DoEvents()

    End Sub

    '-------------------------------------------------------------------------------
    ' Routine principale de lecture des enregistrements du dBase et d'écriture
    ' du shapefile
    '-------------------------------------------------------------------------------
    Public Sub DBF2SHP(EncodageDBF As String)

        ' DBF2SHP writes the .shp, .shx, .dbf and .cpg files, plus the .prj when one exists, with
        ' one point per record of TabDbf, using the code, X and Y columns selected in Form6. The
        ' encoding argument is replaced by "UTF-8" before any records are written.
        Dim Longueur As Integer
        Dim LongueurVar As Long
        Dim Valeur As String

        ' Dimensionnement si lecture du shapefile à partir d'un tableur
        If YaFichierDBF = False Then
            ' Text input has no field definitions. Every column becomes C with width 254, the code
            ' column is narrowed to its longest value, and the X and Y columns become N with width
            ' 80. The X/Y test runs after the code test, so a column picked for both ends up
            ' numeric.
            For i = 1 To NombreDeVariablesDbf
                TypeVarDbf(i) = "C"
                LongueurVarDbf(i) = 254
                ' Recherche longueur max de la chaine pour variable caractère
                If Form6.ListBox2.SelectedIndex = i - 1 Then
                    TypeVarDbf(i) = "C"
                    Longueur = 0
                    For j = 1 To NombreEnregistrementsDBF
                        Valeur = TabDbf(i, j)
                        LongueurVar = Len(Valeur)
                        Longueur = Math.Max(Longueur, LongueurVar)
                    Next
                    LongueurVarDbf(i) = Longueur
                End If
                ' Variables des coordonnées
                If i - 1 = Form6.ListBox3.SelectedIndex Then
                    TypeVarDbf(i) = "N"
                    LongueurVarDbf(i) = 80
                End If
                If i - 1 = Form6.ListBox1.SelectedIndex Then
                    TypeVarDbf(i) = "N"
                    LongueurVarDbf(i) = 80
                End If
            Next
        End If

        Dim TempBytes4(3) As Byte
        Dim TempBytes4shx(3) As Byte
        Dim TempBytes4dbf(3) As Byte

        ' Variables propres au shapefile

        Dim XminGlobal, XmaxGlobal, YminGlobal, YmaxGlobal As Double
        Dim FileCode, Version, ShapeType As Integer
        Dim BorneZM As Double
        Dim NumeroEnreg As Long
        Dim PositionRecord, LongueurRecord As Long
        Dim X, Y As Double

        ' Variables propres au dbf

        Dim SommeLongueursVarDbf As Long
        Dim LongueurSequence As Integer
        Dim LongueurEntete As Short
        Dim LongueurEnregDbf As Short
        Dim NombreEnregDbf As Integer
        Dim ShapeVar As String
        Dim Caractere As String
        Dim CaractereDbf As Byte
        Dim ValeurVar As String
        Dim LigneDbf As String
        Dim Decalage As Long
        Dim ValeurVar_Byte() As Byte
        Dim BufferByte() As Byte
        Dim BufferStr As String

        ' Variables diverses

        Dim CodesDejaVus As String
        Dim RecValue As String
        Dim PositionVarCode As Long
        Dim PositionVarX As Long
        Dim PositionVarY As Long
        Dim Numero As Long
        Dim NomFichierPrjShape As String

        Const LongueurEnTeteShp As Integer = 100  ' Longueur de l'entête en Bytes

        Dim Writer As BinaryWriter
        Dim FileStreamShp As FileStream
        Dim WriterShx As BinaryWriter
        Dim FileStreamShx As FileStream
        Dim WriterDbf As BinaryWriter
        Dim FileStreamDbf As FileStream
        Dim SwDbf As Object
        Dim SwCPG As TextWriter

        '-------Nom fichier shapefile

        Dim NomBaseSortie As String

        Dim LibelleErreurTitre, LibelleErreur1, LibelleErreur2 As String
        LibelleErreurTitre = ShapeSelection.RechercheResource("T0189")
        LibelleErreur1 = ShapeSelection.RechercheResource("T0190")
        LibelleErreur2 = ShapeSelection.RechercheResource("T0188")

        ' All output files take the name of the selected code column.
        NomBaseSortie = Form6.ListBox2.SelectedItem

        Dim NomFichierShp As String = RepertoireSelection & NomBaseSortie & ".shp"

        Try
            If IO.File.Exists(NomFichierShp) Then
                IO.File.Delete(NomFichierShp)
            End If
        Catch
            MsgBox(LibelleErreurTitre & vbCrLf & NomFichierShp & vbCrLf & LibelleErreur1 & vbCrLf & vbCrLf & LibelleErreur2, MsgBoxStyle.Exclamation, "Eclats")
            Exit Sub
        End Try
        ' CreateNew raises an exception if the file exists. The deletion above has either freed
        ' the name or already exited the routine.
        FileStreamShp = New FileStream(NomFichierShp, FileMode.CreateNew, FileAccess.Write)
        Writer = New BinaryWriter(FileStreamShp)
        Writer.BaseStream.Seek(0, SeekOrigin.Begin)

        '-------Nom fichier index

        Dim NomFichierShx As String = RepertoireSelection & NomBaseSortie & ".shx"

        Try
            If IO.File.Exists(NomFichierShx) Then
                IO.File.Delete(NomFichierShx)
            End If
        Catch
            MsgBox(LibelleErreurTitre & vbCrLf & NomFichierShx & vbCrLf & LibelleErreur1 & vbCrLf & vbCrLf & LibelleErreur2, MsgBoxStyle.Exclamation, "Eclats")
            Writer.Close()
            Exit Sub
        End Try

        FileStreamShx = New FileStream(NomFichierShx, FileMode.CreateNew, FileAccess.Write)
        WriterShx = New BinaryWriter(FileStreamShx)
        WriterShx.BaseStream.Seek(0, SeekOrigin.Begin)

        '-------Nom fichier dbf

        Dim NomFichierDbf As String = RepertoireSelection & NomBaseSortie & ".dbf"

        Try
            If IO.File.Exists(NomFichierDbf) Then
                IO.File.Delete(NomFichierDbf)
            End If
        Catch
            MsgBox(LibelleErreurTitre & vbCrLf & NomFichierDbf & vbCrLf & LibelleErreur1 & vbCrLf & vbCrLf & LibelleErreur2, MsgBoxStyle.Exclamation, "Eclats")
            Writer.Close()
            WriterShx.Close()
            Exit Sub
        End Try

        FileStreamDbf = New FileStream(NomFichierDbf, FileMode.CreateNew, FileAccess.Write)
        WriterDbf = New BinaryWriter(FileStreamDbf)
        WriterDbf.BaseStream.Seek(0, SeekOrigin.Begin)

        ' Initialisation des variables spatiales
        XminGlobal = 1.0E+99
        YminGlobal = 1.0E+99
        XmaxGlobal = -1.0E+99
        YmaxGlobal = -1.0E+99

        Longueur = 0
        LongueurSequence = 0

        ' Entete shp et shx

        ' Longueur du fichier en mots de 16 bits
        Dim FileLength As Integer = CInt((LongueurEnTeteShp + (28 * NombreEnregistrementsDBF)) / 2)
        ' Only the file code, the five unused words and the file length are big-endian.
        ' BinaryWriter writes the version, shape type and bounds that follow little-endian, which
        ' is the layout the shapefile header requires.
        FileCode = 9994
        Version = 1000
        Dim OffsetRec As Integer = 0

        ' Ecriture en Big Endian ("Most significant byte first")
        ShapeSelection.EcrireBigEndian32(FileCode, TempBytes4)
        Writer.Write(TempBytes4)
        WriterShx.Write(TempBytes4)

        ' 5 emplacements inutilisés
        ShapeSelection.EcrireBigEndian32(OffsetRec, TempBytes4)
        Writer.Write(TempBytes4)
        Writer.Write(TempBytes4)
        Writer.Write(TempBytes4)
        Writer.Write(TempBytes4)
        Writer.Write(TempBytes4)
        WriterShx.Write(TempBytes4)
        WriterShx.Write(TempBytes4)
        WriterShx.Write(TempBytes4)
        WriterShx.Write(TempBytes4)
        WriterShx.Write(TempBytes4)

        ' The file length is the 100-byte header plus 28 bytes per point record (8-byte record
        ' header, 4-byte shape type, two 8-byte doubles), counted in 16-bit words. For 10 records
        ' that is (100 + 280) / 2 = 190. Since 28 * N is always even, the division is exact.
        ShapeSelection.EcrireBigEndian32(FileLength, TempBytes4)
        Writer.Write(TempBytes4)
        ' en mots de 16 bits pour le fichier index
        ShapeSelection.EcrireBigEndian32(50 + 4 * NombreEnregistrementsDBF, TempBytes4)
        ' The index length is the 100-byte header (50 words) plus 8 bytes, or 4 words, per entry.
        ' For 10 records that is 50 + 40 = 90.
        WriterShx.Write(TempBytes4)

        Writer.Write(Version)
        WriterShx.Write(Version)

        ShapeType = 1
        Writer.Write(ShapeType)
        WriterShx.Write(ShapeType)

        ' Emprise générale du shapefile
        Writer.Write(XminGlobal)
        Writer.Write(YminGlobal)
        Writer.Write(XmaxGlobal)
        Writer.Write(YmaxGlobal)
        WriterShx.Write(XminGlobal)
        WriterShx.Write(YminGlobal)
        WriterShx.Write(XmaxGlobal)
        WriterShx.Write(YmaxGlobal)

        ' Zmin, Zmax, Mmin, Mmax
        BorneZM = 0
        Writer.Write(BorneZM)
        Writer.Write(BorneZM)
        Writer.Write(BorneZM)
        Writer.Write(BorneZM)
        WriterShx.Write(BorneZM)
        WriterShx.Write(BorneZM)
        WriterShx.Write(BorneZM)
        WriterShx.Write(BorneZM)

        ' Entete dbf

        TempBytes4dbf = New Byte() {3, 8, 1, 24}
        ' This is the version byte followed by the three last-update bytes; they are fixed values,
        ' not read from the clock.
        WriterDbf.Write(TempBytes4dbf)

        PositionVarCode = Form6.ListBox2.SelectedIndex + 1                 ' Variable du code
        ' Without duplicate removal every record is written, so the count is the record total.
        Numero = NombreEnregistrementsDBF

        ' Comptage des codes distincts
        If Form6.CheckBox1.Checked Then
            Form6.ProgressBar1.Minimum = 0
            Form6.ProgressBar1.Maximum = NombreEnregistrementsDBF
            Form6.ProgressBar1.Visible = True
            Application.DoEvents()
            CodesDejaVus = ""
            Numero = 0
            For i = 1 To NombreEnregistrementsDBF
                ' This is true only for multiples of 100, so the progress bar is refreshed every
                ' 100 records.
                If i / 100 = i \ 100 Then
                    Form6.ProgressBar1.Value = i
                    Application.DoEvents()
                End If
                Valeur = TabDbf(PositionVarCode, i)
                RecValue = "**" & Valeur
                ' Each new code is appended to CodesDejaVus with a "**" prefix. A code counts as new
                ' only when InStr does not find it there between two "**" marks, the end closing
                ' the last code, so that A is not taken for a part of AB. Numero becomes the number
                ' of records the writing loop will produce.
                If InStr(1, CodesDejaVus & "**", RecValue & "**") <= 0 Then
                    Numero += 1
                    CodesDejaVus += RecValue
                End If
            Next
            Form6.ProgressBar1.Value = Form6.ProgressBar1.Maximum
            Application.DoEvents()
        End If

        ' Nombre d'enregistrements
        NombreEnregDbf = CInt(Numero)
        WriterDbf.Write(NombreEnregDbf)

        ' Longueur de l'entête
        LongueurEntete = CShort((NombreDeVariablesDbf + 2) * 32 + 32 + 1)
        ' The header length is a 32-byte file header, one 32-byte descriptor per field and one
        ' 0x0D terminator. The two extra fields are the code copy and SEQUENCE. With 5 variables
        ' this gives 7 * 32 + 32 + 1 = 257. CShort raises an exception above 1020 variables.
        WriterDbf.Write(LongueurEntete)

        ' Longueur max du code, en octets UTF-8 comme les enregistrements
        Longueur = 0
        For j = 1 To NombreEnregistrementsDBF
            Valeur = TabDbf(PositionVarCode, j)
            LongueurVar = Encoding.UTF8.GetByteCount(If(Valeur, ""))
            Longueur = Math.Max(Longueur, LongueurVar)
        Next

        ' Str puts a leading space before a positive number and Mid drops it. LongueurSequence is
        ' therefore the digit count of the record total, e.g. 1234 gives 4.
        ValeurVar = Str(NombreEnregistrementsDBF)

        ValeurVar = Mid(ValeurVar, 2)
        LongueurVar = Len(ValeurVar)
        LongueurSequence = LongueurVar

        '"+ LongueurSequence" pour laisser de la place à l'affichage du numéro d'enregistrement
        LongueurEnregDbf = Longueur + LongueurSequence

        'Calcul de la longueur de chaque enregistrement
        SommeLongueursVarDbf = 0
        For i = 1 To NombreDeVariablesDbf
            SommeLongueursVarDbf = SommeLongueursVarDbf + LongueurVarDbf(i)
        Next

        ' The record length covers the deletion flag byte, the code field, the SEQUENCE field and
        ' every source field. For example, with codes up to 6 characters, 1234 records and fields
        ' of 254 + 80 + 80: 6 + 4 + 414 + 1 = 425. LongueurEnregDbf is a Short, so the total must stay
        ' below 32768.
        LongueurEnregDbf = LongueurEnregDbf + SommeLongueursVarDbf + 1

        WriterDbf.Write(LongueurEnregDbf)     ' RecordLength

        TempBytes4dbf = New Byte(19) {}  ' Reserved bytes
        WriterDbf.Write(TempBytes4dbf)

        ' Saisie du nom de la première variable
        ShapeVar = "_" + Form6.ListBox2.SelectedItem
        LongueurVar = Len(ShapeVar)

        ' longueur max = 10
        If LongueurVar > 10 Then
            LongueurVar = 10
        End If

        ' Ecriture du nom de la premiere variable
        TempBytes4dbf = New Byte(10) {}

        ' The name area is 11 bytes. Names are cut to 10 characters, so the last byte stays zero.
        For i = 1 To LongueurVar   ' On parcourt le nom de la variable
            Caractere = Mid(ShapeVar, i, 1)
            TempBytes4dbf(i - 1) = Asc(Caractere)
        Next
        WriterDbf.Write(TempBytes4dbf)

        ' C Caractère
        CaractereDbf = 67
        WriterDbf.Write(CaractereDbf)

        TempBytes4dbf = New Byte(3) {}
        WriterDbf.Write(TempBytes4dbf)

        ' The field width is the longest code in UTF-8 bytes. A width above 255 makes the Byte
        ' conversion raise an OverflowException.
        CaractereDbf = CType(Longueur, Byte)
        WriterDbf.Write(CaractereDbf)

        ' Réserve 15 caractères
        TempBytes4dbf = New Byte(14) {}
        ' These are the decimal count plus 14 reserved bytes. Together with the 11-byte name, the
        ' type byte, 4 reserved bytes and the length byte, each descriptor is 32 bytes.
        WriterDbf.Write(TempBytes4dbf)

        ' Ajout de la variable SEQUENCE
        TempBytes4dbf = New Byte(10) {}
        TempBytes4dbf(0) = Asc("S")
        TempBytes4dbf(1) = Asc("E")
        TempBytes4dbf(2) = Asc("Q")
        TempBytes4dbf(3) = Asc("U")
        TempBytes4dbf(4) = Asc("E")
        TempBytes4dbf(5) = Asc("N")
        TempBytes4dbf(6) = Asc("C")
        TempBytes4dbf(7) = Asc("E")
        WriterDbf.Write(TempBytes4dbf)

        ' C Caractère
        CaractereDbf = 67
        WriterDbf.Write(CaractereDbf)

        TempBytes4dbf = New Byte(3) {}
        WriterDbf.Write(TempBytes4dbf)

        ' Ecriture de la longueur de la variable SEQUENCE
        CaractereDbf = CType(LongueurSequence, Byte)
        WriterDbf.Write(CaractereDbf)

        ' Réserve 15 caractères
        TempBytes4dbf = New Byte(14) {}
        WriterDbf.Write(TempBytes4dbf)

        ' Parcourt des noms de variables
        For i = 1 To NombreDeVariablesDbf
            TempBytes4dbf = New Byte(10) {}
            ValeurVar = NomVarDbf(i)
            LongueurVar = Len(ValeurVar)

            ' Longueur max = 10 caractères
            If LongueurVar > 10 Then
                LongueurVar = 10
            End If

            ' Ecriture du nom de la variable
            For j = 1 To LongueurVar
                Caractere = Mid(ValeurVar, j, 1)
                TempBytes4dbf(j - 1) = Asc(Caractere)
            Next

            WriterDbf.Write(TempBytes4dbf)

            'Ecrire le Type de la variable (C ou N)
            CaractereDbf = CByte(Asc(TypeVarDbf(i)))
            WriterDbf.Write(CaractereDbf)

            ' Réserve 4 caractères
            TempBytes4dbf = New Byte(3) {}
            WriterDbf.Write(TempBytes4dbf)

            ' Ecrire le LengthField , c'est à dire la longueur de la variable
            CaractereDbf = CType(LongueurVarDbf(i), Byte)
            ' The same Byte limit applies here: widths must be 0 to 255.
            WriterDbf.Write(CaractereDbf)

            ' Si Numeric
            If TypeVarDbf(i) = "N" Then
                ' Numeric fields carry the decimal count found in the data. The 1 + 14 bytes keep
                ' the descriptor at 32 bytes, like the character branch.
                CaractereDbf = CType(NombreDecimaleMax(i), Byte)
                WriterDbf.Write(CaractereDbf)
                TempBytes4dbf = New Byte(13) {}
                WriterDbf.Write(TempBytes4dbf)
            Else ' caractère
                TempBytes4dbf = New Byte(14) {}
                WriterDbf.Write(TempBytes4dbf)
            End If

        Next i

        ' Fin de l'entête dbf
        CaractereDbf = 13
        ' 0x0D ends the field descriptors, and records start right after it, at LongueurEntete.
        WriterDbf.Write(CaractereDbf)

        ' The binary header must be flushed and the file closed before it is reopened below to
        ' append the text records.
        FileStreamDbf.Close()
        FileStreamDbf.Dispose()
        WriterDbf.Close()

        ' Ouverture du fichier dbf pour l'écriture des enregistrements en mode texte
        EncodageDBF = "UTF-8"
        ' Records are always encoded as UTF-8, whatever value was passed in, so the Case Else
        ' branch is the one taken. Because the file is opened in append mode after the header, the
        ' writer does not put a byte-order mark in the middle of the file.
        Try
            Select Case EncodageDBF
                Case "", "DEFAULT"
                    SwDbf = New StreamWriter(NomFichierDbf, True, Encoding.Default)
                Case Else
                    SwDbf = New StreamWriter(NomFichierDbf, True, Encoding.GetEncoding(EncodageDBF))
            End Select
        Catch
            SwDbf = New StreamWriter(NomFichierDbf, True, Encoding.Default)
        End Try

        BufferStr = ""

        PositionVarCode = Form6.ListBox2.SelectedIndex + 1                 ' Variable du code
        PositionVarX = Form6.ListBox3.SelectedIndex + 1                    ' Variable de coordonnée X
        PositionVarY = Form6.ListBox1.SelectedIndex + 1                    ' Variable de coordonnée Y

        ' Position du premier enregistrement = longueur de l'entête (100 octets) en mots de 16 bits
        PositionRecord = 50
        NumeroEnreg = 0
        CodesDejaVus = ""

        Form6.ProgressBar1.Minimum = 0
        Form6.ProgressBar1.Maximum = NombreEnregistrementsDBF
        Form6.ProgressBar1.Visible = True

        '----------Saisie et écriture des enregistrements

        For i = 1 To NombreEnregistrementsDBF

            If i / 100 = i / 100 Then
                Form6.ProgressBar1.Value = i
                Application.DoEvents()
            End If

            ' Recherche que le code ne fasse pas partie des codes saisis précédemment
            Valeur = TabDbf(PositionVarCode, i)

            RecValue = "**" & Valeur

            ' This duplicate test must stay identical to the one in the counting pass. That pass's
            ' Numero is written as the dBase record count and used to patch both file lengths, so
            ' it has to equal the number of records written here.
            If Form6.CheckBox1.Checked = False OrElse InStr(1, CodesDejaVus & "**", RecValue & "**") <= 0 Then

                NumeroEnreg += 1
                CodesDejaVus = CodesDejaVus + RecValue

                ' Ecriture du fichier shapefile (en-tête d'enregistrement en Big Endian)
                TempBytes4 = New Byte(3) {}
                ' Record numbers start at 1 and run without gaps over the records actually
                ' written.
                ShapeSelection.EcrireBigEndian32(NumeroEnreg, TempBytes4)
                Writer.Write(TempBytes4)

                ' Ecriture de RECORD_LENGTH

                LongueurRecord = 10
                ' The content length is in words. A 4-byte shape type plus X and Y as 8-byte
                ' doubles is 20 bytes, or 10 words.
                ShapeSelection.EcrireBigEndian32(LongueurRecord, TempBytes4)
                Writer.Write(TempBytes4)

                ShapeType = 1
                Writer.Write(ShapeType)

                ' Val accepts only "." as the decimal point and returns 0 for text that does not
                ' start with a number, so a non-numeric coordinate becomes 0.
                X = Val(TabDbf(PositionVarX, i))
                Y = Val(TabDbf(PositionVarY, i))
                Writer.Write(X)
                Writer.Write(Y)
                XminGlobal = Math.Min(XminGlobal, X) : XmaxGlobal = Math.Max(XmaxGlobal, X)
                YminGlobal = Math.Min(YminGlobal, Y) : YmaxGlobal = Math.Max(YmaxGlobal, Y)

                ' Ecriture du fichier shx correspondant
                TempBytes4shx = New Byte(3) {}
                ShapeSelection.EcrireBigEndian32(PositionRecord, TempBytes4shx)
                WriterShx.Write(TempBytes4shx)
                ShapeSelection.EcrireBigEndian32(LongueurRecord, TempBytes4shx)
                WriterShx.Write(TempBytes4shx)

                ' The next offset skips this record's 4-word header and its 10-word content,
                ' giving 50, 64, 78...
                PositionRecord = PositionRecord + LongueurRecord + 4

                ' Ecriture de l'enregistrement .dbf

                LigneDbf = " "

                ' saisie valeur variable du code
                ValeurVar = Trim(TabDbf(PositionVarCode, i))

                Try
                    Select Case EncodageDBF
                        Case "", "DEFAULT"
                            ValeurVar_Byte = Encoding.Default.GetBytes(ValeurVar)
                        Case Else
                            ValeurVar_Byte = Encoding.GetEncoding(EncodageDBF).GetBytes(ValeurVar)
                    End Select
                Catch
                    ValeurVar_Byte = Encoding.Default.GetBytes(ValeurVar)
                End Try
                ' Widths are counted in encoded bytes, not characters: in UTF-8 an accented letter
                ' takes two bytes.
                LongueurVar = UBound(ValeurVar_Byte) + 1

                ' The code field buffer is Longueur bytes. Longer encoded values are cut to that
                ' many bytes; shorter ones are padded with spaces, left-aligned for C and
                ' right-aligned for N.
                BufferByte = New Byte(Longueur - 1) {}

                ' Si la longueur de la chaine de caractère dépasse celle du tableau

                If LongueurVar > Longueur Then

                    ReDim Preserve ValeurVar_Byte(Longueur - 1)

                    For j = 0 To UBound(ValeurVar_Byte)
                        BufferByte(j) = ValeurVar_Byte(j)
                    Next

                Else

                    ' Si la variable est Numérique (alignée à droite)

                    If TypeVarDbf(PositionVarCode) = "N" Then

                        Decalage = Longueur - LongueurVar

                        For j = 0 To Decalage - 1
                            BufferByte(j) = Asc(" ")
                        Next

                        For j = 0 To UBound(ValeurVar_Byte)
                            BufferByte(Decalage + j) = ValeurVar_Byte(j)
                        Next

                    Else

                        For j = 0 To UBound(ValeurVar_Byte)
                            BufferByte(j) = ValeurVar_Byte(j)
                        Next

                        For j = UBound(ValeurVar_Byte) + 1 To UBound(BufferByte)
                            BufferByte(j) = Asc(" ")
                        Next

                    End If

                End If

                Try
                    Select Case EncodageDBF
                        Case "", "DEFAULT"
                            BufferStr = Encoding.Default.GetString(BufferByte)
                        Case Else
                            BufferStr = Encoding.GetEncoding(EncodageDBF).GetString(BufferByte)
                    End Select
                Catch
                    BufferStr = Encoding.Default.GetString(BufferByte)
                End Try

                ' LigneDbf began as one space, the dBase deletion flag for a live record, and the
                ' code field follows it.
                LigneDbf = LigneDbf & BufferStr

                'Num. enregistrement
                ValeurVar = Trim(Mid(Str(i), 2))
                ' SEQUENCE holds the source row number i, not NumeroEnreg, so the numbers have
                ' gaps when duplicates are dropped. The value is left-aligned and space-padded to
                ' LongueurSequence, e.g. 7 with width 4 gives "7   ".
                LongueurVar = Len(ValeurVar)

                For j = 1 To LongueurSequence - LongueurVar
                    ValeurVar = ValeurVar & " "
                Next

                LigneDbf = LigneDbf & ValeurVar

                ' Boucle pour reconstituer un enregistrement
                For j = 1 To NombreDeVariablesDbf

                    ValeurVar = Trim(TabDbf(j, i))

                    Try
                        Select Case EncodageDBF
                            Case "", "DEFAULT"
                                ValeurVar_Byte = Encoding.Default.GetBytes(ValeurVar)
                            Case Else
                                ValeurVar_Byte = Encoding.GetEncoding(EncodageDBF).GetBytes(ValeurVar)
                        End Select
                    Catch
                        ValeurVar_Byte = Encoding.Default.GetBytes(ValeurVar)
                    End Try
                    LongueurVar = UBound(ValeurVar_Byte) + 1
                    ' Each value is cut or padded to its declared byte width LongueurVarDbf(j). N
                    ' values are right-aligned with leading spaces; C values are left-aligned with
                    ' trailing spaces.
                    BufferByte = New Byte(LongueurVarDbf(j) - 1) {}

                    ' Si la longueur de la chaine de caractère dépasse celle de la variable
                    If LongueurVar > LongueurVarDbf(j) Then

                        ReDim Preserve ValeurVar_Byte(LongueurVarDbf(j) - 1)

                        For k = 0 To UBound(ValeurVar_Byte)
                            BufferByte(k) = ValeurVar_Byte(k)
                        Next

                    Else
                        Select Case TypeVarDbf(j)

                            Case "N" ' si numérique

                                Decalage = LongueurVarDbf(j) - LongueurVar

                                ' Alignement à droite
                                For k = 0 To Decalage - 1
                                    BufferByte(k) = Asc(" ")
                                Next

                                For k = 0 To UBound(ValeurVar_Byte)
                                    BufferByte(Decalage + k) = ValeurVar_Byte(k)
                                Next

                            ' D values are copied without padding, so any unused bytes stay zero.
                            Case "D"

                                For k = 0 To UBound(ValeurVar_Byte)
                                    BufferByte(k) = ValeurVar_Byte(k)
                                Next

                            Case Else

                                For k = 0 To UBound(ValeurVar_Byte)
                                    BufferByte(k) = ValeurVar_Byte(k)
                                Next

                                For k = UBound(ValeurVar_Byte) + 1 To UBound(BufferByte)
                                    BufferByte(k) = Asc(" ")
                                Next

                        End Select

                    End If

                    Try
                        Select Case EncodageDBF
                            Case "", "DEFAULT"
                                BufferStr = Encoding.Default.GetString(BufferByte)
                            Case Else
                                BufferStr = Encoding.GetEncoding(EncodageDBF).GetString(BufferByte)
                        End Select
                    Catch
                        BufferStr = Encoding.Default.GetString(BufferByte)
                    End Try

                    LigneDbf = LigneDbf + BufferStr

                Next j

                SwDbf.Write(LigneDbf)

            End If

        Next i

        Form6.ProgressBar1.Value = Form6.ProgressBar1.Maximum
        Application.DoEvents()

        If Form6.CheckBox1.Checked = True Then

            ' Ajustement de la longueur des fichiers shapefile et index, en mots de 16 bits
            Writer.Seek(24, SeekOrigin.Begin)
            ' Byte 24 holds the file length in both files. With duplicates dropped, only Numero
            ' records were written, so the lengths written earlier from NombreEnregistrementsDBF
            ' are replaced. For 7 records the .shp becomes (100 + 196) / 2 = 148 words and the
            ' .shx becomes 50 + 28 = 78.
            ShapeSelection.EcrireBigEndian32(CInt((LongueurEnTeteShp + (28 * Numero)) / 2), TempBytes4)
            Writer.Write(TempBytes4)
            WriterShx.Seek(24, SeekOrigin.Begin)
            ShapeSelection.EcrireBigEndian32(50 + 4 * Numero, TempBytes4)
            WriterShx.Write(TempBytes4)

        End If

        ' Emprise générale des points écrits, à l'octet 36 des deux en-têtes
        Writer.Seek(36, SeekOrigin.Begin)
        WriterShx.Seek(36, SeekOrigin.Begin)
        For Each Borne As Double In {XminGlobal, YminGlobal, XmaxGlobal, YmaxGlobal}
            Writer.Write(Borne)
            WriterShx.Write(Borne)
        Next

        Writer.Close()
        WriterShx.Close()

        ' Dernier caractère du fichier dbf
        SwDbf.Write(Chr(26))

        ' The Chr(26) written just before this is the dBase end-of-file marker, and it must follow
        ' the last record.
        SwDbf.Close()
        SwDbf.Dispose()

        ' Récupération du fichier .prj s'il existe
        NomFichierPrj = RepertoireOrigine & "\" & NomFichierOrigine & ".prj"

        ' The .prj is looked up next to the source file and copied under the output name,
        ' overwriting any existing file.
        Dim YaFichierPrj As Object = New IO.FileInfo(NomFichierPrj).Exists
        NomFichierPrjShape = ""

        If YaFichierPrj = True Then
            NomFichierPrjShape = RepertoireSelection & NomBaseSortie & ".prj"
            ' Copier le fichier .prj du répertoire d'origine à celui du nouveau shape
            FileIO.FileSystem.CopyFile(NomFichierPrj, NomFichierPrjShape, True) ' True pour écrasement si le fichier existe
        End If

        ' Ecriture du fichier .cpg (lié au .dbf)

        SwCPG = New StreamWriter(RepertoireSelection & NomBaseSortie & ".cpg")
        ' The .cpg names the encoding of the .dbf text, so readers decode the file with the same
        ' code page.
        Try
            Select Case EncodageDBF
                Case "", "DEFAULT"
                    EncodageDBF = Encoding.Default.BodyName
                Case Else
                    BufferStr = Encoding.GetEncoding(EncodageDBF).BodyName
            End Select
        Catch
            EncodageDBF = Encoding.Default.BodyName
        End Try
        SwCPG.Write(EncodageDBF)

        SwCPG.Close()

        ' Affichage du total de points traités à l'écran

        ValeurVar = ShapeSelection.RechercheResource("T0192")
        MsgBox(ValeurVar & Str(NumeroEnreg) & ".", MsgBoxStyle.Information, "Eclats")

        Form6.Hide()
        Form6.Dispose()
        YaFichierDBF = False

        Form0.Show()

    End Sub

    '-------------------------------------------------------------------------------
    ' Routines pour la saisie des shapefiles à partir de fichiers tableur .csv ou
    ' de fichiers '.txt' avec variables séparés par virgule, point virgule, etc
    ' ou espace
    '-------------------------------------------------------------------------------

    Public Sub VersShapefileFichierTXTOuvrir()

        ShapeLecture.FichierTXT = VersShapefileFichierTXTNommer()
        If ShapeLecture.FichierTXT = "" Then
            Form6.Hide()
            Form6.Dispose()
            Form0.Show()
            Exit Sub
        End If
        RepertoireOrigine = IO.Path.GetDirectoryName(ShapeLecture.FichierTXT)
        NomFichierOrigine = IO.Path.GetFileNameWithoutExtension(ShapeLecture.FichierTXT)

        ' Sélection du répertoire où sera installé le série 'normalisée' par Libellés
        Dim FolderBrowserDialogCarto As New FolderBrowserDialog With {
            .ShowNewFolderButton = True,
            .RootFolder = Environment.SpecialFolder.Desktop,
            .Description = ShapeSelection.RechercheResource("T0185")
        }
        If FolderBrowserDialogCarto.ShowDialog() = DialogResult.OK Then
            RepertoireSelection = FolderBrowserDialogCarto.SelectedPath
            RepertoireSelection += "\"
        Else
            RepertoireSelection = ""
            Form6.Hide()
            Form6.Dispose()
            Form0.Show()
            Exit Sub
        End If

        If RepertoireSelection <> RepertoireOrigine & "\" _
            Then
            Dim Reponse = MsgBox(ShapeSelection.RechercheResource("T0186") & vbCrLf &
                                 RepertoireSelection & "  ?", MsgBoxStyle.YesNo, "Eclats")
            If Reponse = vbYes Then
                Do While IO.Directory.Exists(RepertoireSelection) = True
                    IO.Directory.Delete(RepertoireSelection, True)
                Loop
                Do Until IO.Directory.Exists(RepertoireSelection)
                    IO.Directory.CreateDirectory(RepertoireSelection)
                Loop
            End If
        End If

        Dim Texte$, PositionAntiSlash&

        Texte = ShapeLecture.FichierTXT
        Dim LongueurTexte& = Len(Texte)
        If LongueurTexte > 60 Then
            For i& = LongueurTexte To 1 Step -1
                If Mid(Texte, i, 1) = "\" Then
                    PositionAntiSlash = i
                    Exit For
                End If
            Next
            If PositionAntiSlash > 0 Then
                Texte = Mid(Texte, PositionAntiSlash)
            End If
            Texte = "..." & Texte
        End If

        Texte = ShapeSelection.RechercheResource("T0187") & Texte

        Form6.Label5.Text = Texte
        Form6.Label5.Show()
        Application.DoEvents()

        Form6.GroupBox2.Show()
        Form6.Panel1.Hide()
        Application.DoEvents()

        YaFichierDBF = False

    End Sub

    Public Function VersShapefileFichierTXTNommer() As String
        Dim TexteRetour As String = ""

        Dim OpenFileDialogTxt As New OpenFileDialog With {
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop),
            .FileName = "",
            .Filter = "Texte |*.txt;*.csv",
            .Title = ShapeSelection.RechercheResource("T0193")
        }

        If OpenFileDialogTxt.ShowDialog() = DialogResult.OK Then
            TexteRetour = OpenFileDialogTxt.FileName
        End If

        Return TexteRetour

    End Function

    ''' <summary>
    ''' This reads a delimited text file into NomVarDbf and TabDbf and fills the three column lists.
    ''' Setting YaFichierDBF to False makes DBF2SHP derive the field types and widths.
    ''' </summary>
    Public Sub VersShapefileFichierTXTLire(ByVal FichierTXT As String)

        Dim Chp As Integer
        Dim l As Long

        YaFichierDBF = False

        Dim TempStr1 As String
        Dim Separateur As String
        Dim Champs As Object
        Dim TempStr2 As String
        Dim Pos As Long
        Dim SommeValeursNoms As Long
        Dim NumLigne As Long
        Dim SaisieNumeriqueVariables As Boolean
        Dim SeparateurDecimal As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        ' Séparateur virgule, point virgule, tabulation, espace ou autre
        Separateur = ""
        If Form6.RadioButton1.Checked = True Then
            Separateur = ","
        End If
        If Form6.RadioButton2.Checked = True Then
            Separateur = ";"
        End If
        If Form6.RadioButton3.Checked = True Then
            Separateur = vbTab
        End If
        If Form6.RadioButton4.Checked = True Then
            Separateur = " "
        End If
        If Form6.RadioButton5.Checked = True Then
            Separateur = Form6.TextBox1.Text
        End If

        ' Première lecture pour connaitre le nombre de lignes et le nombre de variables

        NumLigne = 0

        Dim StreamReader = New System.IO.StreamReader(FichierTXT)

        Using StreamReader

            Do
                TempStr1 = StreamReader.ReadLine ' Lecture d'une ligne
                NumLigne += 1

                ' Lecture de la première ligne contenant les noms de variable
                If NumLigne = 1 Then

                    ' Converting to Char keeps only the first character of the separator, so a
                    ' longer custom separator splits on its first character alone.
                    Champs = TempStr1.Split(CType(Separateur, Char))
                    Chp = UBound(Champs)

                    ReDim NomVarDbf(Chp + 1)
                    For i As Long = 0 To Chp
                        TempStr2 = Champs(i)
                        TempStr2 = Trim(TempStr2)
                        TempStr2 = UCase(TempStr2)

                        ' Enlèvement éventuel des suffixes "_R_", "_Q_" ou "_N_" du fichier d'index

                        Pos = InStr(1, TempStr2, "_R_")
                        If Pos = 0 Then
                            Pos = InStr(1, TempStr2, "_Q_")
                        End If

                        If Pos = 0 Then
                            Pos = InStr(1, TempStr2, "_N_")
                        End If

                        If Pos > 0 Then
                            TempStr2 = Mid(TempStr2, 1, Pos - 1)
                            TempStr2 = Trim(TempStr2)
                        End If

                        NomVarDbf(i + 1) = TempStr2
                    Next

                End If

            Loop Until StreamReader.EndOfStream

        End Using

        ' Si la première ligne contient des valeurs numériques, les variables sont nommées Var1, Var2...
        Chp += 1
        SaisieNumeriqueVariables = False
        SommeValeursNoms = 0
        For i = 2 To Chp
            SommeValeursNoms += Val(NomVarDbf(i))
        Next

        If SommeValeursNoms <> 0 Then
            SaisieNumeriqueVariables = True
            For i = 1 To Chp
                NomVarDbf(i) = "Var" & i.ToString
            Next
        End If

        ' Création du tableau pour récupérer les valeurs

        ReDim TabDbf(Chp, NumLigne)
        ReDim LongueurVarDbf(Chp)
        ReDim TypeVarDbf(Chp)

        ' Remplir la première ligne du Dbf avec les noms de variable
        For j = 1 To Chp
            TabDbf(j, 0) = NomVarDbf(j)
        Next

        NumLigne = 0
        NombreEnregistrementsDBF = 0  'initialisation du nombre d'enregistrements valables

        ' Ouverture pour lecture

        Dim StreamReader1 = New System.IO.StreamReader(FichierTXT)

        Using StreamReader1

            Do
                TempStr1 = StreamReader1.ReadLine
                ' Fields beyond the first Chp are ignored.
                Champs = TempStr1.Split(CType(Separateur, Char))
                NumLigne += 1

                ' Traitement des enregistrements sans la première ligne contenant les noms de variables
                If NumLigne <> 1 OrElse SaisieNumeriqueVariables = True Then

                    ' Une ligne contenant une valeur manquante est ignorée

                    For i = 1 To Chp
                        TempStr2 = CType(Champs(i - 1), String)
                        TempStr2 = Trim(TempStr2)
                        TempStr2 = UCase(TempStr2)
                        ' The current culture's decimal separator is replaced by ".", so that Val
                        ' later reads "12,5" as 12.5 under a culture that uses a comma.
                        TempStr2 = Replace(TempStr2, SeparateurDecimal, ".")

                        ' A single missing or error marker in any of the first Chp fields drops
                        ' the whole line. Continue Do jumps to the next line, and
                        ' NombreEnregistrementsDBF counts only the kept lines.
                        Select Case TempStr2
                            Case ""
                                Continue Do
                            Case "•"
                                Continue Do
                            Case "-999999"
                                Continue Do
                            Case "x"
                                Continue Do
                            Case "X"
                                Continue Do
                            Case " "
                                Continue Do
                            Case "¥"
                                Continue Do
                            Case "#####"
                                Continue Do
                            Case "#DIV/0!"
                                Continue Do
                            Case "#N/A"
                                Continue Do
                            Case "N/A"
                                Continue Do
                            Case "NA"
                                Continue Do
                            Case "#NOM?"
                                Continue Do
                            Case "#NOMBRE!"
                                Continue Do
                            Case "#NULL!"
                                Continue Do
                            Case "#REF!"
                                Continue Do
                            Case "#VALEUR!"
                                Continue Do
                        End Select

                    Next

                    NombreEnregistrementsDBF += 1

                    For j = 1 To Chp
                        TempStr2 = CType(Champs(j - 1), String)
                        TempStr2 = Trim(TempStr2)
                        TempStr2 = UCase(TempStr2)
                        TempStr2 = Replace(TempStr2, SeparateurDecimal, ".")

                        TabDbf(j, NombreEnregistrementsDBF) = TempStr2

                    Next

                End If

            Loop Until StreamReader1.EndOfStream

        End Using

        ' Affichage des variables dans les ListBox

        Form6.ListBox2.Items.Clear()
        Form6.ListBox3.Items.Clear()
        Form6.ListBox1.Items.Clear()

        For l = 1 To Chp

            If NomVarDbf(l) = "" Then
                NomVarDbf(l) = "X"
            End If

            Form6.ListBox2.Items.Add(NomVarDbf(l))
            Form6.ListBox3.Items.Add(NomVarDbf(l))
            Form6.ListBox1.Items.Add(NomVarDbf(l))
        Next

        Form6.GroupBox3.Visible = True
        Form6.ListBox2.Visible = True
        Form6.ListBox3.Visible = True
        Form6.ListBox1.Visible = True
        Form6.Label2.Show()

        Form6.Show()

        ' This is set last, so DBF2SHP and NombreDecimaleMax use the column count of this file.
        NombreDeVariablesDbf = Chp

        Exit Sub

    End Sub

    ''' <summary>
    ''' This returns the largest number of characters after the first "." (or the first "," when
    ''' there is no ".") across all records of a column. "12.345" gives 6 - 3 = 3, and a value with
    ''' neither separator gives 0.
    ''' </summary>
    Private Function NombreDecimaleMax(PositionVariable As Long) As Long

        Dim i As Long
        Dim Longueur As Long
        Dim LongueurMax As Integer
        Dim Valeur As String
        Dim PositionPoint As Long

        LongueurMax = 0
        ' Recherche de la précision décimale max
        For i = 1 To NombreEnregistrementsDBF
            Valeur = TabDbf(PositionVariable, i)
            Longueur = Len(Valeur)
            PositionPoint = InStr(Valeur, ".")
            If PositionPoint <= 0 Then
                PositionPoint = InStr(Valeur, ",")
            End If

            If PositionPoint > 0 Then
                Longueur -= PositionPoint
            Else
                Longueur = 0

            End If
            LongueurMax = Math.Max(LongueurMax, Longueur)

        Next

        Return LongueurMax

    End Function

End Module
