''' <summary>
''' Task 14. The .shp dialog opens once the form is shown (Button1 opens it again); a cancel
''' disposes the form and shows the menu. Button7 renames the set to the name typed in TextBox2.
''' </summary>
Public Class Form4

    Private Sub Form4_Load(sender As Object, e As EventArgs) Handles Me.Load
        Label20.Text = TraitementEnCours
        Button1.Text = RechercheResource("T0058")
        Label1.Text = RechercheResource("T0117")
        Label2.Text = RechercheResource("T0118")
        Button7.Text = RechercheResource("T0119")
        Label3.Text = RechercheResource("T0120")
        Button2.Text = RechercheResource("T0013")
    End Sub

    ' Not from Load: OuvrirFichierSHP_RENOMMER may dispose this form.
    Private Sub Form4_Shown(sender As Object, e As EventArgs) Handles Me.Shown, Button1.Click
        OuvrirFichierSHP_RENOMMER()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        RenommerSHP()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Hide()
        Me.Dispose()
        Form0.Show()
    End Sub

End Class
