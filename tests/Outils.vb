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

    ''' <summary>
    ''' Runs the procedure and closes the modal windows it opens, as the user presses OK; a file
    ''' dialog is answered with Fichier.
    ''' </summary>
    Friend Sub FermerMessages(Procedure As Action, Optional Fichier As String = Nothing)
        Using Minuteur As New Windows.Forms.Timer With {.Interval = 300}
            AddHandler Minuteur.Tick, Sub()
                                          For Each Fenetre In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
                                              If Not Fenetre.Modal Then Continue For
                                              ' Mono's file dialog is a form whose owner field is the dialog: the
                                              ' name is typed in its box, then its Open button pressed.
                                              Dim Prive = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                                              Dim Dialogue = TryCast(Fenetre.GetType().GetField("owner", Prive)?.GetValue(Fenetre), Windows.Forms.FileDialog)
                                              If Dialogue Is Nothing Then Fenetre.Close() : Continue For
                                              CType(GetType(Windows.Forms.FileDialog).GetField("fileNameComboBox", Prive).GetValue(Dialogue), Windows.Forms.ComboBox).Text = Fichier
                                              CType(GetType(Windows.Forms.FileDialog).GetField("openSaveButton", Prive).GetValue(Dialogue), Windows.Forms.Button).PerformClick()
                                          Next
                                      End Sub
            Minuteur.Start()
            Procedure()
        End Using
    End Sub

End Module
