''' <summary>
''' What several test classes need: the program's texts, loaded as Splash loads them, and an answer
''' to the message boxes a run ends with.
''' </summary>
Friend Module Outils

    ''' <summary>
    ''' LireTraduction trims its table to the lines read: the table gets back its declared size so
    ''' that the next load fits.
    ''' </summary>
    Friend Sub ChargerTraductions()
        ShapeSelection.LireTraduction()
        ReDim Preserve ResourceTraduction(10000)
    End Sub

    ''' <summary>Runs the procedure and closes the modal windows it opens, as the user presses OK.</summary>
    Friend Sub FermerMessages(Procedure As Action)
        Using Minuteur As New Windows.Forms.Timer With {.Interval = 300}
            AddHandler Minuteur.Tick, Sub()
                                          For Each Fenetre In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
                                              If Fenetre.Modal Then Fenetre.Close()
                                          Next
                                      End Sub
            Minuteur.Start()
            Procedure()
        End Using
    End Sub

End Module
