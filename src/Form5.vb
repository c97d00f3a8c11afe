''' <summary>
''' Lets the user pick a layer in ListBox1, reads its .cpg and .dbf into the shared table TabDbf,
''' lists that table's fields in ListBox2, and then lists the distinct values of the chosen field in
''' CheckedListBox1 so they can be ticked. ListBox3 and ListBox4 choose a second layer and one of
''' its fields. The first layer's dbf is then read again, so the shared TabDbf, FichierDBF and
''' EncodageDBF again describe ListBox1's layer. Most selection and check handlers end by calling
''' ActiverBoutonExecuter. Button2 runs FormerRegionSelection, and Button7 sets the shared flag
''' TerminerMaintenant. Button1, and Button11 when no code list file comes back, hand control back
''' to Form0.
''' </summary>
Public Class Form5

    ''' <summary>
    ''' Hides and disposes this form before showing Form0, and DoEvents lets pending messages be
    ''' handled between the steps. The last lines touch only Form0, not this disposed instance's
    ''' controls.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        Me.Hide()
        Me.Dispose()
        Application.DoEvents()
        Form0.Show()
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Locks both panels and hides Button1 and Button2 so the selection cannot change while
    ''' FormerRegionSelection runs, and DoEvents repaints the progress widgets before that call.
    ''' Only Button7 stays usable.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click

        Button7.Show()
        StartDate = Date.Now
        Cursor = Cursors.WaitCursor
        Panel1.Enabled = False
        Panel2.Enabled = False
        PictureBox2.Show()
        ProgressBar2.Show()
        Label11.Show()
        Label15.Show()
        Button1.Hide()
        Button2.Hide()
        Application.DoEvents()
        FormerRegionSelection()
        Cursor = Cursors.Arrow
        ' Cleared after the run so a stop request made with Button7 does not carry into the next
        ' run.
        TerminerMaintenant = False

    End Sub
    ''' <summary>
    ''' Scrolls the list so the first ticked item is at the top. The index starts at -1 so the first
    ''' item counts as 0. If nothing is ticked, the list does not move.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click

        Dim IndexVariable As Integer
        IndexVariable = -1

        For Each ObjetVariable In CheckedListBox1.Items
            IndexVariable = IndexVariable + 1
            If CheckedListBox1.GetItemCheckState(IndexVariable) = CheckState.Checked Then
                CheckedListBox1.TopIndex = IndexVariable
                Exit Sub
            End If
        Next ObjetVariable

    End Sub
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click

        CheckedListBox1.TopIndex = 0

    End Sub
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click

        CheckedListBox1.TopIndex = CheckedListBox1.Items.Count - 1

    End Sub
    ''' <summary>
    ''' Ticks every unticked item whose text starts with TextBox2's text, compared case-sensitively.
    ''' Each pass ticks at most one item and then restarts from the top. A pass that runs to the end
    ''' without ticking leaves IndexBoucle at Count-1 and ends the loop. Example: items A1, A2, B1
    ''' and text A; pass one ticks index 0, pass two ticks index 1, pass three ends with IndexBoucle
    ''' 2 = Count-1. An empty list stops at once, because -1 &gt;= -1.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click

        Dim IndexBoucle As Integer
        Dim TexteEntre As String

        TexteEntre = TextBox2.Text
        If Len(TexteEntre) = 0 Then Exit Sub

        Do
            IndexBoucle = -1
            For Each ObjetVariable In CheckedListBox1.Items
                IndexBoucle = IndexBoucle + 1
                If InStr(1, CStr(ObjetVariable), TexteEntre, vbBinaryCompare) = 1 Then
                    If CheckedListBox1.GetItemCheckState(IndexBoucle) = CheckState.Unchecked Then
                        CheckedListBox1.SetItemChecked(IndexBoucle, True)
                        Exit For
                    End If
                End If
            Next ObjetVariable
        Loop Until IndexBoucle >= CheckedListBox1.Items.Count - 1

        ' Scrolls to the first ticked item and refreshes the count. ActiverBoutonExecuter is
        ' called only when at least one item is ticked.
        Button3.PerformClick()
        Label5.Text = RechercheResource("T0097") & CheckedListBox1.CheckedItems.Count.ToString
        Label5.Show()
        Application.DoEvents()
        If CheckedListBox1.CheckedItems.Count > 0 Then ActiverBoutonExecuter()

    End Sub
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.Click

        TerminerMaintenant = True

    End Sub
    ''' <summary>
    ''' Unticks every item. The Long counter is narrowed with CInt because SetItemChecked takes an
    ''' Integer index.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click

        Dim compteur As Long

        For compteur = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(CInt(compteur), False)
        Next compteur

        Label5.Text = RechercheResource("T0097") & CheckedListBox1.CheckedItems.Count.ToString
        ActiverBoutonExecuter()

    End Sub
    ''' <summary>
    ''' Ticks every item, then refreshes the ticked count the same way Button9 does.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button10.Click

        Dim compteur As Long

        For compteur = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(CInt(compteur), True)
        Next compteur

        Label5.Text = RechercheResource("T0097") & CheckedListBox1.CheckedItems.Count.ToString
        ActiverBoutonExecuter()

    End Sub
    Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click

        ' Emptied first so that a name left over from an earlier call cannot pass for a new
        ' selection in the test below.
        NomFichierListeCode = ""
        SelectionCodesRegionInclusion()
        If NomFichierListeCode = "" Then

            'si aucun code n'a été sélectionné, l'utilisateur n'a pas l'intention de procéder à une sélection par codes.
            'donc, retour vers Form0 car Form5 n'a plus de raison d'être
            Me.Hide()
            Me.Dispose()
            Application.DoEvents()
            Form0.Show()
            Application.DoEvents()

        End If
    End Sub
    Private Sub CheckedListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged

        ' Recounts the ticked items each time the selection in the list changes.
        Label5.Text = RechercheResource("T0097") & CheckedListBox1.CheckedItems.Count.ToString
        Label5.Show()
        Application.DoEvents()
        ActiverBoutonExecuter()

    End Sub
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

        'traitement du code s'il s'agit d'un déclenchement par clic sur le bouton principal de sélection
        If ListBox1.SelectedIndex >= 0 Then

            ' Hides and empties every control that depends on the previous layer, so its fields
            ' and values do not stay on screen while the new dbf is read.
            Label2.Hide()
            ListBox2.Hide()
            ListBox2.Items.Clear()
            Label3.Hide()
            CheckedListBox1.Hide()
            Panel4.Hide()
            CheckedListBox1.Items.Clear()
            Panel3.Hide()

            Application.DoEvents()

            'lire le cpg pour connaitre l'encodage du dbf
            LireCPG(DossierBaseCarto + "\" + ListBox1.SelectedItem + ".cpg", EncodageDBF)
            'lire le dbf pour le stocker dans un tableau
            FichierDBF = DossierBaseCarto + "\" + ListBox1.SelectedItem + ".dbf"
            ' LireDBF fills TabDbf, where row 0 of each column is the field name and rows 1 to
            ' NombreEnregistrementsDBF hold the records. That is the layout the loops below and
            ' the ListBox2 handler rely on.
            LireDBF(FichierDBF, EncodageDBF)

            ListBox2.Items.Clear()
            Dim CompteurBoucle As Long
            'remplir ListBox2
            For CompteurBoucle = 1 To NombreDeVariablesDbf
                ' An empty field name is replaced with X in TabDbf itself, so the shared table
                ' keeps the substitute, not just the list.
                If TabDbf(CompteurBoucle, 0) = "" Then TabDbf(CompteurBoucle, 0) = "X"
                ListBox2.Items.Add(TabDbf(CompteurBoucle, 0))
            Next CompteurBoucle

            Label2.Show()
            ListBox2.Show()

            Application.DoEvents()
            ActiverBoutonExecuter()

        End If

    End Sub
    ''' <summary>
    ''' Fills CheckedListBox1 with the distinct values of the chosen field by a linear search
    ''' through the values already kept. Slot 0 of TemporaryData is never used. Example: records a,
    ''' b, a and an empty value give TemporaryData(1..3) = a, b, empty. The empty value is then
    ''' shown as X, and the list gets 3 items.
    ''' </summary>
    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged

        If ListBox2.SelectedIndex >= 0 Then

            CheckedListBox1.Items.Clear()
            'remplir CheckedListBox1 avec les DISTINCT de la variable sélectionnée
            Dim CompteurBoucle As Long, CompteurBoucle1 As Long, IndexVariable As Long, IndexVariableDistinct As Long
            'CheckedListBox1 contiendra toutes les situations différentes observées pour la variable sélectionnée
            'TemporaryData est un tableau temporaire qui contiendra les valeurs distinctes
            Dim TemporaryData(1) As String

            IndexVariableDistinct = 0
            ' ListBox2 holds the fields in TabDbf column order from 1, so list index 0 maps to
            ' column 1.
            IndexVariable = ListBox2.SelectedIndex + 1

            'lire le dbf pour compléter CheckedListBox1
            For CompteurBoucle = 1 To NombreEnregistrementsDBF
                'commencer par se poser la question : TabDbf(CompteurBoucle) est-il déjà stocké dans TemporaryData ?
                'si c'est le cas, ne rien faire
                'sinon, supplémenter TemporaryData
                For CompteurBoucle1 = 1 To IndexVariableDistinct
                    ' A value already kept jumps past the append, so only its first occurrence is
                    ' added.
                    If TemporaryData(CompteurBoucle1) = TabDbf(IndexVariable, CompteurBoucle) Then GoTo EnregPasSuivant
                Next CompteurBoucle1
                'jamais encore rencontré
                IndexVariableDistinct = IndexVariableDistinct + 1
                ReDim Preserve TemporaryData(IndexVariableDistinct)
                TemporaryData(IndexVariableDistinct) = TabDbf(IndexVariable, CompteurBoucle)
EnregPasSuivant:
            Next CompteurBoucle

            'j'ai dans TemporaryData toutes les situations distinctes de la variable sélectionnée
            For CompteurBoucle = 1 To IndexVariableDistinct
                ' The X substitute is used for display only, and TabDbf keeps the empty value.
                If TemporaryData(CompteurBoucle) = "" Then TemporaryData(CompteurBoucle) = "X"
                CheckedListBox1.Items.Add(TemporaryData(CompteurBoucle))
            Next CompteurBoucle
            ' Setting Sorted reorders the items already added and keeps later additions sorted.
            ' List positions therefore no longer follow TemporaryData order.
            CheckedListBox1.Sorted = True

            Label4.Text = RechercheResource("T0096") & CheckedListBox1.Items.Count.ToString
            Label5.Text = RechercheResource("T0097") & CheckedListBox1.SelectedItems.Count.ToString

            Button3.Text = RechercheResource("T0100")
            Button4.Text = RechercheResource("T0101")
            Button5.Text = RechercheResource("T0102")
            Button6.Text = RechercheResource("T0103")
            CheckedListBox1.TopIndex = 0
            TextBox1.BackColor = Color.White
            TextBox1.ForeColor = Color.Gray
            ' Gray text marks the T0098 resource as a prompt, not a search term.
            ' TextBox1_TextChanged skips its not-found message for this exact text.
            TextBox1.Text = RechercheResource("T0098")

            Application.DoEvents()

            Label3.Show()
            CheckedListBox1.Show()
            Panel3.Show()
            Panel4.Show()

            Application.DoEvents()
        End If
    End Sub
    Private Sub ListBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox3.SelectedIndexChanged


        If ListBox3.SelectedIndex >= 0 Then

            'lire le cpg pour connaitre l'encodage du dbf
            LireCPG(DossierBaseCarto + "\" + ListBox3.SelectedItem + ".cpg", EncodageDBF)
            'lire le dbf pour le stocker dans un tableau
            FichierDBF = DossierBaseCarto + "\" + ListBox3.SelectedItem + ".dbf"
            LireDBF(FichierDBF, EncodageDBF)

            ListBox4.Items.Clear()
            Dim CompteurBoucle As Long
            'remplir ListBox4
            For CompteurBoucle = 1 To NombreDeVariablesDbf
                ' The same X substitution as for the first layer, here applied to the second
                ' layer's field names.
                If TabDbf(CompteurBoucle, 0) = "" Then TabDbf(CompteurBoucle, 0) = "X"
                ListBox4.Items.Add(TabDbf(CompteurBoucle, 0))
            Next CompteurBoucle

            Label10.Show()
            ListBox4.Show()

            Application.DoEvents()

            'relire le fichier DBF initial du shapefile à découper, avec l'encodage de son .cpg
            LireCPG(DossierBaseCarto + "\" + ListBox1.SelectedItem + ".cpg", EncodageDBF)
            FichierDBF = DossierBaseCarto + "\" + ListBox1.SelectedItem + ".dbf"
            LireDBF(FichierDBF, EncodageDBF)

            ' Runs only after TabDbf has been refilled from ListBox1's layer by the lines above.
            ActiverBoutonExecuter()
        End If

    End Sub
    Private Sub ListBox4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox4.SelectedIndexChanged

        ' Reacts only to a real selection, because SelectedIndex is -1 when the list is cleared.
        If ListBox4.SelectedIndex >= 0 Then ActiverBoutonExecuter()

    End Sub
    ''' <summary>
    ''' On a mouse click, GotFocus fires before Click, so the prompt that GotFocus puts back is
    ''' wiped here. Tabbing into the box leaves the prompt in place.
    ''' </summary>
    Private Sub TextBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Click

        TextBox1.BackColor = Color.White
        TextBox1.ForeColor = Color.Black
        TextBox1.Text = ""
        TextBox2.Text = ""

    End Sub
    ''' <summary>
    ''' Setting Text raises TextChanged. The prompt text is then searched for, and if nothing
    ''' matches, the list scrolls to the top without the red message.
    ''' </summary>
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus

        TextBox1.BackColor = Color.White
        TextBox1.ForeColor = Color.Black
        TextBox1.Text = RechercheResource("T0098")
        TextBox2.Text = ""

    End Sub
    ''' <summary>
    ''' Scrolls the list to the first item starting with the typed text, compared case-sensitively,
    ''' and turns the box green on a match. With no match, the box shows the T0099 resource in red
    ''' for 500 ms and then clears itself. Clearing re-enters this handler with empty text, which
    ''' the length test ignores.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        Dim CompteurBoucle As Integer, TexteEntre As String
        TexteEntre = TextBox1.Text

        If Len(TexteEntre) <> 0 Then

            CompteurBoucle = -1
            For Each ObjetVariable In CheckedListBox1.Items
                CompteurBoucle = CompteurBoucle + 1
                If InStr(1, CStr(ObjetVariable), TexteEntre, vbBinaryCompare) = 1 Then
                    CheckedListBox1.TopIndex = CompteurBoucle
                    TextBox1.BackColor = Color.LightGreen
                    Exit Sub
                End If
            Next ObjetVariable

            CheckedListBox1.TopIndex = 0
            TextBox1.BackColor = Color.White
            If TextBox1.Text <> RechercheResource("T0098") Then
                TextBox1.ForeColor = Color.Red
                TextBox1.Text = RechercheResource("T0099")
                ' DoEvents paints the red message before Sleep blocks the UI thread for half a
                ' second.
                Application.DoEvents()
                System.Threading.Thread.Sleep(500)
                TextBox1.ForeColor = Color.Black
                TextBox1.Text = ""
                Application.DoEvents()
            End If

        End If

    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress

        ' Pressing Enter in TextBox2 runs the same prefix ticking as Button6.
        If e.KeyChar = vbCr Then Button6.PerformClick()

    End Sub
    Private Sub Form5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim NombreTotalVerifications As Integer, TempsAttenteSecondesForm0 As Integer

        TempsAttenteSecondesForm0 = 2
        ' The division yields a Double that is stored as an Integer. Example:
        ' NombreVerificationsForm0 = 10 gives 10 * 2 / 0.5 = 40.
        NombreTotalVerifications = NombreVerificationsForm0 * TempsAttenteSecondesForm0 / 0.5
        Label50.Text = "Eclats  " & Splash.Label1.Text
        Label12.Text = TraitementEnCours
        ' Aligns Label12 with the right edge of GroupBox1.
        Label12.Left = GroupBox1.Width - Label12.Width
        GroupBox2.Text = RechercheResource("T0152")
        Button1.Text = RechercheResource("T0013")
        Button2.Text = RechercheResource("T0153")
        Button7.Text = RechercheResource("T0232")
        Button11.Text = RechercheResource("T0086")
        Label1.Text = RechercheResource("T0147")
        Label2.Text = RechercheResource("T0148")
        Label3.Text = RechercheResource("T0149")
        Label6.Text = RechercheResource("T0150")
        ' TimeString puts the current time into the label when the form loads.
        Label7.Text = RechercheResource("T0154") & TimeString & RechercheResource("T0163")
        Label8.Text = RechercheResource("T0155")
        Label9.Text = RechercheResource("T0147")
        Label10.Text = RechercheResource("T0151")
        Label13.Text = RechercheResource("T0229")
        Label16.Text = ""
        Label20.Text = RechercheResource("T0146")
        CheckBox1.Text = RechercheResource("T0230") & vbCrLf & RechercheResource("T0231")
        CheckBox2.Text = RechercheResource("T0233")
        IdentifiantEnCours = RechercheResource("T0227")
        DernierIdentifiantSelectionne = RechercheResource("T0228")

        Form0.Hide()
        PictureBox2.Hide()
        Label15.Hide()
        GroupBox2.Hide()
        Button7.Hide()

        ' The full width is kept as a string in Tag before the form is narrowed to 63 percent of
        ' it, for example 1000 becomes 630.
        Tag = Width.ToString
        Width = Width * 0.63

    End Sub
End Class
