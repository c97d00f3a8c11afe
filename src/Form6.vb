''' <summary>
''' Tasks 15 and 16. Form0 opens the source (.dbf, or .txt/.csv) and fills the lists; for a text
''' file Button3 first reads it with the separator chosen in GroupBox2. Button1 writes the points.
''' </summary>
Public Class Form6

    Private Sub Form6_Load(sender As Object, e As EventArgs) Handles Me.Load
        GroupBox1.Text = TraitementEnCours
        GroupBox2.Text = RechercheResource("T0198")
        RadioButton1.Text = RechercheResource("T0202")
        RadioButton2.Text = RechercheResource("T0203")
        RadioButton3.Text = RechercheResource("T0204")
        RadioButton4.Text = RechercheResource("T0205")
        RadioButton5.Text = RechercheResource("T0206")
        Button3.Text = RechercheResource("T0125")
        Label2.Text = RechercheResource("T0166")
        Label1.Text = RechercheResource("T0167")
        CheckBox1.Text = RechercheResource("T0191")
        Button1.Text = RechercheResource("T0121")
        Button2.Text = RechercheResource("T0013")
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        VersShapefileFichierTXTLire(FichierTXT)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        DBF2SHP(EncodageDBF)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Hide()
        Me.Dispose()
        Form0.Show()
    End Sub

End Class
