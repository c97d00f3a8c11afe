''' <summary>
''' Tasks 14 (Form4, a shapefile set renamed), 15 and 16 (Form6, a point shapefile from a .dbf or a
''' text file) through the module procedures the forms' buttons call, with the values the dialogs
''' would set; the written files are read back.
''' </summary>
Public Class Form4Form6Tests

    Private Const Texte As String = "CODE;NOM;X;Y" & vbLf & "A1;Alpha;652000.5;6862000.25" & vbLf &
        "B2;Beta;653000;6863000.125" & vbLf & "A1;Alpha bis;654000;6864000" & vbLf & "C3;NA;655000;6865000" & vbLf &
        "D4;Delta;656000.75;6866000"
    Private Shared ReadOnly Points As Double() = {652000.5, 6862000.25, 653000, 6863000.125, 654000, 6864000, 656000.75, 6866000}

    Shared Sub New()
        ChargerTraductions()
    End Sub

    Private Shared Function F6() As Form6
        Return Eclats.My.MyProject.Forms.Form6
    End Function

    Private Shared Function Dossier() As String
        Dim d = Path.Combine(Path.GetTempPath(), "eclats_f46_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(d, "sortie"))
        Return d
    End Function

    ''' <summary>The source folder as the dialogs set it; the output goes to its "sortie" folder.</summary>
    Private Shared Sub Dossiers(d As String, Nom As String)
        RepertoireOrigine = d
        NomFichierOrigine = Nom
        RepertoireSelection = Path.Combine(d, "sortie") & "\"
    End Sub

    ''' <summary>Picks the columns, then runs the create button's call; its closing message is answered.</summary>
    Private Shared Sub Creer(Code As String, Un As Boolean)
        F6.ListBox2.SelectedItem = Code
        F6.ListBox3.SelectedItem = "X"
        F6.ListBox1.SelectedItem = "Y"
        F6.CheckBox1.Checked = Un
        FermerMessages(Sub() DBF2SHP(EncodageDBF))
        Eclats.My.MyProject.Forms.Form0.Hide()
    End Sub

    Private Shared Function LirePoints(Shp As String) As Double()
        Dim b = File.ReadAllBytes(Shp)
        Dim n = (b.Length - 100) \ 28
        Dim p(2 * n - 1) As Double
        For i = 0 To n - 1
            Assert.Equal(1, BitConverter.ToInt32(b, 100 + 28 * i + 8))
            p(2 * i) = BitConverter.ToDouble(b, 100 + 28 * i + 12)
            p(2 * i + 1) = BitConverter.ToDouble(b, 100 + 28 * i + 20)
        Next
        Return p
    End Function

    ''' <summary>Column Champ of each record of a .dbf, trimmed.</summary>
    Private Shared Function LireColonne(Dbf As String, Champ As String) As String()
        Dim b = File.ReadAllBytes(Dbf)
        Dim n = BitConverter.ToInt32(b, 4), Entete = BitConverter.ToInt16(b, 8), Longueur = BitConverter.ToInt16(b, 10)
        Dim Position = 1, Largeur = 0, k = 32
        Do While b(k) <> 13
            Dim Nom = Text.Encoding.ASCII.GetString(b, k, 11).TrimEnd(Chr(0))
            If Nom = Champ Then Largeur = b(k + 16) : Exit Do
            Position += b(k + 16)
            k += 32
        Loop
        Assert.NotEqual(0, Largeur)
        Return Enumerable.Range(0, n).Select(Function(i) Text.Encoding.UTF8.GetString(b, Entete + i * Longueur + Position, Largeur).Trim()).ToArray()
    End Function

    ''' <summary>A dBase III file: fields given as "NAME,C,width" or "NAME,N,width,decimals".</summary>
    Private Shared Sub EcrireDbf(Chemin As String, Champs As String(), Lignes As String()())
        Dim s As New MemoryStream, w As New BinaryWriter(s)
        Dim Defs = Champs.Select(Function(c) c.Split(","c)).ToArray()
        w.Write(CByte(3)) : w.Write(New Byte() {126, 1, 1})
        w.Write(Lignes.Length)
        w.Write(CShort(32 * Defs.Length + 33))
        w.Write(CShort(1 + Defs.Sum(Function(d) CInt(d(2)))))
        w.Write(New Byte(19) {})
        For Each d In Defs
            Dim Nom(10) As Byte
            Text.Encoding.ASCII.GetBytes(d(0)).CopyTo(Nom, 0)
            w.Write(Nom) : w.Write(CByte(Asc(d(1)))) : w.Write(New Byte(3) {})
            w.Write(CByte(d(2))) : w.Write(CByte(If(d.Length > 3, d(3), "0"))) : w.Write(New Byte(13) {})
        Next
        w.Write(CByte(13))
        For Each l In Lignes
            w.Write(CByte(32))
            For j = 0 To Defs.Length - 1
                Dim Largeur = CInt(Defs(j)(2))
                w.Write(Text.Encoding.ASCII.GetBytes(If(Defs(j)(1) = "N", l(j).PadLeft(Largeur), l(j).PadRight(Largeur))))
            Next
        Next
        w.Write(CByte(26))
        File.WriteAllBytes(Chemin, s.ToArray())
    End Sub

    ''' <summary>What Form0's Button14 does once its dialogs are answered, up to the filled lists.</summary>
    Private Shared Sub OuvrirDbf(d As String, Nom As String)
        Dossiers(d, Nom)
        FichierDBF = Path.Combine(d, Nom & ".dbf")
        YaFichierDBF = True
        ShapeLecture.LireCPG(Path.Combine(d, Nom & ".cpg"), EncodageDBF)
        ShapeLecture.LireDBF(FichierDBF, EncodageDBF)
        GetType(Module4).GetMethod("VersShapefileFichierDBFLire", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {FichierDBF})
    End Sub

    <Fact>
    Public Sub Tache14RenommeChaqueFichierDuJeu()
        Dim d = Dossier()
        For Each e In {".shp", ".shx", ".dbf", ".prj", ".cpg"}
            File.WriteAllText(Path.Combine(d, "communes" & e), e)
        Next
        File.WriteAllText(Path.Combine(d, "communes.shp.xml"), "")
        CheminShapefileATraiter = d
        Dim F4 = Eclats.My.MyProject.Forms.Form4
        F4.TextBox1.Text = "communes"
        F4.TextBox2.Text = "test"

        RenommerSHP()

        For Each e In {".shp", ".shx", ".dbf", ".prj", ".cpg"}
            Assert.Equal(e, File.ReadAllText(Path.Combine(d, "test" & e)))
            Assert.False(File.Exists(Path.Combine(d, "communes" & e)))
            Assert.Contains("communes" & e & " ► test" & e, F4.ListBox1.Items.Cast(Of String)())
        Next
        Assert.True(File.Exists(Path.Combine(d, "communes.shp.xml")))
        Assert.Equal(5, F4.ListBox1.Items.Count)
        F4.Dispose()
    End Sub

    <Fact>
    Public Sub Tache16PointsDepuisUnFichierTexte()
        Dim d = Dossier()
        Dossiers(d, "points")
        File.WriteAllText(Path.Combine(d, "points.txt"), Texte)
        File.WriteAllText(Path.Combine(d, "points.prj"), "PROJCS[""RGF93""]")
        F6.RadioButton2.Checked = True
        VersShapefileFichierTXTLire(Path.Combine(d, "points.txt"))
        Creer("CODE", False)

        ' The NA line is dropped.
        Assert.Equal(Points, LirePoints(Path.Combine(d, "sortie", "CODE.shp")))
        Assert.Equal({"A1", "B2", "A1", "D4"}, LireColonne(Path.Combine(d, "sortie", "CODE.dbf"), "_CODE"))
        Assert.Equal({"ALPHA", "BETA", "ALPHA BIS", "DELTA"}, LireColonne(Path.Combine(d, "sortie", "CODE.dbf"), "NOM"))
        Assert.Equal("PROJCS[""RGF93""]", File.ReadAllText(Path.Combine(d, "sortie", "CODE.prj")))
        ' Both headers give the extent of the points written: Xmin, Ymin, Xmax, Ymax from byte 36.
        For Each f In {"CODE.shp", "CODE.shx"}
            Dim b = File.ReadAllBytes(Path.Combine(d, "sortie", f))
            Assert.Equal({652000.5, 6862000.25, 656000.75, 6866000}, Enumerable.Range(0, 4).Select(Function(i) BitConverter.ToDouble(b, 36 + 8 * i)))
        Next
    End Sub

    <Fact>
    Public Sub Tache15PointsDepuisUnDbf()
        Dim d = Dossier()
        EcrireDbf(Path.Combine(d, "villes.dbf"), {"CODE,C,4", "NOM,C,12", "X,N,12,3", "Y,N,12,3"},
                  {({"A1", "Alpha", "652000.500", "6862000.250"}), ({"B2", "Beta", "653000.000", "6863000.125"}),
                   ({"A1", "Alpha bis", "654000.000", "6864000.000"}), ({"D4", "Delta", "656000.750", "6866000.000"})})
        OuvrirDbf(d, "villes")
        Creer("CODE", False)

        Assert.Equal(Points, LirePoints(Path.Combine(d, "sortie", "CODE.shp")))
        Assert.Equal({"A1", "B2", "A1", "D4"}, LireColonne(Path.Combine(d, "sortie", "CODE.dbf"), "_CODE"))
        Assert.Equal({"652000.500", "653000.000", "654000.000", "656000.750"}, LireColonne(Path.Combine(d, "sortie", "CODE.dbf"), "X"))

        ' Create pressed before any column is chosen: the run ends with its message, its set named "".
        OuvrirDbf(d, "villes")
        Assert.Null(Record.Exception(Sub() FermerMessages(Sub() DBF2SHP(EncodageDBF))))
        Eclats.My.MyProject.Forms.Form0.Hide()
        Assert.True(File.Exists(Path.Combine(d, "sortie", ".cpg")))
    End Sub

    ''' <summary>A numeric identifier is right-aligned in a field as wide as its longest value.</summary>
    <Fact>
    Public Sub IdentifiantNumeriquePlusCourtQueSonChamp()
        Dim d = Dossier()
        EcrireDbf(Path.Combine(d, "n.dbf"), {"ID,N,10", "X,N,8", "Y,N,8"},
                  {({"1", "10", "20"}), ({"22", "11", "21"}), ({"333", "12", "22"})})
        OuvrirDbf(d, "n")
        Creer("ID", False)

        Dim b = File.ReadAllBytes(Path.Combine(d, "sortie", "ID.dbf"))
        Assert.Equal(3, b(32 + 16))
        Assert.Equal({"  1", " 22", "333"}, Enumerable.Range(0, 3).Select(Function(i) Text.Encoding.ASCII.GetString(b, BitConverter.ToInt16(b, 8) + i * BitConverter.ToInt16(b, 10) + 1, 3)))
    End Sub

    ''' <summary>
    ''' CheckBox1 keeps the first point of each code, D beside D4; the record count and the file
    ''' lengths in the headers are then those of the points written. The code field is as wide as
    ''' the longest code in bytes, BÉ taking three.
    ''' </summary>
    <Fact>
    Public Sub UnSeulPointParCode()
        Dim d = Dossier()
        Dossiers(d, "points")
        File.WriteAllText(Path.Combine(d, "points.txt"), Texte & vbLf & "D;Dee;657000;6867000" & vbLf & "BÉ;Bee;658000;6868000")
        F6.RadioButton2.Checked = True
        VersShapefileFichierTXTLire(Path.Combine(d, "points.txt"))
        Creer("CODE", True)

        Dim Shp = Path.Combine(d, "sortie", "CODE.shp"), Shx = Path.Combine(d, "sortie", "CODE.shx")
        Assert.Equal({652000.5, 6862000.25, 653000, 6863000.125, 656000.75, 6866000, 657000, 6867000, 658000, 6868000}, LirePoints(Shp))
        Assert.Equal({"A1", "B2", "D4", "D", "BÉ"}, LireColonne(Path.Combine(d, "sortie", "CODE.dbf"), "_CODE"))
        For Each f In {Shp, Shx}
            Dim b = File.ReadAllBytes(f)
            Assert.Equal(b.Length \ 2, (CInt(b(24)) << 24) Or (CInt(b(25)) << 16) Or (CInt(b(26)) << 8) Or b(27))
        Next
        Assert.Equal(100 + 5 * 8, New FileInfo(Shx).Length)
    End Sub

    ''' <summary>The "other" separator is the one typed in Form6; a first line of values is kept as a record.</summary>
    <Fact>
    Public Sub LectureTexteAutreSeparateurEtSansEntete()
        Dim d = Dossier()
        File.WriteAllText(Path.Combine(d, "a.txt"), Texte.Replace(";", "|"))
        F6.RadioButton5.Checked = True
        F6.TextBox1.Text = "|"
        VersShapefileFichierTXTLire(Path.Combine(d, "a.txt"))
        Assert.Equal({"CODE", "NOM", "X", "Y"}, F6.ListBox2.Items.Cast(Of String)())
        Assert.Equal(4, NombreEnregistrementsDBF)

        File.WriteAllText(Path.Combine(d, "b.txt"), "A1|Alpha|652000.5|6862000.25" & vbLf & "B2|Beta|653000|6863000.125")
        VersShapefileFichierTXTLire(Path.Combine(d, "b.txt"))
        Assert.Equal({"Var1", "Var2", "Var3", "Var4"}, F6.ListBox3.Items.Cast(Of String)())
        Assert.Equal(2, NombreEnregistrementsDBF)
        Assert.Equal("652000.5", TabDbf(3, 1))
        F6.Dispose()
    End Sub

End Class
