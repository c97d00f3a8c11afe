Imports System.IO

Partial Module Module2
    ''' <summary>
    ''' One ring. Coord holds NumCoord + 1 points, the last repeating the first so the ring is
    ''' closed. In arrays of this type, element 0 only carries the number of stored rings in its
    ''' NumCoord. NbPolygons is the part count of the source record.
    ''' </summary>
    Public Structure UnPolygone
        Dim Iden As String
        Dim NumCoord As Long
        Dim NbPolygons As Long
        Dim Coord() As PointF
    End Structure
    Public PolygonesRegionSelect() As UnPolygone
    Public PolygonesRegionATester(100000) As UnPolygone
    Public PathRegionSelect As New System.Drawing.Drawing2D.GraphicsPath
    ''' <summary>
    ''' 2955 is also the constant that flips y in LireElementSHPATester, so the bitmap size and that
    ''' constant must change together.
    ''' </summary>
    Public CarteBitmap = New Bitmap(2955, 2955)
    Public AffichageCarte = Graphics.FromImage(CarteBitmap)
    Public DossierBaseCarto As String
    Public ListIdentifiantsSelect(1) As String
    Public TabListeCarto() As String

    Public NumBaseCarto As Long
    Public Minx1 As Double, Maxx1 As Double, Miny1 As Double, Maxy1 As Double
    Public EtendueX1 As Double, EtendueY1 As Double, FacteurX1 As Double, FacteurY1 As Double, Facteur1 As Double
    Public Minx2 As Double, Maxx2 As Double, Miny2 As Double
    Public MargeX2 As Double
    Public NumIdentifiantsSelect As Long

    Public NombreEnregistrementsSelectionnesFinal As Long

    Public StartDate As DateTime = DateTime.UtcNow
    Public EndDate As DateTime = DateTime.UtcNow
    Public TimeDifference As TimeSpan = StartDate - EndDate

    Public TerminerMaintenant As Boolean = False

    Public IdentifiantEnCours As String, DernierIdentifiantSelectionne As String    'exclusivement pour l'extraction en liste de codes
    Public TabPathRegionSelect() As System.Drawing.Drawing2D.GraphicsPath, ShapeTypeNew As Long
    Public FauxType As String = ""

    ''' <summary>
    ''' Reads the area layer chosen in ListBox1 and stores the rings of records whose key field
    ''' (ListBox2) equals one of SelectedItems(1 to kItems). A record that throws is skipped.
    ''' </summary>
    Private Sub LireSHPselect(SelectedItems() As String, kItems As Long)
        Dim Meansum As Object = 0
        FauxType = ""
        ReDim PolygonesRegionSelect(10000)
        PolygonesRegionSelect(0).NumCoord = 0
        Dim IdenPoly As String

        Dim FileStreamSHX As FileStream = Nothing
        Dim BinaryReaderSHP As BinaryReader = Nothing

        Dim FileStreamSHP As FileStream = Nothing
        Dim BinaryReaderSHX As BinaryReader = Nothing

        Dim NumberShapeType As Long, LongueurFichierSHP As Long, nUnitesEnCours As Long

        NomFichierShp = DossierBaseCarto + "\" + Form5.ListBox1.SelectedItem + ".shp"          'fichier *.shp
        NomFichierShx = DossierBaseCarto + "\" + Form5.ListBox1.SelectedItem + ".shx"          'fichier *.shx

        InitialiserSHX_SHP(NomFichierShp, FileStreamSHP, NomFichierShx, FileStreamSHX, BinaryReaderSHX, BinaryReaderSHP, NumberShapeType, LongueurFichierSHP)
        ' Header shape types 1 (point), 3 (polyline), 5 (polygon), 13 (polyline Z), 15 (polygon Z)
        ' and 25 (polygon M) pass. The listed others stop the run with a message.
        Select Case NumberShapeType
            Case 1, 3, 5, 13, 15, 25
                nUnitesEnCours = 0
            Case 8
                FauxType = "8 MultiPoint"
            Case 11
                FauxType = "11 PointZ"
            Case 18
                FauxType = "18 MultiPointZ"
            Case 21
                FauxType = "21 PointM"
            Case 23
                FauxType = "23 PolyLineM"
            Case 28
                FauxType = "28 MultiPointM"
            Case 31
                FauxType = "31 MultiPatch"
        End Select
        If FauxType <> "" Then
            MsgBox(RechercheResource("T0182") & FauxType & vbCrLf & vbCrLf & RechercheResource("T0226"), vbCritical, "Eclats")
            FermerStreamsSHX(FileStreamSHX, BinaryReaderSHX)
            FermerStreamsSHP(FileStreamSHP, BinaryReaderSHP)
            InitCroisementShapefiles()
            Exit Sub
        End If

        Dim NumChamp As Long = Form5.ListBox2.SelectedIndex + 1          'extrait de la liste du champ clé de la base DBF à tester
        Dim Keep As Boolean = False

        ' DBF row i and SHX entry i are read in lockstep, so the attribute table must have the
        ' same record order and count as the index file. TabDbf must already hold this layer's
        ' DBF.
        For i As Long = 1 To NombreEnregistrementsDBF
            IdenPoly = TabDbf(NumChamp, i)
            Keep = False
            For r As Long = 1 To kItems
                ' The comparison is exact and case-sensitive. Keep starts False for every record.
                If TabDbf(NumChamp, i) = SelectedItems(r) Then
                    Keep = True
                    Exit For
                End If
            Next

            Dim PositionEnregistrement As Long
            Try
                ' The SHX entry gives the record's byte position. The SHP record header then holds
                ' the record number and the content length, big-endian, followed by the shape type
                ' in little-endian, which LireElementSHPselect reads.
                Dim PositionEnregistrementMots As Long = BigEndian32(BinaryReaderSHX.ReadBytes(4))
                PositionEnregistrement = PositionEnregistrementMots * 2
                Dim LongueurEnregistrement As Long = BigEndian32(BinaryReaderSHX.ReadBytes(4))
                LongueurEnregistrement *= 2
                BinaryReaderSHP.BaseStream.Seek(PositionEnregistrement, SeekOrigin.Begin)
                Dim NumeroEnregistrementShp As Long = BigEndian32(BinaryReaderSHP.ReadBytes(4))
                Dim LongueurEnregistrement2 As Long = BigEndian32(BinaryReaderSHP.ReadBytes(4))
                LongueurEnregistrement2 *= 2
                Meansum += LongueurEnregistrement2
                LireElementSHPselect(BinaryReaderSHP, NumberShapeType, nUnitesEnCours, PolygonesRegionSelect, Keep, IdenPoly)

            Catch ex As Exception

            End Try

        Next
        FermerStreamsSHX(FileStreamSHX, BinaryReaderSHX)
        FermerStreamsSHP(FileStreamSHP, BinaryReaderSHP)

    End Sub

    ''' <summary>
    ''' Runs a whole extraction. It outlines the checked codes of the area layer, tests the other
    ''' layer against them, then writes the contained elements and the chosen areas, in that order.
    ''' </summary>
    Public Sub FormerRegionSelection()
        Dim PenSurlignage As Object = New Pen(Brushes.Yellow) With {.Width = 4}

        Dim NombreElementsCoches As Long

        ' The array is 1-based and index 0 stays empty. NombreElementsCoches ends equal to the number of
        ' checked codes and is passed as kItems.
        Dim ListElementsCoches(Form5.CheckedListBox1.CheckedItems.Count) As String
        NombreElementsCoches = 0

        For Each itemChecked In Form5.CheckedListBox1.CheckedItems             'extrait de la liste du champ à faire figurer un motif
            NombreElementsCoches += 1
            ListElementsCoches(NombreElementsCoches) = itemChecked.ToString
        Next

        LireSHPselect(ListElementsCoches, NombreElementsCoches)
        ' A rejected shape type has already been reported and the state reset.
        If FauxType <> "" Then Exit Sub
        ' LireSHPselect stores outlines in file units, and they go through
        ' RecalculerCoordonneesPolygonesRegionSelect before paths are built. Tested shapes are
        ' converted while they are read.
        RecalculerCoordonneesPolygonesRegionSelect()

        ' This local hides the module-level PathRegionSelect. InitCroisementShapefiles resets only
        ' the module-level one.
        Dim PathRegionSelect As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
        Dim NombreElementsSelect As Long = PolygonesRegionSelect(0).NumCoord
        ReDim TabPathRegionSelect(NombreElementsSelect)
        For i As Long = 1 To NombreElementsSelect
            PathRegionSelect.Reset()
            PathRegionSelect.AddPolygon(PolygonesRegionSelect(i).Coord)
            ' Clone is needed because PathRegionSelect is reset and reused for every outline.
            ' Without it all entries would be the same path.
            TabPathRegionSelect(i) = PathRegionSelect.Clone
            AffichageCarte.DrawPath(PenSurlignage, PathRegionSelect)
            Form5.PictureBox2.Image = CarteBitmap
            Form5.PictureBox2.Show()
            Form5.Label7.Show()
        Next

        Dim ListNewIdentifiantsSelect() As String
        ' After SelectInShp, NumIdentifiantsSelect is read as the number of codes in
        ' ListIdentifiantsSelect, so it starts at zero.
        NumIdentifiantsSelect = 0
        SelectInShp()
        Dim IdenSelect As String = ""
        If FauxType = "" Then
            Dim IdenPolyTemp As String
            ReDim ListNewIdentifiantsSelect(NumIdentifiantsSelect)
            Dim JSelect As Long = 0
            IdenSelect = ""
            ' Codes found in the tested layer can repeat, and each is kept once in first-seen
            ' order. A code is stored with a "**" prefix, searched for in the accumulated string
            ' with "**" after it too, so that A is not taken for a part of AB, and stripped again
            ' below by Mid(..., 3). Example: A, B, A gives JSelect = 2 with A and B.
            For i As Long = 1 To NumIdentifiantsSelect
                IdenPolyTemp = "**" & ListIdentifiantsSelect(i)
                If InStr(1, IdenSelect & "**", IdenPolyTemp & "**") = 0 Then
                    JSelect += 1
                    ListNewIdentifiantsSelect(JSelect) = IdenPolyTemp
                    IdenSelect = IdenSelect & "**" & IdenPolyTemp
                End If
            Next
            ReDim ListIdentifiantsSelect(JSelect)
            For i As Long = 1 To JSelect
                IdenPolyTemp = ListNewIdentifiantsSelect(i)
                If Len(IdenPolyTemp) > 2 Then ListIdentifiantsSelect(i) = Mid(ListNewIdentifiantsSelect(i), 3)
            Next
            NumIdentifiantsSelect = JSelect
            Dim Nlist1 As Long = 0

            ' TabDbf still holds the tested layer's table loaded by SelectInShp, and this
            ' extraction reads it by row number.
            ExtraireSHP_DBF_GEO(Form5.ListBox3.SelectedItem.ToString, "ELEMENTS_INCLUS", EncodageDBF, Nlist1)
            Form5.Button1.Show()
            Application.DoEvents()
            ' When no code is kept, the extraction stops, the tool form is closed and the home
            ' form shown.
            If Nlist1 = 0 Then Form5.Hide() : Form5.Dispose() : Form0.Show() : Application.DoEvents() : Exit Sub

            Dim NomCouverture As String = Form5.ListBox1.SelectedItem

            ' The area layer's DBF must be loaded before the second extraction, because
            ' ExtraireSHP_DBF_GEO and RetenirEnregistrementGEO read the global TabDbf by row
            ' number. Its own .cpg gives its encoding.
            LireCPG(DossierBaseCarto & "\" & NomCouverture & ".cpg", EncodageDBF)
            LireDBF(DossierBaseCarto & "\" & NomCouverture & ".dbf", EncodageDBF)
            NumIdentifiantsSelect = 0
            ReDim ListIdentifiantsSelect(0)
            For Each item In Form5.CheckedListBox1.CheckedItems             ' ajout par défaut de liste anonyme
                NumIdentifiantsSelect += 1
                ReDim Preserve ListIdentifiantsSelect(NumIdentifiantsSelect)
                ListIdentifiantsSelect(NumIdentifiantsSelect) = item.ToString
            Next

            ExtraireSHP_DBF_GEO(Form5.ListBox1.SelectedItem.ToString, "ELEMENTS_INCLUANTS", EncodageDBF, Nlist1)
            If Nlist1 = 0 Then Form5.Hide() : Form5.Dispose() : Form0.Show() : Application.DoEvents() : Exit Sub
            Dim MsgResultat As String = RechercheResource("T0142") & vbCrLf                             'extraction réussie
            MsgResultat = MsgResultat & DossierBaseCarto & RechercheResource("T0059") & vbCrLf & vbCrLf  'extraction des fichiers dans
            MsgResultat = MsgResultat & RechercheResource("T0143") & vbCrLf                              'Elements retenus pour la sélection
            MsgResultat = MsgResultat & RechercheResource("T0144") & Form5.ListBox1.SelectedItem.ToString & ".shp" & vbCrLf
            MsgResultat = MsgResultat & RechercheResource("T0145") & Form5.ListBox3.SelectedItem.ToString & ".shp"
            MsgResultat = MsgResultat & vbCrLf & vbCrLf & vbCrLf & RechercheResource("T0034") & TimeString
            MsgBox(MsgResultat, vbInformation, "Eclats")        'fin de l'extraction SHP et DBF
            InitCroisementShapefiles()   'RAZ et retour au formulaire des accueil
        End If
    End Sub

    ''' <summary>
    ''' Resets the selection state and the drawing surface for a new run, replacing the bitmap with
    ''' a fresh 2955 × 2955 one.
    ''' </summary>
    Public Sub InitCroisementShapefiles()
        DossierBaseCarto = ""
        ReDim TabListeCarto(0)
        NumBaseCarto = 0
        ReDim PolygonesRegionSelect(0)
        CarteBitmap = Nothing
        AffichageCarte = Nothing
        CarteBitmap = New Bitmap(2955, 2955)
        AffichageCarte = Graphics.FromImage(CarteBitmap)
        ReDim ListIdentifiantsSelect(0)
        NumIdentifiantsSelect = 0
        PathRegionSelect.Reset()
        'On peut remonter à Form0 et retourner à la page d'accueil
    End Sub

    ''' <summary>
    ''' Returns "" when the dialog is cancelled. A chosen folder that does not exist is created.
    ''' </summary>
    Public Function SelectionBaseCarto() As String
        SelectionBaseCarto = ""
        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog
        fbd.ShowNewFolderButton = False
        fbd.RootFolder = Environment.SpecialFolder.Desktop
        fbd.Description = RechercheResource("T0141")
        If fbd.ShowDialog = DialogResult.OK Then
            SelectionBaseCarto = fbd.SelectedPath
        Else
            MsgBox(RechercheResource("T0140"), vbCritical, "Eclats")  'Répertoire invalide,   Veuillez choisir une base cartographique.
            Exit Function
        End If

        If Not System.IO.Directory.Exists(SelectionBaseCarto) Then
            System.IO.Directory.CreateDirectory(SelectionBaseCarto)
        End If

    End Function

    ''' <summary>
    ''' A .shp is listed only when its .dbf and .shx exist beside it. Otherwise a warning names the
    ''' missing file and the layer is skipped. The same names fill ListBox1 (areas) and ListBox3
    ''' (tested layer).
    ''' </summary>
    Public Sub ListerFichiersBaseCarto()
        Dim MsgResultat1 As String = RechercheResource("T0127")        '"Attention le fichier suivant est absent : " & vbCrLf & NomFichierDbf & vbCrLf
        Dim MsgResultat2 As String = RechercheResource("T0128")
        Dim MsgResultat3 As String = RechercheResource("T0129")        'Ou vous n'avez pas les droits en lecture pour le répertoire
        Dim MsgResultat4 As String = RechercheResource("T0225")
        Dim NomFichier As String
        Dim Extension1 As String, AvantDernierPoint As Long

        Dim TestFichier As Object = New System.IO.DirectoryInfo(DossierBaseCarto).GetFiles()
        NumBaseCarto = 0
        For Each fichier As Object In TestFichier
            'extrait la couche type SHP préalable à la seconde extension retenue
            Extension1 = UCase(System.IO.Path.GetExtension(fichier.name))
            If Extension1 = ".SHP" Then
                NomFichier = fichier.Name
                ' The short name is everything before the first ".SHP" in the upper-cased name, so
                ' "Roads.shp" gives "Roads".
                AvantDernierPoint = InStr(1, UCase(NomFichier), Extension1) - 1
                NomCourtFichierEntree = Mid(NomFichier, 1, AvantDernierPoint)
                NomFichierShp = DossierBaseCarto & "\" & NomCourtFichierEntree & ".shp"            'fichier *.shp
                NomFichierDbf = DossierBaseCarto & "\" & NomCourtFichierEntree & ".dbf"            'fichier *.dbf
                NomFichierShx = DossierBaseCarto & "\" & NomCourtFichierEntree & ".shx"            'fichier *.shx

                Dim YaFichierDbf As Object = New System.IO.FileInfo(NomFichierDbf).Exists
                Dim YaFichierShx As Object = New System.IO.FileInfo(NomFichierShx).Exists
                If YaFichierDbf = False Then
                    MsgBox(MsgResultat1 & vbCrLf & NomFichierDbf & vbCrLf & vbCrLf & MsgResultat2 & vbCrLf & NomFichierShp & vbCrLf & vbCrLf & MsgResultat3 & vbCrLf & DossierBaseCarto & " ." & vbCrLf & vbCrLf & MsgResultat4, vbExclamation, "Eclats")
                ElseIf YaFichierShx = False Then
                    MsgBox(MsgResultat1 & vbCrLf & NomFichierShx & vbCrLf & vbCrLf & MsgResultat2 & vbCrLf & NomFichierShp & vbCrLf & vbCrLf & MsgResultat3 & vbCrLf & DossierBaseCarto & " ." & vbCrLf & vbCrLf & MsgResultat4, vbExclamation, "Eclats")
                Else
                    NumBaseCarto += 1
                    ReDim Preserve TabListeCarto(NumBaseCarto)
                    TabListeCarto(NumBaseCarto) = NomCourtFichierEntree
                End If
            End If
        Next 'fin boucle de création de la liste des fichiers SHP acceptés
        Form5.ListBox1.Items.Clear()        'vide la liste des fichiers SHP
        Form5.ListBox3.Items.Clear()
        For i As Long = 1 To NumBaseCarto
            If TabListeCarto(i) = "" Then TabListeCarto(i) = "X"
            Form5.ListBox1.Items.Add(TabListeCarto(i))   'ajout à la liste des couches à sélectionner la première
            Form5.ListBox3.Items.Add(TabListeCarto(i))
        Next
        ' Setting Sorted after filling also sorts the items already added.
        Form5.ListBox1.Sorted = True        'nomme le résultat par ordre alphabétique
        Form5.ListBox3.Sorted = True
        Form5.Label20.Show()
        Form5.Panel1.Show()     'le panel offre la possibilité d'identification des variables des fichiers SHP potentiels
        Form5.Label1.Show()
        Form5.ListBox1.Show()

        Form5.Label6.Show()
        Form5.Panel2.Show()     'le panel offre la possibilité d'identification des variables des fichiers SHP potentiels
        Form5.Label9.Show()
        Form5.ListBox3.Show()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Shapefile headers store these integers big-endian, and BitConverter reads little-endian
    ''' here, so the bytes are reversed first. Example: 00 00 00 32 gives 50. The array passed in is
    ''' reversed in place.
    ''' </summary>
    Private Function BigEndian32(ByVal ChaineBytes() As Byte) As Long
        Array.Reverse(ChaineBytes)
        BigEndian32 = BitConverter.ToInt32(ChaineBytes, 0)
    End Function

    ''' <summary>
    ''' Rejects counts that cannot fit before arrays are sized from them. Each part index takes 4
    ''' bytes and each point 16 (two doubles). Example: 2 parts and 10 points need 8 + 160 = 168
    ''' bytes. The limit is the end of the file, not the end of the record.
    ''' </summary>
    Private Sub VerifierTailleEnregistrement(ByVal BinaryReaderSHP As BinaryReader, ByVal NumParts As Long, ByVal NombrePoints As Long)
        Dim OctetsRestants As Long = BinaryReaderSHP.BaseStream.Length - BinaryReaderSHP.BaseStream.Position
        If NumParts < 0 OrElse NombrePoints < 0 OrElse NumParts * 4 + NombrePoints * 16 > OctetsRestants Then
            Throw New InvalidDataException("Enregistrement SHP incohérent.")
        End If
    End Sub

    ''' <summary>
    ''' Part start indices must lie between 0 and NumFinalPoint and never decrease. Two equal starts
    ''' give an empty part whose ring has NumCoord 0.
    ''' </summary>
    Private Sub VerifierIndexParties(ByVal Parts() As Long, ByVal NumParts As Long, ByVal NombrePoints As Long)
        For m As Long = 1 To NumParts
            If Parts(m) < 0 OrElse Parts(m) > NombrePoints OrElse (m > 1 AndAlso Parts(m) < Parts(m - 1)) Then
                Throw New InvalidDataException("Enregistrement SHP incohérent.")
            End If
        Next
    End Sub
    Private Sub LireElementSHPselect(ByVal BinaryReaderSHP As BinaryReader, ByVal ShapeType As Long, ByRef nUnitesEnCours As Long, ByRef PolygonesRegionSelect() As UnPolygone, ByRef Ajouter As Boolean, ByVal IdenPolygone As String)
        '31/05/23 'Ajout du champ Ajouter pour contrôler l'alimentation du tableau des coordonnées
        ShapeTypeNew = BinaryReaderSHP.ReadInt32()           'lecture du shape type, donc de l'indicateur de polygone
        If ShapeTypeNew = 0 Then Exit Sub       'l'enregistrement ne comporte aucun coordonnée
        ' Every record must have the shape type of the file header.
        If ShapeTypeNew <> ShapeType Then
            MsgBox(RechercheResource("T0130") & vbCrLf & vbCrLf & RechercheResource("T0161"), vbCritical, "Eclats")     'Erreur, le type polygonal est incompatible,      Edition interrompue.
            Form5.Hide()        'masque la feuille des outils
            Form5.Dispose()     'Supprimer le formulaire
            Form0.Show()         'et on recommence l'édition
            Exit Sub
        End If

        Dim NombrePoints As Long
        Dim NumParts As Long, Parts() As Long, NumCoord As Long
        FauxType = ""
        Select Case ShapeTypeNew
            Case 3, 5, 13, 15, 25
                ' These 32 bytes are the record's bounding box, four doubles.
                BinaryReaderSHP.ReadBytes(32)                  'les coordonnées mini et maxi rectangulaire et le nombre de points ne sont pas utiles dans notre travail

                NumParts = BinaryReaderSHP.ReadInt32()        'Numbre de polygones
                ' Despite its name, this is the record's total point count. The last part ends at
                ' NombrePoints - 1 because indices are zero-based. Example: starts 0 and 5 with 9
                ' points give parts 0-4 and 5-8.
                NombrePoints = BinaryReaderSHP.ReadInt32()          'extrait le dernier point lu
                VerifierTailleEnregistrement(BinaryReaderSHP, NumParts, NombrePoints)
                ReDim Parts(NumParts)                         'Number of points for each Polygon

                Dim FinalPoint(NumParts) As Long
                'etablir la liste des points les uns à la suite des autres
                For m As Long = 1 To NumParts
                    Parts(m) = BinaryReaderSHP.ReadInt32()           'recupère First Index
                Next
                VerifierIndexParties(Parts, NumParts, NombrePoints)
                For m As Long = 1 To NumParts - 1
                    FinalPoint(m) = Parts(m + 1) - 1
                Next
                FinalPoint(NumParts) = NombrePoints - 1
                'lecture de crddonnées de chaque partie de la base multifacette
                For IpLines As Long = 1 To NumParts
                    NumCoord = FinalPoint(IpLines) - Parts(IpLines) + 1
                    If Ajouter = False Then 'il ne faut pas inclure la forme à la liste de celles à sélectionner
                        BinaryReaderSHP.ReadBytes(NumCoord * 8)
                    Else
                        Dim IpolygCoord As Long = PolygonesRegionSelect(0).NumCoord + 1
                        ' The array grows by 10000 slots when full.
                        If IpolygCoord > UBound(PolygonesRegionSelect) Then
                            ReDim Preserve PolygonesRegionSelect(UBound(PolygonesRegionSelect) + 10000)
                        End If
                        ' There is one slot more than the point count, and the extra slot gets a
                        ' copy of the first point to close the ring. Example: 5 points fill slots
                        ' 0 to 4 and slot 5 repeats slot 0.
                        ReDim Preserve PolygonesRegionSelect(IpolygCoord).Coord(NumCoord)
                        Dim NumPoint As Long = -1
                        For j As Long = Parts(IpLines) To FinalPoint(IpLines)
                            NumPoint += 1
                            PolygonesRegionSelect(IpolygCoord).Coord(NumPoint).X = BinaryReaderSHP.ReadDouble()           'extrait les coordonnées x
                            PolygonesRegionSelect(IpolygCoord).Coord(NumPoint).Y = BinaryReaderSHP.ReadDouble()           'extrait les coordonnées y
                        Next
                        PolygonesRegionSelect(IpolygCoord).Coord(NumCoord).X = PolygonesRegionSelect(IpolygCoord).Coord(0).X
                        PolygonesRegionSelect(IpolygCoord).Coord(NumCoord).Y = PolygonesRegionSelect(IpolygCoord).Coord(0).Y
                        PolygonesRegionSelect(IpolygCoord).NumCoord = NumCoord
                        PolygonesRegionSelect(IpolygCoord).Iden = IdenPolygone
                        PolygonesRegionSelect(0).NumCoord = IpolygCoord
                    End If
                Next
            Case 8
                FauxType = "8 MultiPoint"

            Case 11
                FauxType = "11 PointZ"

            Case 18
                FauxType = "18 MultiPointZ"
            Case 21
                FauxType = "21 PointM"
            Case 23
                FauxType = "23 PolyLineM"

            Case 28
                FauxType = "28 MultiPointM"
            Case 31
                FauxType = "31 MultiPatch"
        End Select

        If FauxType <> "" Then
            MsgBox(RechercheResource("T0182") & FauxType & vbCrLf & vbCrLf & RechercheResource("T0226"), vbCritical, "Eclats") 'Erreur   Le type de shape |  n'est pas accepté par l'application.  Votre travail d'édition va être interrompu."
            Form5.Hide()        'masque la feuille des outils
            Form5.Dispose()     'Supprimer le formulaire
            Form0.Show()         'et on recommence l'édition
            Exit Sub
        End If
        ' Ajouter is the caller's Keep passed ByRef. Clearing it here makes the next DBF row start
        ' unmarked.
        Ajouter = False             'seul le premier champ contient les coordonnées du polygone considéré isolément

    End Sub

    Private Sub LireElementSHPATester(ByVal BinaryReaderSHP As BinaryReader, ByVal ShapeType As Long, IdenPolygone As String)
        ShapeTypeNew = BinaryReaderSHP.ReadInt32()           'lecture du shape type, donc de l'indicateur de polygone
        If ShapeTypeNew = 0 Then Exit Sub       'l'enregistrement ne comporte aucun coordonnée
        If ShapeTypeNew <> ShapeType Then
            MsgBox(RechercheResource("T0130") & vbCrLf & vbCrLf & RechercheResource("T0161"), vbCritical, "Eclats") 'Erreur, le type polygonal est incompatible,      Edition interrompue.
            Form5.Hide()        'masque la feuille des outils
            Form5.Dispose()     'Supprimer le formulaire
            Form0.Show()         'et on recommence l'édition
            Exit Sub
        End If

        Dim PointLngX As Double, PointLatY As Double, NombrePoints As Long
        Dim NumParts As Long, Parts() As Long, IpolygCoord As Long, NumCoord1 As Long
        'il y a controle pour n'importe quel type de base shape
        FauxType = ""
        Select Case ShapeTypeNew
            Case 1
                IpolygCoord = PolygonesRegionATester(0).NumCoord + 1
                If IpolygCoord > UBound(PolygonesRegionATester) Then                        'on dimensionne à de nouvelles valeurs
                    ReDim Preserve PolygonesRegionATester(UBound(PolygonesRegionATester) + 10000)
                End If
                With PolygonesRegionATester(IpolygCoord)
                    PointLngX = BinaryReaderSHP.ReadDouble()           'extrait les coordonnées x
                    PointLatY = BinaryReaderSHP.ReadDouble()           'extrait les coordonnées y

                    ' Conversion to bitmap pixels: x' = (x - Minx1) * Facteur1 + MargeX2 and y'
                    ' = 2955 - (y - Miny1) * Facteur1 - Miny2. The y axis is flipped because pixel
                    ' rows grow downward. Example: Minx1 = 100, Facteur1 = 2 and x = 150 give 100
                    ' + MargeX2.
                    PointLngX = (PointLngX - Minx1) * Facteur1
                    PointLatY = (PointLatY - Miny1) * Facteur1

                    PointLatY = (PointLatY * -1) + 2955
                    PointLngX += MargeX2
                    PointLatY -= Miny2

                    ' For a point, the only coordinate is stored in Coord(1), and Coord(0) stays
                    ' at 0,0.
                    ReDim Preserve .Coord(1)
                    PolygonesRegionATester(IpolygCoord).Coord(1).X = PointLngX
                    PolygonesRegionATester(IpolygCoord).Coord(1).Y = PointLatY
                    PolygonesRegionATester(IpolygCoord).NumCoord = 1
                    PolygonesRegionATester(IpolygCoord).Iden = IdenPolygone
                    PolygonesRegionATester(IpolygCoord).NbPolygons = 1
                    PolygonesRegionATester(0).NumCoord += 1
                End With

            Case 3, 5, 13, 15, 25
                BinaryReaderSHP.ReadBytes(32)                  'les coordonnées mini et maxi rectangulaire et le nombre de points ne sont pas utiles dans notre travail

                NumParts = BinaryReaderSHP.ReadInt32()        'Numbre de polygones
                NombrePoints = BinaryReaderSHP.ReadInt32()          'extrait le dernier point lu
                VerifierTailleEnregistrement(BinaryReaderSHP, NumParts, NombrePoints)
                ReDim Parts(NumParts)                         'Number of points for each Polygon

                Dim FinalPoint(NumParts) As Long
                'etablir la liste des points les uns à la suite des autres
                For m As Long = 1 To NumParts
                    Parts(m) = BinaryReaderSHP.ReadInt32()           'recupère First Index
                Next
                VerifierIndexParties(Parts, NumParts, NombrePoints)
                For m As Long = 1 To NumParts - 1
                    FinalPoint(m) = Parts(m + 1) - 1
                Next

                FinalPoint(NumParts) = NombrePoints - 1

                'lecture de crddonnées de chaque partie de la base multifacette
                For IpLines As Long = 1 To NumParts
                    NumCoord1 = FinalPoint(IpLines) - Parts(IpLines) + 1
                    IpolygCoord = PolygonesRegionATester(0).NumCoord + 1
                    If IpolygCoord > UBound(PolygonesRegionATester) Then           'on dimensionne à de nouvelles valeurs
                        ReDim Preserve PolygonesRegionATester(UBound(PolygonesRegionATester) + 10000)
                    End If
                    With PolygonesRegionATester(IpolygCoord)
                        ' As for the selected outlines, one extra slot closes the ring.
                        ReDim Preserve .Coord(NumCoord1)
                        Dim NumPoint As Long = -1
                        For j As Long = Parts(IpLines) To FinalPoint(IpLines)
                            NumPoint += 1
                            PointLngX = BinaryReaderSHP.ReadDouble()           'extrait les coordonnées x
                            PointLatY = BinaryReaderSHP.ReadDouble()           'extrait les coordonnées y

                            ' Same conversion as for points.
                            PointLngX = (PointLngX - Minx1) * Facteur1
                            PointLatY = (PointLatY - Miny1) * Facteur1

                            PointLatY = (PointLatY * -1) + 2955
                            PointLngX += MargeX2
                            PointLatY -= Miny2

                            PolygonesRegionATester(IpolygCoord).Coord(NumPoint).X = PointLngX
                            PolygonesRegionATester(IpolygCoord).Coord(NumPoint).Y = PointLatY

                        Next
                        PolygonesRegionATester(IpolygCoord).Coord(NumCoord1).X = PolygonesRegionATester(IpolygCoord).Coord(0).X
                        PolygonesRegionATester(IpolygCoord).Coord(NumCoord1).Y = PolygonesRegionATester(IpolygCoord).Coord(0).Y
                        PolygonesRegionATester(IpolygCoord).NumCoord = NumCoord1
                        PolygonesRegionATester(IpolygCoord).Iden = IdenPolygone
                        PolygonesRegionATester(0).NumCoord = IpolygCoord
                        PolygonesRegionATester(IpolygCoord).Iden = IdenPolygone
                        ' Every ring of a record carries that record's part count.
                        PolygonesRegionATester(IpolygCoord).NbPolygons = NumParts
                    End With
                Next

            Case 8
                FauxType = "8 : MultiPoint"

            Case 11
                FauxType = "11 : PointZ"
            Case 18
                FauxType = "18 : MultiPointZ"

            Case 21
                FauxType = "21 : PointM"
            Case 23
                FauxType = "23 : PolyLineM"

            Case 28
                FauxType = "28 : MultiPointM"

            Case 31
                FauxType = "31 : MultiPatch"

        End Select

        If FauxType <> "" Then
            MsgBox(RechercheResource("T0182") & FauxType & vbCrLf & vbCrLf & RechercheResource("T0226"), vbCritical, "Eclats") 'Erreur    Le type de shape |  n'est pas accepté par l'application.  Votre travail d'édition va être interrompu."
            Form5.Hide()        'masque la feuille des outils
            Form5.Dispose()     'Supprimer le formulaire
            Form0.Show()         'et on recommence l'édition
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Reads every record of the layer in ListBox3, converts it to pixels and passes it to
    ''' TestInclusionShapes. Nlist1 is shown as the number of elements retained.
    ''' </summary>
    Private Sub SelectInShp()
        'la sélection consiste à questionner chaque élément du shp test par rapport à la sélection

        Dim PositionEnregistrement As Long

        Dim Meansum As Object = 0             'Somme de la longueur des paquets d'un polygone
        NombreEnregistrementsSelectionnesFinal = 0

        Dim NomCoucheATester As String = Form5.ListBox3.SelectedItem
        Dim Nlist1 As Long = 0

        ' This layer's DBF replaces TabDbf, read with the encoding of its own .cpg, and
        ' FormerRegionSelection relies on it still being loaded for the first extraction.
        LireCPG(DossierBaseCarto & "\" & NomCoucheATester & ".cpg", EncodageDBF)
        LireDBF(DossierBaseCarto & "\" & NomCoucheATester & ".dbf", EncodageDBF)

        NomFichierShp = DossierBaseCarto & "\" & NomCoucheATester & ".shp"            'fichier *.shp
        NomFichierShx = DossierBaseCarto & "\" & NomCoucheATester & ".shx"            'fichier *.shx

        Dim FileStreamSHX As FileStream = Nothing
        Dim BinaryReaderSHP As BinaryReader = Nothing

        Dim FileStreamSHP As FileStream = Nothing
        Dim BinaryReaderSHX As BinaryReader = Nothing

        Dim NumberShapeType As Long, LongueurFichierSHP As Long

        InitialiserSHX_SHP(NomFichierShp, FileStreamSHP, NomFichierShx, FileStreamSHX, BinaryReaderSHX, BinaryReaderSHP, NumberShapeType, LongueurFichierSHP)
        FauxType = ""
        Select Case NumberShapeType
            Case 8
                FauxType = "8 MultiPoint"
            Case 11
                FauxType = "11 PointZ"
            Case 18
                FauxType = "18 MultiPointZ"
            Case 21
                FauxType = "21 PointM"
            Case 23
                FauxType = "23 PolyLineM"
            Case 28
                FauxType = "28 MultiPointM"
            Case 31
                FauxType = "31 MultiPatch"
        End Select

        If FauxType <> "" Then
            MsgBox(RechercheResource("T0182") & FauxType & vbCrLf & vbCrLf & RechercheResource("T0226"), vbCritical, "Eclats")
            FermerStreamsSHX(FileStreamSHX, BinaryReaderSHX)
            FermerStreamsSHP(FileStreamSHP, BinaryReaderSHP)
            InitCroisementShapefiles()
            Exit Sub
        End If

        ' Progress is refreshed about every 2 %, the step being the record count divided by 50:
        ' every 20 records for 1000. Below 50 records the step would be 0, so it is set to 2.
        Dim PasProgression As Double = NombreEnregistrementsDBF \ 50
        Dim SeuilProgression As Double = PasProgression

        If PasProgression = 0 Then PasProgression = 2

        Dim IdenPoly As String, TempsDeTraitement As String
        Dim NumChamp As Long

        Form5.ProgressBar2.Maximum = NombreEnregistrementsDBF
        'pour chaque poilygone à créer
        For i As Long = 1 To NombreEnregistrementsDBF
            Form5.Label16.Text = "[" & i.ToString & "]"
            Application.DoEvents()

            ' ListBox4 holds the key field of the tested layer (ListBox3), and ListBox2 that of
            ' the area layer (ListBox1).
            NumChamp = Form5.ListBox4.SelectedIndex + 1          'extrait de la liste le premier champ défini par l'utilisateur
            IdenPoly = TabDbf(NumChamp, i)

            Try
                Dim PositionEnregistrementMots As Long = BigEndian32(BinaryReaderSHX.ReadBytes(4))
                PositionEnregistrement = PositionEnregistrementMots * 2
                Dim LongueurEnregistrement = BigEndian32(BinaryReaderSHX.ReadBytes(4))
                LongueurEnregistrement *= 2

                '2 définir lStart comme étant la position dans fStream de la boucle courante ( i = 1  => position 108)
                BinaryReaderSHP.BaseStream.Seek(PositionEnregistrement, SeekOrigin.Begin)
                Dim NumeroEnregistrementShp As Long = BigEndian32(BinaryReaderSHP.ReadBytes(4))
                Dim LongueurEnregistrement2 As Long = BigEndian32(BinaryReaderSHP.ReadBytes(4))
                LongueurEnregistrement2 *= 2

                Meansum += LongueurEnregistrement2
                LireElementSHPATester(BinaryReaderSHP, NumberShapeType, IdenPoly) 'le résultat de la lecture est contenu dans l'objet PolygonesRegionATester
                If FauxType <> "" Then
                    FermerStreamsSHX(FileStreamSHX, BinaryReaderSHX)
                    FermerStreamsSHP(FileStreamSHP, BinaryReaderSHP)
                    Exit Sub
                End If

                'une fois tous les éléments de l'objet lu, on effectue un test d'appartenance à la sélection
                TestInclusionShapes(Nlist1)

                Form5.Label13.Text = RechercheResource("T0277") & " " & Nlist1.ToString '"Eléments retenus : "
                Form5.Label13.Show()
                Application.DoEvents()
                If i > SeuilProgression Then
                    TempsDeTraitement = RechercheResource("T0162") & TempsEcouler
                    SeuilProgression += PasProgression
                    Form5.ProgressBar2.Value = i
                    Form5.Label11.Text = i.ToString & " / " & NombreEnregistrementsDBF.ToString & "  [" & Math.Round(((i / NombreEnregistrementsDBF) * 100), 0).ToString & "%" & TempsDeTraitement & "]"
                    Application.DoEvents()
                End If
            Catch ex As Exception
                ' An exception in one record is shown, and the loop goes on with the next.
                MsgBox(ex.Message)
            End Try
            ' TerminerMaintenant is checked after each record, so a stop takes effect once the
            ' current record is done.
            If TerminerMaintenant = True Then Exit For
        Next

        TempsDeTraitement = RechercheResource("T0162") & TempsEcouler
        Form5.ProgressBar2.Value = NombreEnregistrementsDBF
        Form5.Label11.Text = NombreEnregistrementsDBF.ToString & " / " & NombreEnregistrementsDBF.ToString & "  [100%" & TempsDeTraitement & "]"
        Application.DoEvents()

        FermerStreamsSHX(FileStreamSHX, BinaryReaderSHX)
        FermerStreamsSHP(FileStreamSHP, BinaryReaderSHP)
    End Sub

    ''' <summary>
    ''' Same conversion as BigEndian32, done by building a "&amp;H" literal from the four bytes,
    ''' most significant first.
    ''' </summary>
    Private Function LireBigEndian32(ByVal ChaineBytes() As Byte) As Long
        Dim Chaine As String = "", mVal As String
        Dim B As Long = 0
        Do
            mVal = Hex(ChaineBytes(B))
            mVal = CompleterHexa(mVal)
            Chaine = Chaine & mVal
            B += 1
        Loop Until B > 3
        Chaine = "&H" & Chaine
        LireBigEndian32 = CInt(Chaine)
    End Function

    ''' <summary>
    ''' Writes the records of NomCouverture whose key matches ListIdentifiantsSelect(1 to
    ''' NumIdentifiantsSelect) as a new .shp, .shx and .dbf set, plus .prj when present and a .cpg
    ''' naming the DBF encoding. HeaderDBF is written unchanged, and only its record count is
    ''' patched at the end. Rows are taken from the global TabDbf, so it must hold this layer's
    ''' table.
    ''' </summary>
    Private Sub ExtraireSHP_DBF_GEO(ByVal NomCouverture As String, ByVal TypeExtraction As String, ByVal EncodageDBF As String, ByRef kList1 As Long)
        NomFichierDbf = DossierBaseCarto & "\" & NomCouverture & ".dbf"            'fichier *.dbf
        NomFichierShp = DossierBaseCarto & "\" & NomCouverture & ".shp"            'fichier *.shp
        NomFichierShx = DossierBaseCarto & "\" & NomCouverture & ".shx"            'fichier *.shx
        NomFichierPrj = DossierBaseCarto & "\" & NomCouverture & ".prj"            'fichier *.prj

        ' File names are appended to this path with no separator, so the T0059 text supplies it.
        RepertoireDestination = DossierBaseCarto & RechercheResource("T0059")
        ' Only the first extraction empties and recreates the output folder. FormerRegionSelection
        ' must run ELEMENTS_INCLUS before ELEMENTS_INCLUANTS, or the second set of files would be
        ' deleted.
        If TypeExtraction = "ELEMENTS_INCLUS" Then          'Répertoire d'accueil créé si elements inclus, sinon le répertoire créé l'est à la première extraction
            If System.IO.Directory.Exists(RepertoireDestination) = True Then  ''Test la présence du répertoire d'extraction initial
                System.IO.Directory.Delete(RepertoireDestination, True)
                ' Directory.Delete can return before Windows has removed the folder. Polling keeps
                ' CreateDirectory from running while the deletion is still pending.
                Do While System.IO.Directory.Exists(RepertoireDestination)
                    System.Threading.Thread.Sleep(5) 'Run it over and over again every 5 milliseconds until the Temp directory is completely gone.
                Loop
            End If
            System.IO.Directory.CreateDirectory(RepertoireDestination)    'et on lui attribue le nom soumis par l'utilisateur
        End If

        NomFichierOrigine = System.IO.Path.GetFileNameWithoutExtension(NomFichierDbf)
        Dim NomFichierDestinationDbf As String = RepertoireDestination & NomFichierOrigine & ".dbf"            'fichier *.dbf
        Dim NomFichierDestinationShp As String = RepertoireDestination & NomFichierOrigine & ".shp"            'fichier *.shp
        Dim NomFichierDestinationShx As String = RepertoireDestination & NomFichierOrigine & ".shx"            'fichier *.shx
        Dim NomFichierCpg As String = RepertoireDestination & NomFichierOrigine & ".cpg"            'fichier *.cpg

        ' The SHP and SHX bodies go to temporary files first because their headers need the final
        ' lengths. Both are rebuilt below with a header and then deleted.
        Dim NomFichierShp_Sauv = RepertoireDestination & "TempSHP"                              'fichier *.shp placé temporairement
        Dim NomFichierShx_Sauv = RepertoireDestination & "TempSHX"                              'fichier *.shx placé temporairement
        ' kList1 reports the number of wanted codes back to the caller. With zero the method
        ' returns before any output file is created, but for ELEMENTS_INCLUS the folder has
        ' already been emptied.
        kList1 = NumIdentifiantsSelect

        If kList1 = 0 Then
            MsgBox(RechercheResource("T0122"), vbExclamation, "Eclats")  'Sélection nulle"   Aucun élément inclus dans la sélection.  Extraction impossible.
            Exit Sub
        End If
        Dim ListCombinaisonString(kList1) As String

        For i As Long = 1 To kList1
            ListCombinaisonString(i) = ListIdentifiantsSelect(i)
        Next

        'On crée le fichier DBF
        If System.IO.File.Exists(NomFichierDestinationDbf) = True Then System.IO.File.Delete(NomFichierDestinationDbf) 'Supprime un fichier peut être présent
        Dim fsDbfInitial As New System.IO.FileStream(NomFichierDestinationDbf, IO.FileMode.CreateNew, IO.FileAccess.Write)
        Dim bwDbfInitial As New System.IO.BinaryWriter(fsDbfInitial)
        bwDbfInitial.BaseStream.Seek(0, SeekOrigin.Begin)
        bwDbfInitial.Write(HeaderDBF)
        fsDbfInitial.Close()
        fsDbfInitial.Dispose()
        bwDbfInitial.Close()

        Dim fsShpIn As FileStream = New System.IO.FileStream(NomFichierShp, FileMode.Open, FileAccess.Read)            'ouvre le stream d'entrée
        Dim brShpIn As BinaryReader = New System.IO.BinaryReader(fsShpIn)                            'ouvre le binary reader associé
        brShpIn.BaseStream.Seek(0, SeekOrigin.Begin)       'et  positionne le marqueur au début du SHP
        Dim fsShxIn As FileStream = New System.IO.FileStream(NomFichierShx, FileMode.Open, FileAccess.Read)            'ouvre le stream d'entrée
        Dim brShxIn As BinaryReader = New System.IO.BinaryReader(fsShxIn)                            'ouvre le binary reader associé
        brShxIn.BaseStream.Seek(0, SeekOrigin.Begin)       'et  positionne le marqueur au début du SHX

        'création du fichier shp de sortie  'initialisation du marqueur au début du fichier de sortie SHP
        If System.IO.File.Exists(NomFichierDestinationShp) = True Then System.IO.File.Delete(NomFichierDestinationShp) 'Supprime un fichier peut être présent
        Dim fsShpOut As FileStream = New System.IO.FileStream(NomFichierShp_Sauv, FileMode.CreateNew, FileAccess.Write)            'ouvre le stream de sortie
        Dim bwShpOut As BinaryWriter = New System.IO.BinaryWriter(fsShpOut)                            'ouvre le bynary writer associé
        bwShpOut.BaseStream.Seek(0, SeekOrigin.Begin)       'Replace le pointeur en début de fichier SHP

        'création du fichier shx de sortie  'initialisation du marqueur au début du fichier de sortie SHX
        If System.IO.File.Exists(NomFichierDestinationShx) = True Then System.IO.File.Delete(NomFichierDestinationShx) 'Supprime un fichier peut être présent
        Dim fsShxOut As FileStream = New System.IO.FileStream(NomFichierShx_Sauv, FileMode.CreateNew, FileAccess.Write)            'ouvre le stream de sortie
        Dim bwShxOut As BinaryWriter = New System.IO.BinaryWriter(fsShxOut)                            'ouvre le bynary writer associé
        bwShxOut.BaseStream.Seek(0, SeekOrigin.Begin)       'Replace le pointeur en début de fichier SHX

        ' The 100-byte header is split around bytes 24 to 27, the file length, which is rewritten
        ' for the output. The shape type and bounding box in the other 72 bytes are copied from
        ' the source layer unchanged.
        Dim HeaderShp As Object = brShpIn.ReadBytes(24)
        brShpIn.ReadBytes(4)
        Dim EndHeaderShp As Object = brShpIn.ReadBytes(72)

        Dim HeaderShx As Object = brShxIn.ReadBytes(24)
        brShxIn.ReadBytes(4)
        Dim EndHeaderShx As Object = brShxIn.ReadBytes(72)

        Dim bwDbfFinal As Object
        Try
            ' On this runtime Encoding.Default is UTF-8, so "" or "DEFAULT" write UTF-8 text. The
            ' .cpg file then names that encoding.
            Select Case EncodageDBF
                Case "", "DEFAULT"
                    bwDbfFinal = New System.IO.StreamWriter(NomFichierDestinationDbf, True, System.Text.Encoding.Default)       'ouvre le writer associé
                Case Else
                    bwDbfFinal = New System.IO.StreamWriter(NomFichierDestinationDbf, True, System.Text.Encoding.GetEncoding(EncodageDBF))       'ouvre le writer associé
            End Select
        Catch
            bwDbfFinal = New System.IO.StreamWriter(NomFichierDestinationDbf, True, System.Text.Encoding.Default)       'ouvre le writer associé
        End Try
        Dim ContenuPointsEnTableau1() As Byte = New Byte(3) {}

        ' Output offsets start at byte 100, right after the file header that is written later.
        Dim PositionShpOut As Long = 100            'Avance à 108 du au remplissage de la tête du fichier SHP
        Dim CompteurSelectionne As Long = 0

        Form5.ProgressBar1.Minimum = 0
        Form5.ProgressBar1.Maximum = NombreEnregistrementsDBF
        Form5.ProgressBar1.Show()
        Form5.Label8.Show()
        Application.DoEvents()
        Dim NumChamp As Long
        ' The first extraction writes the tested layer, keyed on its field from ListBox4. The
        ' second writes the area layer, keyed by ListBox2.
        If TypeExtraction = "ELEMENTS_INCLUS" Then
            NumChamp = Form5.ListBox4.SelectedIndex + 1          'extrait de la liste le champ clé de la base DBF à tester
        Else
            NumChamp = Form5.ListBox2.SelectedIndex + 1          'extrait de la liste le champ clé de la base DBF à tester
        End If

        Dim LngContenuByte As Long, NbreEspacesAGauche As Long, TailleContenu As Long, ContenuDBF As String
        Dim ContenuVarByte() As Byte, ContenuVarByte1() As Byte

        For i As Long = 1 To NombreEnregistrementsDBF
            Form5.ProgressBar1.Value = i
            Application.DoEvents()

            Dim OctetsPositionEnregistrement As Object = brShxIn.ReadBytes(4)        'lit la position du premier point de l'objet

            ' SHX entries hold a record's offset and content length as big-endian counts of 16-bit
            ' words, so the offset is doubled to get a byte position. An offset of 50 words is
            ' byte 100, just past the 100-byte file header.
            Dim PositionEnregistrement As Long = LireBigEndian32(OctetsPositionEnregistrement) * 2       'réécrit en 16 bits et définit le point d'arrivée dans la lecture du fichier 16 bits
            Dim LongueurEnregistrement As Object = brShxIn.ReadBytes(4)        'lit le nombre d'octets pour remplir l'objet courant
            Dim DimObjet As Long = LireBigEndian32(LongueurEnregistrement)               'Convertit en BigEndian

            '2 définir lStart comme étant la position dans fStream de la boucle courante ( i = 1  => position 108)
            brShpIn.BaseStream.Seek(PositionEnregistrement, SeekOrigin.Begin)
            Dim OctetsNumeroEnregistrement As Object = brShpIn.ReadBytes(4)     'on lit les 4 octets du numéro d'enregistrement
            Dim NumeroEnregistrementSource As Long = LireBigEndian32(OctetsNumeroEnregistrement)
            Dim LongueurShp1 As Object = brShpIn.ReadBytes(4)        'on lit les 4 octets de la longueur de l'enregistrement
            Dim DimObjet2 As Long = LireBigEndian32(LongueurShp1)               'Convertit en BigEndian
            ' The SHX length is the one used below. A mismatch with the SHP record header only
            ' warns.
            If DimObjet <> DimObjet2 Then
                MsgBox(RechercheResource("T0068"), vbExclamation, "Eclats")     'ERREUR"  Compatibilité des longueurs d'objet inexploitable.  Problème avec le fichier SHX associé.
            End If

            DimObjet *= 2
            Dim ContenuPoints1(DimObjet) As Byte
            ContenuPoints1 = brShpIn.ReadBytes(DimObjet) 'on lit les enregistrements de définition de l'objet

            ContenuDBF = ""
            'il est nécessaire de lire les attributs du fichier DBF

            If RetenirEnregistrementGEO(ListCombinaisonString, kList1, i, NumChamp) = True Then          ''Retient le polygone pour extraire la partie SHP
                ' Each DBF row begins with its deletion flag. A space marks a live record, so the
                ' row starts with " " before the fields.
                Dim ChaineVariableDbf As String = " "
                For j As Long = 1 To NombreDeVariablesDbf
                    Dim ContenuVar As String = Trim(TabDbf(j, i))

                    Try
                        Select Case EncodageDBF
                            Case "", "DEFAULT"
                                ContenuVarByte = System.Text.Encoding.Default.GetBytes(ContenuVar)
                            Case Else
                                ContenuVarByte = System.Text.Encoding.GetEncoding(EncodageDBF).GetBytes(ContenuVar)
                        End Select
                    Catch
                        ContenuVarByte = System.Text.Encoding.Default.GetBytes(ContenuVar)
                    End Try

                    LngContenuByte = CLng(UBound(ContenuVarByte)) + 1

                    ' Every field is written at exactly its declared width in bytes so the rows
                    ' line up with the header. Longer values are cut to the width. Numeric fields
                    ' are right-aligned with spaces and the others left-aligned. Example: "42" in
                    ' a numeric field of width 5 gives "   42".
                    ReDim ContenuVarByte1(LongueurVarDbf(j) - 1)

                    If LngContenuByte > LongueurVarDbf(j) Then
                        ReDim Preserve ContenuVarByte(LongueurVarDbf(j) - 1)
                        For k1 As Long = 0 To UBound(ContenuVarByte)
                            ContenuVarByte1(k1) = ContenuVarByte(k1)
                        Next
                    Else
                        If TypeVarDbf(j) = "N" Then                'si nombre cadrer à droite
                            NbreEspacesAGauche = LongueurVarDbf(j) - LngContenuByte

                            For k1 As Long = 0 To NbreEspacesAGauche - 1
                                ContenuVarByte1(k1) = 32            'remplir le champ à gauche par des espaces
                            Next

                            For k1 As Long = 0 To UBound(ContenuVarByte)
                                ContenuVarByte1(NbreEspacesAGauche + k1) = ContenuVarByte(k1) 'et déplacer le contenu alphanum à droite du champ
                            Next

                        Else
                            'si caractère écrit à gauche
                            For k1 As Long = 0 To UBound(ContenuVarByte)
                                ContenuVarByte1(k1) = ContenuVarByte(k1)
                            Next
                            TailleContenu = UBound(ContenuVarByte) + 1
                            For k1 As Long = TailleContenu To UBound(ContenuVarByte1)
                                ContenuVarByte1(k1) = 32
                            Next
                        End If
                    End If
                    Try
                        Select Case EncodageDBF
                            Case "", "DEFAULT"
                                ContenuDBF = System.Text.Encoding.Default.GetString(ContenuVarByte1)       'et on le récupère en string
                            Case Else
                                ContenuDBF = System.Text.Encoding.GetEncoding(EncodageDBF).GetString(ContenuVarByte1)
                        End Select
                    Catch
                        ContenuDBF = System.Text.Encoding.Default.GetString(ContenuVarByte1)
                    End Try

                    ChaineVariableDbf &= ContenuDBF
                Next
                bwDbfFinal.write(ChaineVariableDbf)       'et on l'écrit dans le fichier DBF output

                'écrit entrée après entrée des éléments de la base Db
                CompteurSelectionne += 1    'incrémente le compteur de la base résultante
                ' Records are renumbered from 1 in output order by overwriting the number bytes
                ' just read from the source. The length bytes are copied unchanged.
                ShapeSelection.EcrireBigEndian32(CompteurSelectionne, OctetsNumeroEnregistrement)
                bwShpOut.Write(OctetsNumeroEnregistrement)          'écrit le numéro d'enregistrement
                bwShpOut.Write(LongueurShp1)          'écrit la longueur de l'enregistrement
                bwShpOut.Write(ContenuPoints1)          'écrit le contenu

                ' The index entry gets the output offset and the content length, both in words.
                ' The position then moves past the content plus the 8-byte record header. Example:
                ' a first record of 128 content bytes gives the entry 50 / 64, and the next record
                ' starts at byte 236, word 118.
                ShapeSelection.EcrireBigEndian32(CLng(PositionShpOut / 2), ContenuPointsEnTableau1)
                bwShxOut.Write(ContenuPointsEnTableau1)
                ShapeSelection.EcrireBigEndian32(CLng(DimObjet / 2), ContenuPointsEnTableau1)
                bwShxOut.Write(ContenuPointsEnTableau1)
                PositionShpOut += DimObjet + 8      '8 c'est 2 x 4

            End If 'fin du test de qualification 'end if pour l'écriture de la base résultante

            ContenuVarByte = Nothing
            ContenuVarByte1 = Nothing
        Next
        'Clos la base DBF
        bwDbfFinal.Write(Chr(26))          'écrit le caratère de fin
        ' The Chr(26) written just before marks the end of the DBF data.
        bwDbfFinal.close()              'Clos le stream DBF

        brShpIn.Close()            'Ferme le lecteur SHP d'entrée
        fsShpIn.Close()            'Ferme le flux d'entrée SHP
        bwShpOut.Close()            'Ferme l'écrivain SHP de sortie
        fsShpOut.Close()            'Ferme le flux de sortie SHP
        brShxIn.Close()            'Ferme le lecteur SHX d'entrée
        fsShxIn.Close()            'Ferme le flux d'entrée SHX
        bwShxOut.Close()            'Ferme l'écrivain SHX de sortie
        fsShxOut.Close()            'Ferme le flux de sortie SHX

        Form5.ProgressBar1.Value = Form5.ProgressBar1.Maximum
        Application.DoEvents()
        Form5.ProgressBar1.Hide()

        Dim TailleCorpsShx As Long

        'Reconstruit le fichier SHP
        fsShpIn = New System.IO.FileStream(NomFichierShp_Sauv, FileMode.Open, FileAccess.Read)            'ouvre le stream d'entrée
        brShpIn = New System.IO.BinaryReader(fsShpIn)                            'ouvre le binary reader associé
        brShpIn.BaseStream.Seek(0, SeekOrigin.Begin)

        fsShpOut = New System.IO.FileStream(NomFichierDestinationShp, FileMode.CreateNew, FileAccess.Write)            'ouvre le stream de sortie
        bwShpOut = New System.IO.BinaryWriter(fsShpOut)                            'ouvre le bynary writer associé
        bwShpOut.BaseStream.Seek(0, SeekOrigin.Begin)       'positionne le marqueur au début du stream SHP de sortie

        'd'abord dans le fichier SHP on écrit les mots 1 à 6 initial positionnés en Big endian
        bwShpOut.Write(HeaderShp)                                    'on insère la première partie du header (mots) positionnés en Big_Endian
        ' The header length counts the whole file in 16-bit words, including the 100-byte header
        ' that the temporary file lacks. A body of 1000 bytes gives (1000 + 100) / 2 = 550.
        Dim fich1 As New System.IO.FileInfo(NomFichierShp_Sauv)
        Dim TailleCorpsShp As Long = fich1.Length             'Détermine la longueur du fichier
        Dim ContenuPointsEnTableau As Byte() = New Byte(3) {}

        'on retrouve ainsi la longueur du fichier entrant
        ShapeSelection.EcrireBigEndian32(CLng((TailleCorpsShp + 100) / 2), ContenuPointsEnTableau)    'divise par 2 pour passer en double mots
        bwShpOut.Write(ContenuPointsEnTableau)                 'on écrit la longueur du fichier SHP de sortie à la cinquième position
        bwShpOut.Write(EndHeaderShp)

        Dim ContenuCorpsShp As Object = brShpIn.ReadBytes(TailleCorpsShp) 'on lit tout le corps du fichier sauf le header
        bwShpOut.Write(ContenuCorpsShp)                  'on copie tout le corps du fichier sauf le header

        brShpIn.Close()            'Ferme le lecteur SHP d'entrée
        fsShpIn.Close()            'Ferme le flux d'entrée SHP
        bwShpOut.Close()       'Ferme l'écrivain SHP de sortie
        fsShpOut.Close()       'Ferme le flux de sortie SHP

        System.IO.File.Delete(NomFichierShp_Sauv)       'Efface le SHP

        'Reconstruit le fichier SHX ensuite
        fsShxIn = New System.IO.FileStream(NomFichierShx_Sauv, FileMode.Open, FileAccess.Read)            'ouvre le stream d'entrée
        brShxIn = New System.IO.BinaryReader(fsShxIn)                            'ouvre le binary reader associé
        brShxIn.BaseStream.Seek(0, SeekOrigin.Begin)

        fsShxOut = New System.IO.FileStream(NomFichierDestinationShx, FileMode.CreateNew, FileAccess.Write)            'ouvre le stream de sortie
        bwShxOut = New System.IO.BinaryWriter(fsShxOut)                            'ouvre le bynary writer associé
        bwShxOut.BaseStream.Seek(0, SeekOrigin.Begin)       'positionne le marqueur au début du stream SHX de sortie

        'd'abord dans le fichier SHX on écrit les mots 1 à 6 initial positionnés en Big endian
        bwShxOut.Write(HeaderShx)                                    'on insère la première partie du header (mots) positionnés en Big_Endian
        Dim Fich2 As New System.IO.FileInfo(NomFichierShx_Sauv)
        TailleCorpsShx = Fich2.Length
        ' Same rule for the index: its body length plus the 100-byte header, halved.
        ShapeSelection.EcrireBigEndian32(CLng((TailleCorpsShx + 100) / 2), ContenuPointsEnTableau)    'divise par 2 pour passer en double mots
        bwShxOut.Write(ContenuPointsEnTableau)                 'on écrit la longueur du fichier SHX de sortie à la cinquième position
        bwShxOut.Write(EndHeaderShx)

        Dim ContenuSShx As Object = brShxIn.ReadBytes(TailleCorpsShx) 'on lit tout le corps du fichier SHX sauf le header
        bwShxOut.Write(ContenuSShx)                  'on copie tout le corps du fichier SHX sauf le header
        brShxIn.Close()            'Ferme le lecteur SHX d'entrée
        fsShxIn.Close()            'Ferme le flux d'entrée SHX
        bwShxOut.Close()            'Ferme l'écrivain SHX de sortie
        fsShxOut.Close()            'Ferme le flux de sortie SHX

        System.IO.File.Delete(NomFichierShx_Sauv)       'Efface le SHX

        fsDbfInitial = New System.IO.FileStream(NomFichierDestinationDbf, IO.FileMode.Open, FileAccess.Write)
        Dim bwDbfFin As New System.IO.BinaryWriter(fsDbfInitial)
        ' Bytes 4 to 7 of the DBF header hold the record count as a little-endian 32-bit value. It
        ' is patched only now because the number of kept rows is known after the loop.
        bwDbfFin.BaseStream.Seek(4, SeekOrigin.Begin)
        Dim CompteurSelectionneInt32 As Integer = CInt(CompteurSelectionne)
        bwDbfFin.Write(CompteurSelectionneInt32)
        fsDbfInitial.Close()
        fsDbfInitial.Dispose()
        bwDbfFin.Close()

        Dim FichierExist As Object = New System.IO.FileInfo(NomFichierPrj).Exists
        Dim NomFichierPrjDestination As String = ""
        If FichierExist = True Then       'ignorer la copie du fichier PRJ s'il n'existe pas.
            'ensuite prendre le fichier PRJ et le copier sous le nom final
            NomFichierPrjDestination = RepertoireDestination & System.IO.Path.GetFileNameWithoutExtension(NomFichierPrj) & ".prj"
            FileIO.FileSystem.CopyFile(NomFichierPrj, NomFichierPrjDestination, True)        'Le fichier prj est copié vers le répertoire de destination
        End If

        Form5.Label13.Text = RechercheResource("T0229") & " " & NombreEnregistrementsSelectionnesFinal.ToString '"Eléments retenus : "
        Form5.Label13.Show()
        Application.DoEvents()

        '12/06/2024 ajout modif déclarations utf-8
        Dim FichierCpg As System.IO.TextWriter = New IO.StreamWriter(NomFichierCpg)
        Select Case EncodageDBF
            Case "", "DEFAULT"
                ' EncodageDBF is ByVal here, so replacing "DEFAULT" by the encoding name changes
                ' only the text written to the .cpg file.
                EncodageDBF = System.Text.Encoding.Default.BodyName
        End Select

        FichierCpg.Write(EncodageDBF)
        FichierCpg.Close()

    End Sub

    ''' <summary>
    ''' Case and surrounding spaces are ignored when the key of row j is compared with each wanted
    ''' code. The first match returns True.
    ''' </summary>
    Private Function RetenirEnregistrementGEO(ByVal TabModal1() As String, kList1 As Long, j As Long, ByVal VariableDeSelection As Long) As Boolean
        RetenirEnregistrementGEO = False            'le nom de la variable n'est pas retenu

        Dim ArretRecherche As Boolean = False       'cette étape permet d'interrompre la recherche de la feature après identification du contenu
        RetenirEnregistrementGEO = False
        For k As Long = 1 To kList1
            If UCase(Trim(TabDbf(VariableDeSelection, j))) = UCase(Trim(TabModal1(k))) Then
                ArretRecherche = True                               'arrêt immédiat de la boucle de recherche
                Exit For
            End If
        Next
        If ArretRecherche = True Then
            RetenirEnregistrementGEO = True                         '(feature retenue dans l'extraction)
        End If

    End Function

    ''' <summary>
    ''' Loads a list of codes from a text file and checks the matching items. Only the text before
    ''' the first tab on each line is used.
    ''' </summary>
    Public Sub SelectionCodesRegionInclusion()
        NomFichierListeCode = ""
        OuvrirFichierListeCodes(NomFichierListeCode)

        If NomFichierListeCode = "" Then MsgBox(RechercheResource("T0252") & vbCrLf & vbCrLf & RechercheResource("T0239"), vbCritical, "Eclats") : Exit Sub

        '20/01/23 : réécrire les codes sous la forme d'un texte délimité par \t (en nombre entier) et , (en décimal)
        Dim FluxListeCodes As System.IO.Stream = System.IO.File.OpenRead(NomFichierListeCode)            'ouvre le stream d'entrée
        Dim LecteurListeCodes As System.IO.StreamReader = New System.IO.StreamReader(FluxListeCodes, System.Text.Encoding.Default)
        nLignesCodes = 0
        Dim LignesListeCodes() As String = New String(0) {}
        ' The loop reads at least once, so an empty file yields one entry that is Nothing.
        Do
            nLignesCodes += 1
            ReDim Preserve LignesListeCodes(nLignesCodes)
            LignesListeCodes(nLignesCodes) = LecteurListeCodes.ReadLine()    'lecture des lignes de codes
        Loop Until (LecteurListeCodes.EndOfStream)
        LecteurListeCodes.Close()

        '25/08/21 ajouté : réordonnance par ordre aphabético-numérique
        Array.Sort(LignesListeCodes, 1, nLignesCodes)
        ' The sort skips the unused index 0. After the reverse the codes are in descending order,
        ' which does not change which items get checked.
        Array.Reverse(LignesListeCodes, 1, nLignesCodes)
        '25/08/21 Fin de rajout
        ReDim Preserve ListeCodes(nLignesCodes)

        Dim ligneTemporaire2 As String, PosTabule As Long, Ligne1 As String
        For i As Long = 1 To nLignesCodes
            ligneTemporaire2 = LignesListeCodes(i)
            PosTabule = InStr(1, ligneTemporaire2, vbTab)
            If PosTabule > 0 Then
                Ligne1 = Mid(ligneTemporaire2, 1, (PosTabule - 1))
            Else
                Ligne1 = ligneTemporaire2
            End If

            ListeCodes(i) = Ligne1
        Next
        Dim ligneFinalCode As String
        For i As Long = 0 To Form5.CheckedListBox1.Items.Count - 1 ' La boucle va de "0" à 1 - le compte total d'éléments
            ligneFinalCode = Form5.CheckedListBox1.Items(i).ToString
            For j As Long = 1 To nLignesCodes
                ' The match with the item text is exact and case-sensitive.
                If ligneFinalCode = ListeCodes(j) Then Form5.CheckedListBox1.SetItemChecked(i, True)
            Next
        Next

        Dim NInt As Integer = -1
        For Each Primitif In Form5.CheckedListBox1.Items
            NInt += 1   'NInt instruction doit être avant l'instruction Exit For
            If Form5.CheckedListBox1.GetItemCheckState(NInt) = CheckState.Checked Then
                Form5.CheckedListBox1.TopIndex = NInt   'décale l'affichage du controle sur l'enregistrement sélectionné par la liste
                Exit For
            End If
        Next
        Form5.Label5.Text = RechercheResource("T0097") & Form5.CheckedListBox1.CheckedItems.Count.ToString  ' On affiche le nombre de choix sélectionnés
        Form5.Label5.Show()
        Application.DoEvents()
    End Sub

    Public Sub ActiverBoutonExecuter()
        ' Execute is offered only when both layers, both key fields and at least one code are
        ' chosen.
        If Form5.ListBox1.SelectedItems.Count > 0 And Form5.ListBox2.SelectedItems.Count > 0 And Form5.ListBox3.SelectedItems.Count > 0 And Form5.ListBox4.SelectedItems.Count > 0 And Form5.CheckedListBox1.CheckedItems.Count > 0 Then
            Form5.Button2.Show()            ' bouton x
            Form5.GroupBox2.Show()
            Application.DoEvents()

            ' Form5.Tag must hold the full width as a number, since CInt converts it.
            Form5.Width = CInt(Form5.Tag)   'réaffiche le panel Panel1
            Form5.Refresh()
            Application.DoEvents()
            Form5.Show()
            Application.DoEvents()

        End If
    End Sub

    ''' <summary>
    ''' Returns the time elapsed since StartDate, set when the run starts, omitting zero parts:
    ''' 1 h 0 min 5 s gives "1H 5''". Whole days are not shown, and under one second gives "".
    ''' </summary>
    Private Function TempsEcouler() As String
        EndDate = Date.Now
        TimeDifference = EndDate - StartDate
        Dim Temps As String = ""
        If TimeDifference.Hours <> 0 Then
            Temps = Temps & Temps & TimeDifference.Hours.ToString & "H "
        End If

        If TimeDifference.Minutes <> 0 Then
            Temps = Temps & TimeDifference.Minutes.ToString & "' "
        End If
        If TimeDifference.Seconds <> 0 Then
            Temps = Temps & TimeDifference.Seconds.ToString & "''"
        End If
        TempsEcouler = Temps
    End Function

End Module
