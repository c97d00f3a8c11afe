Imports SpreadsheetLight

''' <summary>
''' The workbook layer as the program's modules use it.
''' </summary>
Public Class SpreadsheetTests

    <Fact>
    Public Sub Excel_nCols_nLignesCompteUnClasseurEcrit()
        Dim Chemin = Path.Combine(Path.GetTempPath(), "eclats_ncols.xlsx")
        Dim Doc As New SLDocument()
        Doc.SetCellValue(1, 1, "CODGEO")
        Doc.SetCellValue(1, 2, "NOM")
        Doc.SetCellValue(1, 4, "POPULATION")
        For Ligne = 2 To 5
            Doc.SetCellValue(Ligne, 1, "0100" & Ligne)
            Doc.SetCellValue(Ligne, 4, CDbl(Ligne * 100))
        Next
        Doc.SaveAs(Chemin)

        Dim Relu As New SLDocument(Chemin)
        Dim nLignes, nCols As Integer
        Module5.Excel_nCols_nLignes(nLignes, nCols, Relu)
        Assert.Equal(5, nLignes)
        ' The last header, past the blank third column.
        Assert.Equal(4, nCols)
        Assert.Equal("500", Relu.GetCellValueAsString(5, 4))
        File.Delete(Chemin)
    End Sub

End Class
