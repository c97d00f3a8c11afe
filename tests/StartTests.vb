''' <summary>
''' The start: Splash loads Sprache.spr through LireTraduction, and every text the program looks up
''' must be found in each language it offers.
''' </summary>
Public Class StartTests

    ''' <summary>Every key passed to RechercheResource in the program's sources.</summary>
    Friend Shared Function ClesUtilisees() As List(Of String)
        Dim Src = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src")
        Dim Cles As New SortedSet(Of String)
        ' The three files kept out of the build are left out here too.
        For Each f In Directory.GetFiles(Src, "*.vb").Where(Function(n) Not {"ShapeSelect.vb", "ImporterSHP.vb", "ModuleImporterSHP.vb"}.Contains(Path.GetFileName(n)))
            For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(File.ReadAllText(f), "RechercheResource\(""([^""]+)""\)")
                Cles.Add(m.Groups(1).Value)
            Next
        Next
        Return Cles.ToList()
    End Function

    <Fact>
    Public Sub LireTraductionTrouveChaqueCleDansChaqueLangue()
        ChargerTraductions()
        Assert.Equal("_A", LangueShort)
        Dim Cles = ClesUtilisees()
        Assert.True(Cles.Count > 200)
        ' The seven codes Splash's radio buttons set, French first.
        Try
            For Each Code In {"_A", "_B", "_C", "_D", "_E", "_G", "_J"}
                LangueShort = Code
                For Each Cle In Cles
                    ' Checked first, since a missing key would open a prompt and wait.
                    Assert.Contains(ResourceTraduction, Function(l) l IsNot Nothing AndAlso l.StartsWith(Cle & LangueShort & vbTab))
                    Dim Texte = ShapeSelection.RechercheResource(Cle)
                    Assert.False(String.IsNullOrEmpty(Texte), Cle & Code)
                Next
            Next
        Finally
            LangueShort = "_A"
        End Try
    End Sub

End Class
