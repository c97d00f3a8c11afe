''' <summary>
''' Acts as the main menu: each button copies its caption into the shared TraitementEnCours, often
''' cutting it at the first "[", then disposes the target form's default instance, hides this menu
''' and shows that form with some controls preset. The target form is one of Form1 through Form9,
''' and module-level flags such as YaFichierCodes, Stopper, TypeConversionGPKG, RecoderSHP and
''' ConversionDBF tell it which mode to run in. Disposing must come before any control is touched,
''' because the next access to the default instance then builds a fresh form from designer defaults.
''' Button2, Button5 and Button8 run their file selection inside the handler and show this menu
''' again when it ends or fails, while the others leave the menu hidden.
''' </summary>
Public Class Form0

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' The caption is stored in TraitementEnCours, shared with other code, so it identifies
        ' which entry started the current treatment.
        TraitementEnCours = Button1.Text

        Dim PositionCrochet As Long
        ' InStr is 1-based and returns 0 when "[" is absent. For "02. Foo [x]" it returns 9, so
        ' Mid keeps characters 1 to 8, "02. Foo ", and the trailing space remains.
        PositionCrochet = InStr(1, TraitementEnCours, "[")
        If PositionCrochet > 0 Then
            TraitementEnCours = Mid(TraitementEnCours, 1, PositionCrochet - 1)
        End If

        Try
            ' Any exception from Dispose is swallowed. Either way, the Form1 reference below
            ' resolves to a new instance.
            Form1.Dispose()
        Catch
        End Try

        ' Button1, Button6 and Button13 all open Form1. Button1 and Button6 set YaFichierCodes to
        ' True, and Button13 sets it to False.
        YaFichierCodes = True

        Stopper = False
        Hide()

        ' The radio pair is what separates the Button1 entry (RadioButton1) from the Button6 entry
        ' (RadioButton2) on the same Form1.
        Form1.RadioButton1.Checked = True
        Form1.RadioButton2.Checked = False

        Form1.Show()

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        TraitementEnCours = Button2.Text

        Try
            Form3.Dispose()
        Catch
        End Try

        Try
            Hide()
            ' DoEvents lets the hide and the narrowed Form3 paint before
            ' OuvrirFichierSHP_SELECTIONNER blocks the UI thread.
            Application.DoEvents()
            Form3.Panel4.Hide()
            Form3.Width = 429
            Form3.Show()
            Application.DoEvents()

            OuvrirFichierSHP_SELECTIONNER()
            ' An empty FichierSHP after the call is treated as no file chosen, so Form3 is removed
            ' and the menu comes back.
            If FichierSHP = "" Then
                Form3.Hide()
                Form3.Dispose()
                Application.DoEvents()
                Show()
                Application.DoEvents()
                Exit Sub
            End If

            ' DejaLuDBF is reset on every exit path of this handler, so the next run starts
            ' without the earlier DBF marked as read.
            DejaLuDBF = False
            Form3.Hide()
            Form3.Dispose()
            Application.DoEvents()
            Show()
            Application.DoEvents()
        Catch ex As Exception
            ' The error text is an exception message between two resource strings. Cleanup is then
            ' the same as on the normal path, so the menu is never left hidden.
            MsgBox(RechercheResource("T0131") & vbNewLine & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & RechercheResource("T0132"), vbCritical, "Eclats")
            DejaLuDBF = False
            Form3.Hide()
            Form3.Dispose()
            Application.DoEvents()
            Show()
            Application.DoEvents()
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' The End statement stops the whole process at once, without raising the forms' closing
    ''' events.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        End

    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        ' Button4, Button11 and Button12 open the same Form2 and differ only in the value written
        ' to TypeConversionGPKG.
        TypeConversionGPKG = "GpkgVersShapefiles"

        TraitementEnCours = Button4.Text

        Dim PositionCrochet As Long
        PositionCrochet = InStr(1, TraitementEnCours, "[")
        If PositionCrochet > 0 Then
            TraitementEnCours = Mid(TraitementEnCours, 1, PositionCrochet - 1)
        End If

        Try
            Form2.Dispose()
        Catch
        End Try

        Hide()
        Form2.Panel1.Show()
        Form2.Show()
        Application.DoEvents()

    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        TraitementEnCours = Button6.Text

        Dim PositionCrochet As Long
        PositionCrochet = InStr(1, TraitementEnCours, "[")
        If PositionCrochet > 0 Then
            TraitementEnCours = Mid(TraitementEnCours, 1, PositionCrochet - 1)
        End If

        Try
            Form1.Dispose()
        Catch
        End Try

        YaFichierCodes = True

        Stopper = False
        Hide()

        Form1.RadioButton1.Checked = False
        Form1.RadioButton2.Checked = True
        ' CheckBox4 is made visible only on this path. On the Button1 path, the freshly built
        ' Form1 keeps its designer visibility.
        Form1.CheckBox4.Visible = True

        Form1.Show()

    End Sub
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click

        TraitementEnCours = Button13.Text

        Dim PositionCrochet As Long
        PositionCrochet = InStr(1, TraitementEnCours, "[")
        If PositionCrochet > 0 Then
            TraitementEnCours = Mid(TraitementEnCours, 1, PositionCrochet - 1)
        End If

        Try
            Form1.Dispose()
        Catch
        End Try

        YaFichierCodes = False

        Stopper = False
        Hide()

        Form1.RadioButton1.Checked = True
        Form1.RadioButton2.Checked = False

        Form1.Show()

    End Sub
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click

        TraitementEnCours = Button15.Text

        Try
            Form7.Dispose()
        Catch
        End Try

        Hide()
        Application.DoEvents()
        ' LastFocusedItem is reset to 0 before SelectDataAtyper runs, so that routine starts from
        ' the first item. This handler does not cut the caption at "[".
        LastFocusedItem = 0
        SelectDataAtyper()

    End Sub
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click

        TraitementEnCours = Button16.Text

        Dim PositionCrochet As Long
        PositionCrochet = InStr(1, TraitementEnCours, "[")
        If PositionCrochet > 0 Then
            TraitementEnCours = Mid(TraitementEnCours, 1, PositionCrochet - 1)
        End If

        Try
            Form6.Dispose()
        Catch
        End Try

        Hide()
        ' Form6 is narrowed to 436 and both group boxes to 432. GroupBox2 is centred as (436 - its
        ' width) / 2, so a width of 200 gives a Left of 118, and then it is hidden.
        Form6.Panel1.Hide()
        Form6.Width = 436
        Form6.GroupBox1.Width = 432
        Form6.GroupBox3.Width = 432
        Form6.GroupBox2.Left = (Form6.Width - Form6.GroupBox2.Width) / 2
        Form6.GroupBox2.Hide()
        Form6.Show()
        Application.DoEvents()

        VersShapefileFichierTXTOuvrir()
        ' The two checks are independent. An empty FichierTXT or an empty RepertoireSelection each
        ' hides Form6 and shows the menu again, and when both are empty the pair runs twice.
        If FichierTXT = "" Then
            Form6.Hide()
            Show()
        End If

        If RepertoireSelection = "" Then
            Form6.Hide()
            Show()
        End If

    End Sub
    Private Sub Form0_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The "NN. " prefixes give the menu order, which does not follow the button numbers. For
        ' example, Button6 is "01." and Button1 is "02.".
        Button1.Text = "02. " & RechercheResource("T0092")
        Button2.Text = "11. " & RechercheResource("T0093")
        Button3.Text = RechercheResource("T0013")
        Button4.Text = "21. " & RechercheResource("T0234")
        Button5.Text = "13. " & RechercheResource("T0115")
        Button6.Text = "01. " & RechercheResource("T0113")
        Button7.Text = "14. " & RechercheResource("T0116")
        Button8.Text = "12. " & RechercheResource("T0156")
        Button9.Text = "05. " & RechercheResource("T0157")
        Button10.Text = "06. " & RechercheResource("T0159")
        Button12.Text = "23. " & RechercheResource("T0290")
        Button11.Text = "22. " & RechercheResource("T0282")
        Button13.Text = "03. " & RechercheResource("T0123")
        Button14.Text = "15. " & RechercheResource("T0165")
        Button15.Text = "04. " & RechercheResource("T0168")
        Button16.Text = "16. " & RechercheResource("T0181")
        Button17.Text = "17. " & RechercheResource("T0291")
        ' The title appends the text already in Splash.Label1 to the program name.
        Label1.Text = "Eclats" & "  " & Splash.Label1.Text
        Label2.Text = RechercheResource("T0114")
        Label3.Text = RechercheResource("T0124")
        Label6.Text = RechercheResource("T0286")

        Label20.Text = RechercheResource("T0091")

        ' Label6 appears only when VersionDeWindows equals exactly "WINDOWS 10"; any other value
        ' hides it.
        If VersionDeWindows = "WINDOWS 10" Then
            Label6.Show()
        Else
            Label6.Hide()
        End If

        Application.DoEvents()

    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        TraitementEnCours = Button5.Text

        Dim PositionCrochet As Long
        PositionCrochet = InStr(1, TraitementEnCours, "[")

        If PositionCrochet > 0 Then
            TraitementEnCours = Mid(TraitementEnCours, 1, PositionCrochet - 1)
        End If

        Try
            Form3.Dispose()
        Catch
        End Try

        Try
            ' RecoderSHP is True only while OuvrirFichierSHP_RECODER runs, and it is set back to
            ' False on both the success and the exception path. Form3 gets recoding labels and a
            ' teal background before it is shown.
            RecoderSHP = True
            Form3.Label2.Text = RechercheResource("T0107")
            Form3.Label3.Text = RechercheResource("T0108")
            Form3.BackColor = Color.Teal
            Form3.Width = 429

            Hide()
            Application.DoEvents()
            Form3.Show()
            Application.DoEvents()
            OuvrirFichierSHP_RECODER()
            DejaLuDBF = False
            RecoderSHP = False
            Form3.Hide()
            Form3.Dispose()
            Application.DoEvents()
            Show()
            Application.DoEvents()
        Catch ex As Exception
            ' This path uses resource T0063 as the closing line, where Button2 uses T0132. The
            ' cleanup matches the normal path.
            MsgBox(RechercheResource("T0131") & vbNewLine & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & RechercheResource("T0063"), vbCritical, "Eclats")
            DejaLuDBF = False
            RecoderSHP = False
            Form3.Hide()
            Form3.Dispose()
            Application.DoEvents()
            Show()
            Application.DoEvents()
            Exit Sub
        End Try

    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        TraitementEnCours = Button7.Text

        Try
            Form4.Dispose()
        Catch
        End Try

        Hide()
        ' Form4 opens with Panel1 visible and Panel2 hidden. The menu stays hidden afterwards.
        Form4.Panel2.Hide()
        Form4.Panel1.Show()
        Form4.Show()

    End Sub
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        TraitementEnCours = Button8.Text

        Try
            Form5.Dispose()
        Catch
        End Try

        Hide()
        Form5.Show()
        ' SelectionBaseCarto returns the chosen folder. An empty result tears down Form5, calls
        ' InitCroisementShapefiles and restores the menu. Otherwise ListerFichiersBaseCarto fills
        ' Form5 and the menu stays hidden.
        DossierBaseCarto = SelectionBaseCarto()
        If DossierBaseCarto = "" Then
            Form5.Hide()
            Form5.Dispose()
            Application.DoEvents()
            InitCroisementShapefiles()
            Show()
            Application.DoEvents()
            Exit Sub
        Else
            ListerFichiersBaseCarto()
        End If

    End Sub
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click

        TraitementEnCours = Button9.Text

        Try
            Form8.Dispose()
        Catch
        End Try

        ' Button9 and Button10 both open Form8. Button9 sets ConversionDBF to False and shows only
        ' GroupBox4 of the four group boxes it touches, while Button10 sets it to True and keeps
        ' the designer layout.
        ConversionDBF = False
        Hide()
        Form8.GroupBox2.Hide()
        Form8.GroupBox4.Show()
        Form8.GroupBox5.Hide()
        Form8.GroupBox6.Hide()
        Form8.Show()

    End Sub
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click

        TraitementEnCours = Button10.Text

        Try
            Form8.Dispose()
        Catch
        End Try

        ConversionDBF = True
        Hide()
        Form8.Show()

    End Sub
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click

        TraitementEnCours = Button14.Text

        Dim PositionCrochet As Long
        PositionCrochet = InStr(1, TraitementEnCours, "[")
        If PositionCrochet > 0 Then
            TraitementEnCours = Mid(TraitementEnCours, 1, PositionCrochet - 1)
        End If

        Try
            Form6.Dispose()
        Catch
        End Try

        Hide()
        Form6.Panel1.Hide()
        Form6.Width = 436
        Form6.GroupBox1.Width = 432
        Form6.GroupBox3.Width = 432
        Form6.Show()
        Application.DoEvents()

        ' Button14 matches Button16 except that it opens a DBF file instead of a TXT file and does
        ' not reposition or hide GroupBox2.
        VersShapefileFichierDBFOuvrir()
        If FichierDBF = "" Then
            Form6.Hide()
            Show()
        End If

        ' An empty RepertoireSelection also sends the user back to the menu, even when a DBF file
        ' was chosen.
        If RepertoireSelection = "" Then
            Form6.Hide()
            Show()
        End If

    End Sub
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        TypeConversionGPKG = "ShapefilesVersGpkg"

        TraitementEnCours = Button11.Text

        Dim PositionCrochet As Long
        PositionCrochet = InStr(1, TraitementEnCours, "[")
        If PositionCrochet > 0 Then
            TraitementEnCours = Mid(TraitementEnCours, 1, PositionCrochet - 1)
        End If

        Try
            Form2.Dispose()
        Catch
        End Try

        Hide()
        Form2.Panel1.Show()
        Form2.Show()
        Application.DoEvents()

    End Sub
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click

        TypeConversionGPKG = "ShapefilesVersGeoJson"

        TraitementEnCours = Button12.Text

        Dim PositionCrochet As Long
        PositionCrochet = InStr(1, TraitementEnCours, "[")
        If PositionCrochet > 0 Then
            TraitementEnCours = Mid(TraitementEnCours, 1, PositionCrochet - 1)
        End If

        Try
            Form2.Dispose()
        Catch
        End Try

        Hide()
        Form2.Panel1.Show()
        Form2.Show()
        Application.DoEvents()

    End Sub
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click

        TraitementEnCours = Button17.Text

        Dim PositionCrochet As Long
        PositionCrochet = InStr(1, TraitementEnCours, "[")
        If PositionCrochet > 0 Then
            TraitementEnCours = Mid(TraitementEnCours, 1, PositionCrochet - 1)
        End If

        Try
            Form9.Dispose()
        Catch
        End Try

        ' Form9 is shown with Panel1 visible, and it does not depend on any of the mode flags set
        ' by the other buttons.
        Hide()
        Form9.Panel1.Show()
        Form9.Show()
        Application.DoEvents()

    End Sub
End Class
