''' <summary>
''' The part of Module2 that turns the selected outlines into bitmap units and tests each record
''' of the tested layer against them.
''' </summary>
Partial Module Module2
    Public NombreVerificationsForm0 As Integer

    ''' <summary>
    ''' Takes the bounding box of the selected outlines (still in file units), scales it to fit the
    ''' 2955 × 2955 bitmap keeping its proportions, centres it, and converts the outlines in place
    ''' with the formula LireElementSHPATester applies to the tested shapes. Example: A (0,0)-(10,10)
    ''' and B (20,0)-(30,10) give Facteur1 = 98.5, MargeX2 = 0 and Miny2 = 985.
    ''' </summary>
    Public Sub RecalculerCoordonneesPolygonesRegionSelect()
        Dim NombrePolygones As Long = PolygonesRegionSelect(0).NumCoord
        Minx1 = Double.MaxValue : Miny1 = Double.MaxValue
        Maxx1 = Double.MinValue : Maxy1 = Double.MinValue
        For i As Long = 1 To NombrePolygones
            For j As Long = 0 To PolygonesRegionSelect(i).NumCoord - 1     'le dernier point répète le premier
                Minx1 = Math.Min(Minx1, PolygonesRegionSelect(i).Coord(j).X)
                Maxx1 = Math.Max(Maxx1, PolygonesRegionSelect(i).Coord(j).X)
                Miny1 = Math.Min(Miny1, PolygonesRegionSelect(i).Coord(j).Y)
                Maxy1 = Math.Max(Maxy1, PolygonesRegionSelect(i).Coord(j).Y)
            Next
        Next
        EtendueX1 = Maxx1 - Minx1
        EtendueY1 = Maxy1 - Miny1
        FacteurX1 = 2955 / EtendueX1
        FacteurY1 = 2955 / EtendueY1
        Facteur1 = Math.Min(FacteurX1, FacteurY1)      'même échelle sur les deux axes
        MargeX2 = (2955 - EtendueX1 * Facteur1) / 2   'marges qui centrent le dessin
        Miny2 = (2955 - EtendueY1 * Facteur1) / 2
        Minx2 = MargeX2
        Maxx2 = 2955 - MargeX2

        For i As Long = 1 To NombrePolygones
            For j As Long = 0 To PolygonesRegionSelect(i).NumCoord
                PolygonesRegionSelect(i).Coord(j).X = (PolygonesRegionSelect(i).Coord(j).X - Minx1) * Facteur1 + MargeX2
                PolygonesRegionSelect(i).Coord(j).Y = 2955 - (PolygonesRegionSelect(i).Coord(j).Y - Miny1) * Facteur1 - Miny2
            Next
        Next
    End Sub

    ''' <summary>
    ''' Places every vertex of the record read by LireElementSHPATester against the outlines
    ''' TabPathRegionSelect: inside an area (an odd number of its rings, so not in a hole), on one
    ''' of them (within half a pixel), or outside all of them. One vertex outside rejects the
    ''' record. A record whose vertices all lie on the outlines (a point on an edge, a shape
    ''' superposed on an area) is kept only when Form5.CheckBox1 is ticked. A kept record adds 1
    ''' to Nlist1 and its code to ListIdentifiantsSelect.
    ''' </summary>
    Public Sub TestInclusionShapes(ByRef Nlist1 As Long)
        Dim PlumeContour As New Pen(Color.Black, 1)
        Dim NombreSommets As Long = 0, Interieur As Boolean = False, Dehors As Boolean = False
        For k As Long = 1 To PolygonesRegionATester(0).NumCoord
            ' Coord(1 à NumCoord) couvre tous les sommets : le seul d'un point, ceux d'un anneau
            ' dont Coord(NumCoord) répète Coord(0).
            For j As Long = 1 To PolygonesRegionATester(k).NumCoord
                Dim Sommet As PointF = PolygonesRegionATester(k).Coord(j)
                NombreSommets += 1
                ' Dans une zone : dans un nombre impair de ses anneaux (ceux de même identifiant),
                ' si bien qu'un sommet dans un trou n'est pas dedans.
                Dim ZonesImpaires As New HashSet(Of String)
                For i As Long = 1 To UBound(TabPathRegionSelect)
                    Dim Iden As String = PolygonesRegionSelect(i).Iden
                    If TabPathRegionSelect(i).IsVisible(Sommet) AndAlso Not ZonesImpaires.Remove(Iden) Then ZonesImpaires.Add(Iden)
                Next
                Dim Dedans As Boolean = ZonesImpaires.Count > 0
                ' Le contour, plus lent à tester, n'est cherché que pour un sommet hors des zones
                ' et tant qu'aucun sommet franchement intérieur n'a été trouvé.
                If Not Dedans Or Not Interieur Then
                    Dim SurContour As Boolean = False
                    For i As Long = 1 To UBound(TabPathRegionSelect)
                        If TabPathRegionSelect(i).IsOutlineVisible(Sommet, PlumeContour) Then SurContour = True : Exit For
                    Next
                    If Dedans And Not SurContour Then Interieur = True
                    If Not Dedans And Not SurContour Then Dehors = True : Exit For
                End If
            Next
            If Dehors Then Exit For
        Next
        PlumeContour.Dispose()

        If Not Dehors And (Interieur Or (NombreSommets > 0 And Form5.CheckBox1.Checked)) Then
            Nlist1 += 1
            NombreEnregistrementsSelectionnesFinal += 1
            NumIdentifiantsSelect += 1
            If NumIdentifiantsSelect > UBound(ListIdentifiantsSelect) Then
                ReDim Preserve ListIdentifiantsSelect(UBound(ListIdentifiantsSelect) + 10000)
            End If
            ListIdentifiantsSelect(NumIdentifiantsSelect) = PolygonesRegionATester(1).Iden
        End If
        PolygonesRegionATester(0).NumCoord = 0      'vide pour l'enregistrement suivant
    End Sub
End Module
