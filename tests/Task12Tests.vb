Imports System.Drawing

''' <summary>
''' Task 12: Form5 crosses two shapefile layers through Module2.FormerRegionSelection.
''' </summary>
Public Class Task12Tests

    ''' <summary>
    ''' Folder with zones.* (polygons Z in ISO-8859-1, CODE: À = square (0,0)-(10,10) with the hole
    ''' (4,4)-(6,6), C without a shape, B = square (20,0)-(30,10)), points.* (in UTF-8, IDÉ: P1
    ''' (2,3), Pé (7,8) and P (3,3) in À, P3 (25,5) in B, P4 (5,5) in À's hole) and multi.* (a
    ''' multipoint), written by ogr2ogr.
    ''' </summary>
    Private Shared Function CreerCouches() As String
        Dim D = Path.Combine(Path.GetTempPath(), "eclats_t12_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Dim Zones = "{""type"":""FeatureCollection"",""features"":[" &
            "{""type"":""Feature"",""properties"":{""CODE"":""À""},""geometry"":{""type"":""Polygon"",""coordinates"":[[[0,0,1],[10,0,1],[10,10,1],[0,10,1],[0,0,1]],[[4,4,1],[4,6,1],[6,6,1],[6,4,1],[4,4,1]]]}}," &
            "{""type"":""Feature"",""properties"":{""CODE"":""C""},""geometry"":null}," &
            "{""type"":""Feature"",""properties"":{""CODE"":""B""},""geometry"":{""type"":""Polygon"",""coordinates"":[[[20,0,1],[30,0,1],[30,10,1],[20,10,1],[20,0,1]]]}}]}"
        Dim Points = "{""type"":""FeatureCollection"",""features"":[" &
            "{""type"":""Feature"",""properties"":{""IDÉ"":""P1""},""geometry"":{""type"":""Point"",""coordinates"":[2,3]}}," &
            "{""type"":""Feature"",""properties"":{""IDÉ"":""Pé""},""geometry"":{""type"":""Point"",""coordinates"":[7,8]}}," &
            "{""type"":""Feature"",""properties"":{""IDÉ"":""P3""},""geometry"":{""type"":""Point"",""coordinates"":[25,5]}}," &
            "{""type"":""Feature"",""properties"":{""IDÉ"":""P4""},""geometry"":{""type"":""Point"",""coordinates"":[5,5]}}," &
            "{""type"":""Feature"",""properties"":{""IDÉ"":""P""},""geometry"":{""type"":""Point"",""coordinates"":[3,3]}}]}"
        Dim Multi = "{""type"":""FeatureCollection"",""features"":[" &
            "{""type"":""Feature"",""properties"":{""CODE"":""M""},""geometry"":{""type"":""MultiPoint"",""coordinates"":[[2,3],[7,8]]}}]}"
        For Each Couche In {("zones", Zones, "ISO-8859-1"), ("points", Points, "UTF-8"), ("multi", Multi, "UTF-8")}
            Dim Source = Path.Combine(D, Couche.Item1 & ".geojson")
            File.WriteAllText(Source, Couche.Item2)
            Using P = Process.Start(New ProcessStartInfo("ogr2ogr", "-f ""ESRI Shapefile"" -lco ENCODING=" & Couche.Item3 & " """ & Path.Combine(D, Couche.Item1 & ".shp") & """ """ & Source & """") With {.UseShellExecute = False})
                P.WaitForExit()
            End Using
            File.Delete(Source)
        Next
        Return D
    End Function

    ''' <summary>
    ''' Each layer is read with the encoding of its own .cpg; C, ticked but without a shape, adds
    ''' no area; P is kept beside P1. A multipoint area layer is refused with a message.
    ''' </summary>
    <Fact>
    Public Sub FormerRegionSelectionExtraitLesPointsDeAEtLaZoneA()
        ChargerTraductions()
        Dim D = CreerCouches()
        Dim F5 = Eclats.My.MyProject.Forms.Form5
        ' Form0.Button8 sets the folder from SelectionBaseCarto's dialog, then lists the layers.
        DossierBaseCarto = D
        ListerFichiersBaseCarto()
        F5.ListBox1.SelectedItem = "zones"
        F5.ListBox2.SelectedItem = "CODE"
        For Each Code In {"À", "C"}
            F5.CheckedListBox1.SetItemChecked(F5.CheckedListBox1.Items.IndexOf(Code), True)
        Next
        F5.ListBox3.SelectedItem = "points"
        F5.ListBox4.SelectedItem = "IDÉ"
        FermerMessages(AddressOf FormerRegionSelection)

        Assert.EndsWith(" 3", F5.Label13.Text)
        Dim Sortie = Path.Combine(D, "Selection")
        ShapeLecture.LireDBF(Path.Combine(Sortie, "points.dbf"), "UTF-8")
        Assert.Equal(3L, NombreEnregistrementsDBF)
        Assert.Equal({"P1", "Pé", "P"}, {TabDbf(1, 1), TabDbf(1, 2), TabDbf(1, 3)})
        Assert.Equal(100 + 3 * 8, New FileInfo(Path.Combine(Sortie, "points.shx")).Length)
        ShapeLecture.LireDBF(Path.Combine(Sortie, "zones.dbf"), "ISO-8859-1")
        Assert.Equal(2L, NombreEnregistrementsDBF)
        Assert.Equal({"À", "C"}, {TabDbf(1, 1), TabDbf(1, 2)})
        Assert.Equal(100 + 2 * 8, New FileInfo(Path.Combine(Sortie, "zones.shx")).Length)

        DossierBaseCarto = D
        ListerFichiersBaseCarto()
        F5.ListBox1.SelectedItem = "multi"
        F5.ListBox2.SelectedItem = "CODE"
        F5.CheckedListBox1.SetItemChecked(0, True)
        F5.ListBox3.SelectedItem = "points"
        F5.ListBox4.SelectedItem = "IDÉ"
        FermerMessages(AddressOf FormerRegionSelection)
        Assert.Equal("", DossierBaseCarto)

        Eclats.My.MyProject.Forms.Form5 = Nothing
        Directory.Delete(D, True)
    End Sub

    ''' <summary>
    ''' One area, the square (100,100)-(200,200) in pixels. A record is kept when none of its
    ''' vertices is outside; one whose vertices all lie on the outline only when CheckBox1 is ticked.
    ''' </summary>
    <Fact>
    Public Sub TestInclusionShapesGardeLeDedansEtLeContourSelonCheckBox1()
        Dim Zone As New Drawing2D.GraphicsPath
        Zone.AddPolygon({New PointF(100, 100), New PointF(200, 100), New PointF(200, 200), New PointF(100, 200), New PointF(100, 100)})
        TabPathRegionSelect = {Nothing, Zone}
        ReDim PolygonesRegionSelect(1)
        Dim F5 = Eclats.My.MyProject.Forms.Form5
        ReDim ListIdentifiantsSelect(0)
        NumIdentifiantsSelect = 0
        Dim Nlist1 As Long = 0
        ' A point keeps its vertex in Coord(1); a ring fills Coord(0 to n), the last repeating the first.
        Dim Tester = Sub(Iden As String, Coche As Boolean, Sommets As PointF())
                         F5.CheckBox1.Checked = Coche
                         PolygonesRegionATester(1).Iden = Iden
                         If Sommets.Length = 1 Then
                             PolygonesRegionATester(1).Coord = {PointF.Empty, Sommets(0)}
                             PolygonesRegionATester(1).NumCoord = 1
                         Else
                             PolygonesRegionATester(1).Coord = Sommets.Concat({Sommets(0)}).ToArray()
                             PolygonesRegionATester(1).NumCoord = Sommets.Length
                         End If
                         PolygonesRegionATester(0).NumCoord = 1
                         TestInclusionShapes(Nlist1)
                         Assert.Equal(0L, PolygonesRegionATester(0).NumCoord)
                     End Sub

        Tester("DEDANS", False, {New PointF(150, 150)})
        Tester("DEHORS", True, {New PointF(250, 150)})
        Tester("BORD_SANS", False, {New PointF(100, 150)})
        Tester("BORD_AVEC", True, {New PointF(100, 150)})
        ' A ring touching the outline with some vertices is inside; one beside the area is not.
        Tester("ANNEAU_BORDIER", False, {New PointF(100, 120), New PointF(150, 120), New PointF(150, 180), New PointF(100, 180)})
        Tester("ANNEAU_VOISIN", True, {New PointF(200, 120), New PointF(250, 120), New PointF(250, 180), New PointF(200, 180)})

        Assert.Equal(3L, Nlist1)
        Assert.Equal(3L, NumIdentifiantsSelect)
        Assert.Equal({"DEDANS", "BORD_AVEC", "ANNEAU_BORDIER"}, ListIdentifiantsSelect.Skip(1).Take(3))
        Eclats.My.MyProject.Forms.Form5 = Nothing
    End Sub

End Class
