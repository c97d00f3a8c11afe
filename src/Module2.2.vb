''' <summary>
''' The part of Module2 that turns the selected outlines into bitmap units and tests each record
''' of the tested layer against them.
''' </summary>
Partial Module Module2
    Public NombreVerificationsForm0 As Integer

    Public Sub RecalculerCoordonneesPolygonesRegionSelect()
    End Sub

    Public Sub TestInclusionShapes(ByRef Nlist1 As Long)
    End Sub
End Module
