Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Tasks 21, 22, 23 (Form2) and 17 (Form9): the menu opens the form, its Convertir button asks for a
''' folder and hands each file on to GDAL\bin\ogr2ogr.exe beside the program.
''' </summary>
Public Class GdalTests
    Implements IDisposable

    ' Mono's Application.StartupPath is the folder of the process's first argument: the test host's,
    ' in the SDK. Set as when Eclats.exe runs, it is the test output, which holds GDAL\ and EPSG\.
    <DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
    End Function
    Private ReadOnly Arguments As String() = Environment.GetCommandLineArgs()

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "eclats_gdal_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Messages As New List(Of String)

    ''' <summary>A folder holding villes.geojson: one point (Paris) in Lambert-93 (EPSG:2154).</summary>
    Public Sub New()
        Directory.CreateDirectory(Dossier)
        File.WriteAllText(Path.Combine(Dossier, "villes.geojson"), "{""type"":""FeatureCollection"",""crs"":{""type"":""name"",""properties"":{""name"":""urn:ogc:def:crs:EPSG::2154""}}," &
            """features"":[{""type"":""Feature"",""properties"":{""nom"":""Paris""},""geometry"":{""type"":""Point"",""coordinates"":[652000,6862000]}}]}")
        ChargerTraductions()
        mono_runtime_set_main_args(1, {Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Eclats.exe")})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mono_runtime_set_main_args(Arguments.Length, Arguments)
    End Sub

    ''' <summary>Debian's ogr2ogr, to make the test data.</summary>
    Private Sub Ogr2ogr(Sortie As String, Entree As String)
        Using P = Process.Start(New ProcessStartInfo("ogr2ogr", """" & Path.Combine(Dossier, Sortie) & """ """ & Path.Combine(Dossier, Entree) & """") With {.UseShellExecute = False})
            P.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' Clicks a menu button of Form0, then the Convertir button of the form it opens; the folder dialog
    ''' is answered with Choix (Nothing cancels it) and each MsgBox is closed, its text kept in Messages.
    ''' Returns Label1 of the opened form as its Load left it.
    ''' </summary>
    Private Function Lancer(Bouton As Func(Of Form0, Button), Ouvert As Func(Of Form), Choix As String) As String
        Dim F0 = Eclats.My.MyProject.Forms.Form0
        F0.Show()
        Dim Minuterie As New Timer With {.Interval = 200}
        AddHandler Minuterie.Tick,
            Sub()
                For Each Ouverte In Application.OpenForms.Cast(Of Form).ToList()
                    Dim Arbre = Ouverte.Controls.OfType(Of TreeView).FirstOrDefault()
                    If Arbre IsNot Nothing AndAlso Arbre.GetType().Name = "FolderBrowserTreeView" Then
                        ' What the dialog's tree sets when a folder is picked, then its OK or Cancel.
                        Dim Dialogue = CType(Arbre.GetType().GetField("parentDialog", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Arbre), FolderBrowserDialog)
                        If Choix IsNot Nothing Then Dialogue.SelectedPath = Choix
                        Ouverte.DialogResult = If(Choix Is Nothing, DialogResult.Cancel, DialogResult.OK)
                    ElseIf Ouverte.GetType().Name = "MessageBoxForm" AndAlso Ouverte.DialogResult = DialogResult.None Then
                        Messages.Add(CStr(Ouverte.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Ouverte)))
                        Ouverte.DialogResult = DialogResult.OK
                    End If
                Next
            End Sub
        Minuterie.Start()
        Bouton(F0).PerformClick()
        Dim F = Ouvert()
        Dim Version = F.Controls.Find("Label1", True)(0).Text
        CType(F.Controls.Find("Button1", True)(0), Button).PerformClick()
        Minuterie.Dispose()
        ' Every ending goes back to the menu.
        Assert.True(F.IsDisposed)
        Assert.True(F0.Visible)
        F0.Hide()
        Return Version
    End Function

    <Fact>
    Public Sub Tache21_GpkgEtGeoJsonDonnentLeursShapefiles()
        Ogr2ogr("routes.gpkg", "villes.geojson")
        File.Copy(Path.Combine(Dossier, "villes.geojson"), Path.Combine(Dossier, "lacs.geojson"))
        Dim Version = Lancer(Function(F0) F0.Button4, Function() Eclats.My.MyProject.Forms.Form2, Dossier)
        Assert.StartsWith("Version : GDAL", Version)
        ' The GeoPackage's folder holds its layer, named after the GeoJSON it was made from.
        Assert.True(File.Exists(Path.Combine(Dossier, "routesExport_Shapefiles", "villes.shp")))
        ' Both GeoJSON files of the run keep their output in the shared folder, made by the first.
        Assert.True(File.Exists(Path.Combine(Dossier, "Export_Shapefiles", "villes.shp")))
        Assert.True(File.Exists(Path.Combine(Dossier, "Export_Shapefiles", "lacs.shp")))
        ' The count follows the text of the last file's kind.
        Assert.Contains("3" & vbNewLine, Messages.Single())
        Directory.Delete(Dossier, True)
    End Sub

    <Fact>
    Public Sub Tache22_ShapefilesDonnentExportGpkg()
        Ogr2ogr("villes.shp", "villes.geojson")
        Ogr2ogr("routes.shp", "villes.geojson")
        File.Delete(Path.Combine(Dossier, "villes.geojson"))
        Lancer(Function(F0) F0.Button11, Function() Eclats.My.MyProject.Forms.Form2, Dossier)
        Dim Gpkg = Path.Combine(Dossier, "Export_GPKG.gpkg")
        Assert.True(File.Exists(Gpkg))
        ' The two layers are tables of the GeoPackage (an SQLite file).
        Dim Contenu = File.ReadAllText(Gpkg, Text.Encoding.ASCII)
        Assert.Contains("CREATE TABLE ""villes""", Contenu)
        Assert.Contains("CREATE TABLE ""routes""", Contenu)
        Directory.Delete(Dossier, True)
    End Sub

    <Fact>
    Public Sub Tache23_ShapefilesDonnentExportGeoJson()
        Ogr2ogr("villes.shp", "villes.geojson")
        File.Delete(Path.Combine(Dossier, "villes.geojson"))
        Lancer(Function(F0) F0.Button12, Function() Eclats.My.MyProject.Forms.Form2, Dossier)
        Assert.Contains("""Paris""", File.ReadAllText(Path.Combine(Dossier, "Export_GeoJson", "villes.geojson")))
        Directory.Delete(Dossier, True)
    End Sub

    <Fact>
    Public Sub Tache17_Lambert93VersWgs84DonneDesDegres()
        Ogr2ogr("villes.shp", "villes.geojson")
        Dim Version = Lancer(Function(F0) F0.Button17, Function() Eclats.My.MyProject.Forms.Form9, Dossier)
        Assert.StartsWith("Version : GDAL", Version)
        ' First point of the shapefile: X and Y follow the 100-byte header, the record header and the shape type.
        Dim Octets = File.ReadAllBytes(Path.Combine(Dossier, "EPSG_4326", "villes.shp"))
        Assert.InRange(BitConverter.ToDouble(Octets, 112), 2.34, 2.35)
        Assert.InRange(BitConverter.ToDouble(Octets, 120), 48.85, 48.86)
        Directory.Delete(Dossier, True)
    End Sub

    <Fact>
    Public Sub DossierAbandonneRevientAuMenu()
        Lancer(Function(F0) F0.Button4, Function() Eclats.My.MyProject.Forms.Form2, Nothing)
        Lancer(Function(F0) F0.Button17, Function() Eclats.My.MyProject.Forms.Form9, Nothing)
        Assert.Equal(2, Messages.Count)
        Assert.All(Messages, Sub(m) Assert.StartsWith(RechercheResource("T0240"), m))
        Assert.Empty(Directory.GetDirectories(Dossier))
        Directory.Delete(Dossier, True)
    End Sub

End Class
