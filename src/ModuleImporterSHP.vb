Imports IWshRuntimeLibrary
Imports System.Drawing
Imports System.Math


Module ModuleImporterSHP

    Public WindowsShell As WshShell = New WshShell
    Public RaccourcisFichier As IWshShortcut
    ''' <summary>
    ''' Module fields are initialised on first access, so touching any member here creates the
    ''' WshShell and reads this folder.
    ''' </summary>
    Public CheminMesDocuments As String = WindowsShell.SpecialFolders.Item("MyDocuments")

    Public FichierFond As String

    ''' <summary>
    ''' Nothing until ReDim is run, so check it before reading its length.
    ''' </summary>
    Public FondAI() As CalquesAI
    Public Structure CalquesAI
        Dim NomCalqueAI As String
        Dim NumUnitesCalqueAI As Long
        Dim NumManquantes As Long
        ''' <summary>
        ''' Also Nothing until sized, and each layer sizes its own.
        ''' </summary>
        Dim DataCalque() As DataAI
        Dim MatchData As Integer
        Dim TypeCalque As String
    End Structure
    Public Structure DataAI
        Dim Iden As String 'Identifiant unique
        Dim Nom As String 'Nom habituel de l'entité géographique
        Dim Segment As Long 'Si l'objet graphique est segmenté en plusieurs entités géographiques (ex: N/S/E/W pour KIAMICHI)
        Dim NumCoordAI As Long 'au moins utile dans la partie Legende!
        Dim CoordAI() As PointF 'sous la forme PointF si "ok" qu'il y ait des valeurs décimales!
        Dim CoordEcran() As PointF 'Idem, coordonnées image telles que ramenées à point de contrôle
        Dim Stat As LigneStat
    End Structure
    Public Structure LigneStat
        Dim Matched As Integer
        Dim Iden As String 'de façon à faire correspondre
        Dim Nom As String 'de façon à faire correspondre
        Dim ValeurStat() As String 'le contenu des cellules
    End Structure


    'Variables globales
    Public YminTousCalques As Double
    ''' <summary>
    ''' All four extent bounds start at 0.
    ''' </summary>
    Public YmaxTousCalques As Double
    Public XminTousCalques As Double
    Public XmaxTousCalques As Double

    Public DejaChoisiIdentifiant As Boolean
    Public DejaChoisiProjection As Boolean
    Public nUnitesMax As Long
End Module
