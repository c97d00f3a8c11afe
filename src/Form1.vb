''' <summary>
''' Tasks 01 (aggregation), 02 (split with a codes workbook) and 03 (split within one sheet). Form0
''' sets RadioButton1/2, CheckBox4.Visible and YaFichierCodes before Show; the handlers drive the
''' Module1 procedures in order. Module1's error paths hide and dispose this form, so each handler
''' checks IsDisposed after a call.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Les boutons radio et CheckBox4 sont déjà positionnés par Form0 : ne pas y toucher
        Label20.Text = "Eclats  " & Splash.Label1.Text
        Text = "Eclats  " & TraitementEnCours
        RadioButton1.Text = RechercheResource("T0005")
        RadioButton2.Text = RechercheResource("T0006")
        Button1.Text = RechercheResource("T0007")
        Label1.Text = RechercheResource("T0008")
        Label2.Text = RechercheResource("T0009")
        Label4.Text = RechercheResource("T0010")
        Label5.Text = RechercheResource("T0011")
        Label7.Text = RechercheResource("T0012")
        Button5.Text = RechercheResource("T0013")
        Button2.Text = RechercheResource("T0014")
        Label3.Text = RechercheResource("T0015")
        Label6.Text = RechercheResource("T0016")
        Label8.Text = RechercheResource("T0017")
        Label9.Text = RechercheResource("T0018")
        Label10.Text = RechercheResource("T0019")
        Label12.Text = RechercheResource("T0020")
        Label13.Text = RechercheResource("T0021")
        Label16.Text = RechercheResource("T0022")
        Label28.Text = RechercheResource("T0006")
        Label29.Text = RechercheResource("T0023")
        CheckBox2.Text = RechercheResource("T0024")
        CheckBox3.Text = RechercheResource("T0025")
        Button3.Text = RechercheResource("T0026")
        Button4.Text = RechercheResource("T0027")

        ' Tâche 03 : pas de classeur des codes, la colonne des catégories vient du classeur des statistiques
        If YaFichierCodes = False Then Button1.Enabled = False

    End Sub

    ''' <summary>Back to the menu, as Module1's error paths do.</summary>
    Private Sub RetourMenu()
        Hide()
        Dispose()
        Application.DoEvents()
        Form0.Show()
        Application.DoEvents()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Classeur des codes
        Dim FichierOK As Boolean
        OuvrirFichierCodification(FichierOK)
        If FichierOK = False Then
            MsgBox(RechercheResource("T0002") & vbCrLf & vbCrLf & RechercheResource("T0003"), vbCritical, "Eclats")
            RetourMenu()
            Exit Sub
        End If
        ListBox1.Items.Clear()
        ListeFeuillesCodes()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        LireNomsVariablesDansFeuilleCodes()
    End Sub

    ''' <summary>
    ''' Fills CheckedListBox6 with the distinct non-empty values of the category column: with a
    ''' codes workbook, the codes sheet column headed by the ListBox2 item; without, the statistics
    ''' column ListBox2.SelectedIndex + 2.
    ''' </summary>
    Private Sub ListBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox2.SelectedIndexChanged
        CheckedListBox6.Items.Clear()
        If ListBox2.SelectedIndex < 0 Then Exit Sub

        Dim Fichier As SpreadsheetLight.SLDocument = FichierCodes
        Dim nLignes As Integer = nLignesCodes
        Dim Colonne As Integer = 0
        If YaFichierCodes = False Then
            Fichier = FichierStats
            nLignes = nLignesStats
            Colonne = ListBox2.SelectedIndex + 2
        Else
            ' Même recherche de colonne que FusionCodes_puis_Eclatement_ou_Agregation
            Dim nColsCodes As Integer
            Excel_nCols_nLignes(nLignes, nColsCodes, FichierCodes)
            For j = 2 To nColsCodes
                If FichierCodes.GetCellValueAsString(LigneDebutCodes, j) = ListBox2.SelectedItem.ToString Then
                    Colonne = j
                    Exit For
                End If
            Next
        End If
        If Colonne = 0 Then Exit Sub

        Dim Valeurs As New List(Of String)
        For Ligne = 2 To nLignes
            Dim Valeur As String = Fichier.GetCellValueAsString(Ligne, Colonne)
            If Valeur <> "" AndAlso Not Valeurs.Contains(Valeur) Then Valeurs.Add(Valeur)
        Next
        Valeurs.Sort()
        For Each Valeur In Valeurs
            CheckedListBox6.Items.Add(Valeur)
        Next
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Classeur des statistiques
        Dim FichierOK As Boolean
        OuvrirFichierStatistiques(FichierOK)
        If FichierOK = False Then
            MsgBox(RechercheResource("T0002") & vbCrLf & vbCrLf & RechercheResource("T0003"), vbCritical, "Eclats")
            RetourMenu()
            Exit Sub
        End If
        ListBox3.Items.Clear()
        ListeFeuillesStatistiques()
    End Sub

    Private Sub ListBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox3.SelectedIndexChanged
        If ListBox3.SelectedIndex < 0 Then Exit Sub
        ' Module1 ne fait qu'ajouter à ces listes
        CheckedListBox1.Items.Clear()
        CheckedListBox2.Items.Clear()
        CheckedListBox3.Items.Clear()
        If YaFichierCodes = False Then
            ListBox2.Items.Clear()
            CheckedListBox6.Items.Clear()
        End If
        LireNomsVariablesDansFeuilleStatistiques()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Lancer
        Stopper = False
        FusionCodes_puis_Eclatement_ou_Agregation()
        If IsDisposed Then Exit Sub
        RetourMenu()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Arrêter : Module1 lit Stopper entre deux DoEvents
        Stopper = True
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Quitter : retour au menu
        RetourMenu()
    End Sub

End Class
