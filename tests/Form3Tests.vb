''' <summary>
''' Tâches 11 et 13 : Form3 et les procédures de ShapeSelection qui suivent l'attente du module,
''' sur un petit shapefile de points écrit par le test (champs ID et ZONE).
''' </summary>
Public Class Form3Tests

    Private Shared ReadOnly Zones As String() = {"Nord", "Sud", "Est", "Nord", "Sud", "Est", ""}

    <Fact>
    Public Sub Tache11_ExtraitLesEnregistrementsDesValeursCochees()
        Dim Dossier = NouveauDossier()
        EcrireShapefile(Dossier, "communes")
        Dim F3 = PreparerForm3(False)
        ' Une tâche précédente (12, 15) a lu un .dbf, Form3 caché.
        LireDBF(Dossier & "\communes.dbf", "UTF-8")
        F3.Panel4.Hide()
        F3.Show()
        F3.Panel1.Visible = True
        ' Ce que fait OuvrirFichierSHP_SELECTIONNER après le choix du .shp
        FichierSHP = Dossier & "\communes.shp"
        RepertoireOrigine = Dossier
        NomCourtFichierEntree = "communes"
        NomFichierShp = Dossier & "\communes.shp"
        NomFichierDbf = Dossier & "\communes.dbf"
        NomFichierShx = Dossier & "\communes.shx"
        NomFichierPrj = Dossier & "\communes.prj"
        RepertoireDestination = RepertoireOrigine & RechercheResource("T0059")
        Directory.CreateDirectory(RepertoireDestination)
        LireCPG(Dossier & "\communes.cpg", EncodageDBF)
        LireDBF(NomFichierDbf, EncodageDBF)
        ' LireDBF laisse le fichier libre
        File.Open(NomFichierDbf, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose()
        F3.Button1.Show()

        ' Un premier champ, puis ZONE : la liste ne garde que les valeurs du dernier champ choisi.
        F3.ListBox1.SelectedIndex = 1
        F3.ListBox1.SelectedIndex = 2
        ' Une valeur vide est listée, et cochée, comme X.
        Assert.Equal({"X", "Est", "Nord", "Sud"}, F3.CheckedListBox1.Items.Cast(Of String)())
        Assert.True(F3.CheckedListBox1.Visible)
        F3.CheckedListBox1.SetItemChecked(0, True)
        F3.CheckedListBox1.SetItemChecked(1, True)
        F3.CheckedListBox1.SetItemChecked(2, True)
        F3.Button1.PerformClick()
        Assert.Equal(1L, ControleBoutonQuitter)
        Appeler("ExtraireSHP_DBF", NomFichierDbf, NomFichierShp, NomFichierShx, RepertoireDestination, "")

        Dim Sortie = Path.Combine(Dossier, "Selection", "communes" & RechercheResource("T0066"))
        Dim Lignes = RelireDbf(Sortie & ".dbf")
        Assert.Equal({"1|Nord", "3|Est", "4|Nord", "6|Est", "7|"}, Lignes)
        ' Index : 5 points de 20 octets, à la suite les uns des autres après l'en-tête de 100 octets
        Assert.Equal({50, 64, 78, 92, 106}, RelireShx(Sortie & ".shx").Select(Function(e) e(0)))
        Assert.All(RelireShx(Sortie & ".shx"), Sub(e) Assert.Equal(10, e(1)))
        Dim Shp = File.ReadAllBytes(Sortie & ".shp")
        Assert.Equal(Shp.Length \ 2, EntierBE(Shp, 24))
        Assert.Equal(3.0, BitConverter.ToDouble(Shp, 100 + 28 + 12))
        Assert.True(File.Exists(Sortie & ".cpg"))

        ' Un fichier MULTI (bouton Button11) sur le champ ID, aux codes d'un caractère : une couche
        ' par nom de sa première colonne, dont la dernière du fichier trié (Centre) a deux lignes.
        Dim Multi = Path.Combine(Dossier, "MULTI_zones.txt")
        File.WriteAllLines(Multi, {"Ouest" & vbTab & "1", "Ouest" & vbTab & "2", "Ouest" & vbTab & "4", "Ouest" & vbTab & "5", "Centre" & vbTab & "3", "Centre" & vbTab & "6"})
        F3.ListBox1.SelectedIndex = 1
        FermerMessages(AddressOf F3.Button11.PerformClick, Multi)
        Assert.Equal(2L, ControleBoutonQuitter)
        For Each Couche In {("Ouest", {"1|Nord", "2|Sud", "4|Nord", "5|Sud"}), ("Centre", {"3|Est", "6|Est"})}
            Assert.Equal(Couche.Item2, RelireDbf(Path.Combine(Dossier, Couche.Item1, Couche.Item1 & "_communes.dbf")))
        Next
        F3.Dispose()
        Directory.Delete(Dossier, True)
    End Sub

    <Fact>
    Public Sub Tache13_RecodeLeChampChoisiEtCopieLaGeometrie()
        Dim Dossier = NouveauDossier()
        EcrireShapefile(Dossier, "communes")
        Dim F3 = PreparerForm3(True)
        F3.Panel3.Hide()
        F3.Show()
        F3.Panel1.Visible = True
        ' Ce que fait OuvrirFichierSHP_RECODER après le choix du .shp et du fichier de recodage
        RepertoireOrigine = Dossier
        NomCourtFichierEntree = "communes"
        NomFichierPrj = Dossier & "\communes.prj"
        RepertoireDestination = RepertoireOrigine & RechercheResource("T0104")
        Directory.CreateDirectory(RepertoireDestination)
        ' Ce que LireRECODE lit de « ZONE<tab>REGION / Nord<tab>Région Nord / Sud<tab>R-S » : les
        ' titres dans ListBox2, les codes avec une ligne vide de plus en fin de tableau.
        F3.ListBox2.Items.AddRange({"ZONE", "REGION"})
        ReDim CodesRecodage(2, 3)
        CodesRecodage(1, 1) = "Nord" : CodesRecodage(2, 1) = "Région Nord"
        CodesRecodage(1, 2) = "Sud" : CodesRecodage(2, 2) = "R-S"
        nLignesRecode = 3
        LireCPG(Dossier & "\communes.cpg", EncodageDBF)
        LireDBF(Dossier & "\communes.dbf", EncodageDBF)
        F3.Button1.Show()

        F3.ListBox1.SelectedIndex = 2
        F3.ListBox2.SelectedIndex = 1
        Assert.Equal(0, F3.CheckedListBox1.Items.Count)
        F3.Button1.PerformClick()
        Assert.Equal(1L, ControleBoutonQuitter)
        ' Le fichier suivant du dossier verra ses champs relus
        Assert.False(DejaLuDBF)
        FermerMessages(Sub() Appeler("RecoderDBF", Dossier & "\communes.dbf", RepertoireDestination, Dossier))

        Dim Sortie = Path.Combine(Dossier, "Recodage", "communes" & RechercheResource("T0105"))
        Dim Lignes = RelireDbf(Sortie & ".dbf")
        ' Le code recodé remplit 254 octets, un accent compris.
        Assert.Equal({"1|Nord|Région Nord", "2|Sud|R-S", "3|Est|", "4|Nord|Région Nord", "5|Sud|R-S", "6|Est|", "7||"}, Lignes)
        Assert.Equal(File.ReadAllBytes(Dossier & "/communes.shp"), File.ReadAllBytes(Sortie & ".shp"))
        Assert.Equal(File.ReadAllBytes(Dossier & "/communes.shx"), File.ReadAllBytes(Sortie & ".shx"))
        F3.Dispose()
        Directory.Delete(Dossier, True)
    End Sub

    <Fact>
    Public Sub Form3_LoadGardeLesTextesDeLaTache13()
        Dim F3 = PreparerForm3(True)
        ' Form0 écrit ces textes avant Show pour la tâche 13
        F3.Label2.Text = RechercheResource("T0107")
        F3.Show()
        Assert.Equal(RechercheResource("T0107"), F3.Label2.Text)
        Assert.Equal(RechercheResource("T0083"), F3.Button1.Text)
        F3.Dispose()

        F3 = PreparerForm3(False)
        F3.Show()
        Assert.Equal(RechercheResource("T0084"), F3.Label2.Text)
        F3.Dispose()

    End Sub

    ' ---- Outils du test ----

    Private Shared Function PreparerForm3(Recoder As Boolean) As Form3
        ChargerTraductions()
        Eclats.My.MyProject.Forms.Form3.Dispose()
        RecoderSHP = Recoder
        DejaLuDBF = False
        YaMulti = False
        ControleBoutonQuitter = 0
        Return Eclats.My.MyProject.Forms.Form3
    End Function

    Private Shared Sub Appeler(Nom As String, ParamArray Args As Object())
        GetType(ShapeSelection).GetMethod(Nom, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Args)
    End Sub

    Private Shared Function NouveauDossier() As String
        Dim Dossier = Path.Combine(Path.GetTempPath(), "eclats_form3_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dossier)
        Return Dossier
    End Function

    ''' <summary>Points (i, i) avec les champs ID (C 4) et ZONE (C 10).</summary>
    Private Shared Sub EcrireShapefile(Dossier As String, Nom As String)
        Dim n = Zones.Length
        For Each Ext In {".shp", ".shx"}
            Using w As New BinaryWriter(File.Create(Path.Combine(Dossier, Nom & Ext)))
                w.Write(OctetsBE(9994)) : w.Write(New Byte(19) {})
                w.Write(OctetsBE(If(Ext = ".shp", 50 + 14 * n, 50 + 4 * n)))
                w.Write(1000) : w.Write(1)
                For Each v In {1.0, 1.0, CDbl(n), CDbl(n)} : w.Write(v) : Next
                w.Write(New Byte(31) {})
                For i = 1 To n
                    If Ext = ".shp" Then
                        w.Write(OctetsBE(i)) : w.Write(OctetsBE(10)) : w.Write(1) : w.Write(CDbl(i)) : w.Write(CDbl(i))
                    Else
                        w.Write(OctetsBE(50 + 14 * (i - 1))) : w.Write(OctetsBE(10))
                    End If
                Next
            End Using
        Next
        Using w As New BinaryWriter(File.Create(Path.Combine(Dossier, Nom & ".dbf")))
            w.Write(CByte(3)) : w.Write(New Byte() {126, 1, 1}) : w.Write(n)
            w.Write(CShort(32 + 32 * 2 + 1)) : w.Write(CShort(1 + 4 + 10)) : w.Write(New Byte(19) {})
            For Each Champ In {("ID", 4), ("ZONE", 10)}
                w.Write(Text.Encoding.ASCII.GetBytes(Champ.Item1.PadRight(11, Chr(0)) & "C"))
                w.Write(New Byte(3) {}) : w.Write(CByte(Champ.Item2)) : w.Write(New Byte(14) {})
            Next
            w.Write(CByte(13))
            For i = 1 To n
                w.Write(Text.Encoding.ASCII.GetBytes(" " & CStr(i).PadRight(4) & Zones(i - 1).PadRight(10)))
            Next
            w.Write(CByte(26))
        End Using
    End Sub

    ''' <summary>Les enregistrements d'un .dbf, champs rognés et joints par |.</summary>
    Private Shared Function RelireDbf(Chemin As String) As List(Of String)
        Dim d = File.ReadAllBytes(Chemin)
        Dim n = BitConverter.ToInt32(d, 4), Entete = BitConverter.ToInt16(d, 8), Long1 = BitConverter.ToInt16(d, 10)
        Dim Largeurs As New List(Of Integer)
        For k = 32 To Entete - 2 Step 32
            Largeurs.Add(d(k + 16))
        Next
        Assert.Equal(Entete + n * Long1 + 1, d.Length)
        Assert.Equal(Long1, 1 + Largeurs.Sum())
        Dim Lignes As New List(Of String)
        For i = 0 To n - 1
            Dim Pos = Entete + i * Long1 + 1
            Dim Champs As New List(Of String)
            For Each L In Largeurs
                Champs.Add(Text.Encoding.UTF8.GetString(d, Pos, L).Trim())
                Pos += L
            Next
            Lignes.Add(String.Join("|", Champs))
        Next
        Return Lignes
    End Function

    ''' <summary>Les entrées (position, longueur) d'un .shx, en mots de 16 bits.</summary>
    Private Shared Function RelireShx(Chemin As String) As List(Of Integer())
        Dim x = File.ReadAllBytes(Chemin)
        Assert.Equal(x.Length \ 2, EntierBE(x, 24))
        Return Enumerable.Range(0, (x.Length - 100) \ 8).Select(Function(i) {EntierBE(x, 100 + 8 * i), EntierBE(x, 104 + 8 * i)}).ToList()
    End Function

    Private Shared Function OctetsBE(v As Integer) As Byte()
        Dim b = BitConverter.GetBytes(v)
        Array.Reverse(b)
        Return b
    End Function

    Private Shared Function EntierBE(b As Byte(), Pos As Integer) As Integer
        Dim t = b.Skip(Pos).Take(4).Reverse().ToArray()
        Return BitConverter.ToInt32(t, 0)
    End Function

End Class
