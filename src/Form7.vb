''' <summary>
''' Lets the user tag each row of ListView1 with "_Q_", "_R_" or "_N_", or with no tag, and shows
''' the tag through the row's background color. Choosing an entry in ListBox2 (through Button1 or a
''' double-click) opens Panel3 and fills it through TyperVariables. Selecting a row disables the
''' list and opens Panel4 and Panel5 until a radio button or Button4 closes them. Each radio button
''' routes to ChangerType, which rewrites one row's text, rebuilds and recolors the whole list, and
''' recounts untagged rows. It also sets the shared YaChangementType flag, which reveals Button2;
''' Button2 then colors and saves the typed entries.
''' </summary>
Public Class Form7

    ''' <summary>
    ''' Panel2 is hidden and Panel3 shown before TyperVariables runs, with DoEvents after each step
    ''' so the panel switch is painted first; ListBox2_DoubleClick repeats the same steps.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Panel2.Hide() : Application.DoEvents()
        Panel3.Show() : Application.DoEvents()
        Panel4.Hide() : Panel5.Hide() : Application.DoEvents()
        TyperVariables()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ColorierVariablesTypees()
        EnregistrerVariablesTypees()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Returns to Form0 by hiding this form and showing Form0 with its Panel3 and Button3
        ' visible.
        Hide() : Form0.Panel3.Show() : Form0.Button3.Show() : Form0.Show() : Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Rebuilds ListView1 from its own row texts and recolors every row by tag, then closes the
    ''' detail panels, re-enables the list and hides Button2. The tags are left unchanged, and
    ''' YaChangementType is not reset.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim p As Long : Dim ValeurItem0 As String
        Dim i As Integer : Dim ts() As String
        ' kk is the last index, so an empty list gives -1, an empty ts, and both loops are
        ' skipped.
        Dim kk As Long = ListView1.Items.Count - 1
        ReDim ts(kk)
        For i = 0 To kk
            ts(i) = ListView1.Items(i).Text
        Next i
        ListView1.Items.Clear()
        For i = 0 To kk
            ListView1.Items.Add(ts(i))
            ValeurItem0 = ts(i)
            ' Tags are checked in the order _Q_, _R_, _N_, so a text holding several takes the
            ' color of the first one in that order; for example, "x_R__N_" becomes LightCyan.
            p = InStr(1, ValeurItem0, "_Q_")
            If p > 0 Then
                ListView1.Items(i).BackColor = Color.PaleGreen
            Else
                p = InStr(1, ValeurItem0, "_R_")
                If p > 0 Then
                    ListView1.Items(i).BackColor = Color.LightCyan
                Else
                    p = InStr(1, ValeurItem0, "_N_")
                    If p > 0 Then
                        ListView1.Items(i).BackColor = Color.MistyRose
                    Else
                        ListView1.Items(i).BackColor = Color.Ivory
                    End If
                End If
            End If
        Next i
        Panel4.Hide() : Panel5.Hide() : ListView1.Enabled = True
        Button2.Hide()
        Application.DoEvents()
    End Sub

    Private Sub ListBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox2.SelectedIndexChanged
        Button1.Show()
    End Sub

    Private Sub ListBox2_DoubleClick(sender As Object, e As EventArgs) Handles ListBox2.DoubleClick
        Panel2.Hide() : Application.DoEvents()
        Panel3.Show() : Application.DoEvents()
        Panel4.Hide() : Panel5.Hide()
        TyperVariables()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        ' The list stays disabled while Panel4 and Panel5 are open, so only one row is handled at
        ' a time; the radio handlers and Button4 re-enable it. The wait cursor covers
        ' AfficherValeurSelectListView1.
        ListView1.Enabled = False : Application.DoEvents()
        Button2.Hide()
        Panel4.Show() : Panel5.Show() : Application.DoEvents()
        Cursor = Cursors.WaitCursor : Application.DoEvents()
        AfficherValeurSelectListView1()
        Cursor = Cursors.Default : Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Each radio handler passes its tag code (1 for _Q_, 2 for _R_, 3 for _N_, 4 for no tag) and
    ''' then closes the panels opened by a row selection.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        ChangerType(1)
        Panel4.Hide() : Panel5.Hide() : ListView1.Enabled = True
        Application.DoEvents()
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged

        ChangerType(2)
        Panel4.Hide() : Panel5.Hide() : ListView1.Enabled = True
        Application.DoEvents()
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        ChangerType(3)
        Panel4.Hide() : Panel5.Hide() : ListView1.Enabled = True
        Application.DoEvents()
    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged
        ChangerType(4)
        Panel4.Hide() : Panel5.Hide() : ListView1.Enabled = True
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Copies every row text into ts and changes at most one entry there. It then clears and
    ''' refills the list, because the rows are recreated rather than edited in place.
    ''' </summary>
    Private Sub ChangerType(ByVal kBoutonRadio As Integer)
        Dim itemIndex As ListView.SelectedIndexCollection = ListView1.SelectedIndices
        Dim kk As Long = ListView1.Items.Count - 1
        Dim p As Long : Dim ValeurItem0 As String = ""
        Dim ValeurItem1 As String : Dim nNonType As Integer
        Dim i As Integer : Dim ts(kk) As String
        For i = 0 To kk
            ts(i) = ListView1.Items(i).Text
        Next i
        ' Without a focused row, FocusedItem access fails and the error is swallowed, so
        ' ValeurItem0 stays empty and the method does nothing.
        Try
            ValeurItem0 = ListView1.FocusedItem.SubItems(0).Text
        Catch
        End Try
        If ValeurItem0 <> "" Then
            p = InStr(1, ValeurItem0, "_Q_")
            If p = 0 Then : p = InStr(1, ValeurItem0, "_R_") : End If
            If p = 0 Then : p = InStr(1, ValeurItem0, "_N_") : End If
            ' Cuts the text at the first tag found and keeps the base name, so "Age_R_" becomes
            ' "Age".
            If p > 0 Then
                ValeurItem0 = Mid(ValeurItem0, 1, p - 1)
            End If
            For i = 0 To kk
                ' Only the row at the first selected index is changed, and only when its base name
                ' matches the focused row's; Exit For stops after that single change. For example,
                ' a focused "Age_R_" with button 1 gives "Age_Q_", and with button 4 gives "Age".
                If i = itemIndex.Item(0) Then
                    ValeurItem1 = ts(i)
                    p = InStr(1, ValeurItem1, "_Q_")
                    If p = 0 Then : p = InStr(1, ValeurItem1, "_R_") : End If
                    If p = 0 Then : p = InStr(1, ValeurItem1, "_N_") : End If
                    If p > 0 Then
                        ValeurItem1 = Mid(ValeurItem1, 1, p - 1)
                    End If
                    If ValeurItem1 = ValeurItem0 Then
                        Select Case kBoutonRadio
                            Case 1
                                ts(i) = ValeurItem0 & "_Q_"
                                YaChangementType = True
                                Exit For
                            Case 2
                                ts(i) = ValeurItem0 & "_R_"
                                YaChangementType = True
                                Exit For
                            Case 3
                                ts(i) = ValeurItem0 & "_N_"
                                YaChangementType = True
                                Exit For
                            Case 4
                                ts(i) = ValeurItem0
                                YaChangementType = True
                                Exit For
                        End Select
                    End If
                End If
            Next i
            ListView1.Items.Clear()
            For i = 0 To kk
                ListView1.Items.Add(ts(i))
                ValeurItem0 = ts(i)
                p = InStr(1, ValeurItem0, "_Q_")
                If p > 0 Then
                    ListView1.Items(i).BackColor = Color.PaleGreen
                Else
                    p = InStr(1, ValeurItem0, "_R_")
                    If p > 0 Then
                        ListView1.Items(i).BackColor = Color.LightCyan
                    Else
                        p = InStr(1, ValeurItem0, "_N_")
                        If p > 0 Then
                            ListView1.Items(i).BackColor = Color.MistyRose
                        Else
                            ListView1.Items(i).BackColor = Color.Ivory
                        End If
                    End If
                End If
            Next i
            Application.DoEvents()
            ' Counts the rows that hold none of the three tags, for display in Label2.
            nNonType = 0
            For i = 0 To kk
                ValeurItem0 = ts(i)
                If InStr(1, ValeurItem0, "_Q_") = 0 And InStr(1, ValeurItem0, "_R_") = 0 And InStr(1, ValeurItem0, "_N_") = 0 Then
                    nNonType = nNonType + 1
                End If
            Next i
            Label2.Text = RechercheResource("T0171") & nNonType.ToString
            Application.DoEvents()
            ' YaChangementType is never cleared here, so Button2 stays visible through later
            ' changes.
            If YaChangementType Then : Button2.Show() : Application.DoEvents() : End If
            ' Clearing all four buttons lets the same choice be picked again for the next row.
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False

            Application.DoEvents()
            Panel4.Hide() : Panel5.Hide()
            ' After the list is refilled, a LastFocusedItem above 16 scrolls the view so that row
            ' sits at the top.
            If LastFocusedItem > 16 Then : ListView1.TopItem = ListView1.Items(CInt(LastFocusedItem)) : End If
            Application.DoEvents()
        End If

    End Sub

    Private Sub Form7_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label7.Text = TraitementEnCours
        ' Right-aligns Label7 inside Panel1.
        Label7.Left = Panel1.Width - Label7.Width
        Application.DoEvents()
        ' Panel3 stays hidden until an entry is chosen in ListBox2, and Button2 stays hidden until
        ' a tag is changed.
        Panel3.Hide() : Button2.Hide()
        Application.DoEvents()
        ' Every caption except this title comes from RechercheResource keys.
        Label1.Text = "Eclats" & "  " & Splash.Label1.Text
        Label3.Text = RechercheResource("T0172")
        Label4.Text = RechercheResource("T0169")
        Label5.Text = RechercheResource("T0170")
        Label6.Text = RechercheResource("T0173") & vbCrLf & RechercheResource("T0221")

        Button1.Text = RechercheResource("T0125")
        Button2.Text = RechercheResource("T0160")
        Button3.Text = RechercheResource("T0013")
        Button4.Text = RechercheResource("T0126")

        RadioButton1.Text = RechercheResource("T0174")
        RadioButton2.Text = RechercheResource("T0175")
        RadioButton3.Text = RechercheResource("T0176")
        RadioButton4.Text = RechercheResource("T0222")
        Application.DoEvents()
        ' Reset so that Button2 appears only after a tag change made since this form loaded.
        YaChangementType = False
    End Sub
End Class
