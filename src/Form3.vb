''' <summary>
''' Tâches 11 (sélection dans un shapefile) et 13 (recodage d'un shapefile). Form3 est affichée sans
''' être modale : le module ShapeSelection attend dans une boucle DoEvents que ControleBoutonQuitter
''' ne soit plus nul ; 1 lance le traitement, 2 revient au menu sans traitement.
''' </summary>
Public Class Form3

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Button1.Text = RechercheResource("T0083")
        Button2.Text = RechercheResource("T0013")
        Button11.Text = RechercheResource("T0086")
        CheckBox1.Text = RechercheResource("T0087")
        GroupBox2.Text = RechercheResource("T0089")
        ' Tâche 13 : Form0 a écrit les textes de Label2 et Label3 avant Show
        If RecoderSHP = False Then
            Label2.Text = RechercheResource("T0084")
            Label3.Text = RechercheResource("T0085")
        End If

    End Sub
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged

        ' L'élément 0 est l'en-tête T0065 ; en tâche 13 le champ est lu par RecoderDBF seulement
        If RecoderSHP = True Or ListBox1.SelectedIndex < 1 Then Exit Sub

        ' TabulationModalites ajoute les valeurs du champ sans vider la liste et la laisse cachée
        CheckedListBox1.Items.Clear()
        TabulationModalites()
        Panel3.Show()
        Label3.Show()
        CheckedListBox1.Show()
        Button11.Show()
        Application.DoEvents()

    End Sub
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        SelectionCodesDansListe()
        ' Après une extraction MULTI, SelectionCodesDansListe a rendu la main au menu : l'attente
        ' du module prend fin sans autre extraction, et la sélection suivante redevient simple.
        If YaMulti = True Then
            YaMulti = False
            ControleBoutonQuitter = 2
        End If

    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Tâche 13 : le module attend une fois par shapefile du dossier ; les champs du suivant
        ' doivent être relus par LireDBF.
        If RecoderSHP = True Then DejaLuDBF = False
        ControleBoutonQuitter = 1

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' Le module sort de son attente sans traitement ; Form0 referme Form3 et revient au menu.
        ControleBoutonQuitter = 2

    End Sub

End Class
