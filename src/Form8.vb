' Drives a file-conversion dialog in two modes chosen by the module-level ConversionDBF flag:
' dBase (.DBF) files are converted through intermediate .TXT files into .xlsx workbooks, and text
' or CSV files go to Excel through the Convertir* routines. Control runs in order: Form8_Load
' fills the encoding list, Button2 picks the file and sets FichierAOuvrir and RepertoireTexte,
' Button4 (also fired by clicking ListBox1) previews the columns or DBF records with the chosen
' encoding, and Button3 checks the output names and runs the conversion. The conversion routines
' take no arguments, so the current path travels through FichierAOuvrir. Leaving by cancel, a "No"
' answer, an empty file choice or a finished conversion hides and disposes this form and shows
' Form0.
Imports System.IO
Imports SpreadsheetLight
Imports System.Text

''' <summary>
''' ConversionDBF is read in Load, Button2, Button3 and Button4 but never assigned here, so the mode
''' must be set before the form is shown.
''' </summary>
Public Class Form8
    ''' <summary>
    ''' Cancel button; uses the same hide, dispose, show-Form0 sequence as every other way out of
    ''' the dialog.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Hide()
        Me.Dispose()
        Form0.Show()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim msg As String
        Dim result = Nothing
        ' Each mode has its own first paragraph and shares T0264 as the second; answering No
        ' leaves the dialog before any file is chosen.
        If ConversionDBF Then
            msg = RechercheResource("T0263") & vbCrLf & vbCrLf & RechercheResource("T0264")
            result = MsgBox(msg, MsgBoxStyle.YesNo, "Eclats")
            If result = MsgBoxResult.No Then
                Me.Hide()
                Me.Dispose()
                Form0.Show()
                Exit Sub
            End If
        Else
            msg = RechercheResource("T0265") & vbCrLf & vbCrLf & RechercheResource("T0264")
            result = MsgBox(msg, MsgBoxStyle.YesNo, "Eclats")
            If result = MsgBoxResult.No Then
                Me.Hide()
                Me.Dispose()
                Form0.Show()
                Exit Sub
            End If
        End If

        ' A custom delimiter must be typed before the file is chosen; otherwise the box flashes
        ' red for one second and the handler stops without leaving the form.
        If RadioButton5.Checked = True Then
            If Len(TextBox1.Text) <= 0 Then
                Beep()
                TextBox1.BackColor = Color.Red
                ' DoEvents lets the red background paint before Sleep blocks the UI thread;
                ' without it the flash would never be seen.
                Application.DoEvents()
                Threading.Thread.Sleep(1000)
                TextBox1.Text = ""
                TextBox1.BackColor = Color.White
                Application.DoEvents()
                Exit Sub
            End If
        End If

        If ConversionDBF Then
            ' An empty FichierAOuvrir after the call is treated as a cancelled choice and closes
            ' the dialog.
            OuvrirDBF(FichierAOuvrir)
            If FichierAOuvrir <> "" Then
                GroupBox1.Hide()
                GroupBox2.Show()
                GroupBox5.Hide()
            Else
                GroupBox1.Hide()
                GroupBox2.Hide()
                GroupBox5.Hide()
                Me.Hide()
                Me.Dispose()
                Form0.Show()
                Exit Sub
            End If

            Application.DoEvents()
        Else
            ' Cleared first so that the emptiness test below reflects only this call's outcome and
            ' not a path left from an earlier file.
            FichierAOuvrir = ""
            OuvrirTxtOuCsv(FichierAOuvrir)
            If FichierAOuvrir <> "" Then
                ' Text mode also shows GroupBox1, which DBF mode keeps hidden.
                GroupBox1.Show()
                GroupBox2.Show()
                GroupBox5.Hide()
            Else
                GroupBox1.Hide()
                GroupBox2.Hide()
                GroupBox5.Hide()
                Me.Hide()
                Me.Dispose()
                Form0.Show()
                Exit Sub
            End If
            Application.DoEvents()
        End If

        ' RepertoireTexte is kept for Button3, which scans this folder in batch mode and builds
        ' the output paths shown in its summary.
        RepertoireTexte = Path.GetDirectoryName(FichierAOuvrir)
        Dim InfoDossier = New DirectoryInfo(RepertoireTexte)
        Dim VarFichiersDansDossier = InfoDossier.GetFiles()
        Dim ExtensionFichier, NomFichier, Extension As String
        Dim RefFichier As Object
        Extension = UCase(Path.GetExtension(FichierAOuvrir))

        ' In DBF mode every .TXT and .XLSX in the folder is deleted, and in text mode every .XLSX.
        ' Without this, any older .TXT would also be picked up by the batch .TXT pass in
        ' Button3_Click.
        For Each RefFichier In VarFichiersDansDossier
            NomFichier = RefFichier.name
            NomFichier = Replace(NomFichier, "\\", "\")
            ExtensionFichier = UCase(Path.GetExtension(RefFichier.name))
            If ConversionDBF Then
                If ExtensionFichier = ".TXT" Or ExtensionFichier = ".XLSX" Then
                    Try
                        ' Errors are swallowed, so a locked or read-only file is left in place and
                        ' the loop goes on to the next file.
                        File.Delete(RepertoireTexte & "\" & NomFichier)
                    Catch
                    End Try
                End If
            Else
                If ExtensionFichier = ".XLSX" Then
                    Try
                        File.Delete(RepertoireTexte & "\" & NomFichier)
                    Catch
                    End Try
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks the sheet name (TextBox2) and the file name (TextBox3), then converts. Text mode
    ''' hands off to one of two routines. DBF mode runs a .DBF to .TXT pass and then a .TXT to .xlsx
    ''' pass, and ends with a summary box.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim car As String

        car = TextBox2.Text
        Dim LongueurNom As Long
        LongueurNom = Len(car)
        ' 31 is Excel's limit on sheet-name length, so a 32-character name is refused here rather
        ' than by the workbook code.
        If LongueurNom <= 0 Or LongueurNom > 31 Then
            Beep()
            TextBox2.BackColor = Color.Red
            TextBox2.Text = RechercheResource("T0194")
            Application.DoEvents()
            Threading.Thread.Sleep(1000)
            TextBox2.Text = ""
            TextBox2.BackColor = Color.White
            Application.DoEvents()
            Exit Sub
        End If

        Dim Caractere As String
        Dim i As Long

        For i = 1 To LongueurNom
            Caractere = Mid(car, i, 1)
            Select Case Caractere
                ' Includes "[" and "]", which Excel forbids in sheet names. The file-name check
                ' below omits them. The "." is refused in both so that no extension can be typed.
                Case "<", ">", ":", Chr(34), "|", "?", "*", ".", "/", "\", "[", "]", "(", ")", "@"
                    Beep()
                    TextBox2.BackColor = Color.Red
                    TextBox2.Text = RechercheResource("T0195") & " " & Caractere
                    Application.DoEvents()
                    Threading.Thread.Sleep(1000)
                    TextBox2.Text = ""
                    TextBox2.BackColor = Color.White
                    Application.DoEvents()
                    Exit Sub
            End Select
        Next

        ' The file name has no length limit; ".xlsx" is appended to it in the single-file summary.
        car = TextBox3.Text
        LongueurNom = Len(car)
        If LongueurNom <= 0 Then
            Beep()
            TextBox3.BackColor = Color.Red
            TextBox3.Text = RechercheResource("T0194")
            Application.DoEvents()
            Threading.Thread.Sleep(1000)
            TextBox3.Text = ""
            TextBox3.BackColor = Color.White
            Application.DoEvents()
            Exit Sub
        End If

        For i = 1 To LongueurNom
            Caractere = Mid(car, i, 1)
            Select Case Caractere
                Case "<", ">", ":", Chr(34), "|", "?", "*", ".", "/", "\", "(", ")", "@"
                    Beep()
                    TextBox3.BackColor = Color.Red
                    TextBox3.Text = RechercheResource("T0195") & " " & Caractere
                    Application.DoEvents()
                    Threading.Thread.Sleep(1000)
                    TextBox3.Text = ""
                    TextBox3.BackColor = Color.White
                    Application.DoEvents()
                    Exit Sub
            End Select
        Next

        If ConversionDBF = False Then
            GroupBox5.Hide()
            GroupBox4.Hide()
            GroupBox6.BringToFront()
            GroupBox6.Show()
            Application.DoEvents()
            If CheckBox1.Checked Then
                ' CheckBox1 selects the batch routine; otherwise only FichierAOuvrir is converted.
                ConvertirPlusieursTxtCsv2Excel()
            Else
                ConvertirUnSeulTxtCsv2Excel()
            End If
        Else

            Dim ListeNomFichiers As New List(Of String)
            Dim ListeNomTabs As New List(Of String)
            Dim InfosFichiers As String
            Dim NomFichier, ExtensionFichier, Extension As String
            Dim NbFichiersAConvertir As Long
            InfosFichiers = ""

            'Conversion des fichiers .DBF

            GroupBox5.Hide()
            GroupBox4.Hide()

            ' First pass: every .DBF in RepertoireTexte is converted to text, or only the chosen
            ' file when CheckBox1 is clear.
            If CheckBox1.Checked Then
                Dim filesList As Object
                filesList = Nothing
                filesList = New DirectoryInfo(RepertoireTexte).GetFiles()
                Extension = UCase(Path.GetExtension(FichierAOuvrir))
                Dim RefFichier As Object
                For Each RefFichier In filesList
                    NomFichier = RefFichier.name
                    NomFichier = Replace(NomFichier, "\\", "\")
                    ExtensionFichier = UCase(Path.GetExtension(RefFichier.name))
                    If ExtensionFichier = ".DBF" Then
                        ' The path is handed to ConvertirDbf2Txt through FichierAOuvrir, so after
                        ' the loop it holds the last .DBF met.
                        FichierAOuvrir = RepertoireTexte & "\" & NomFichier
                        NbFichiersAConvertir = NbFichiersAConvertir + 1
                        Label1.Text = RechercheResource("T0275") & vbCrLf & RechercheResource("T0215") & ": " & NomFichier
                        Label1.Show()
                        GroupBox6.Show()
                        Application.DoEvents()
                        ' The one-second pause after DoEvents keeps the progress label readable
                        ' for at least a second per file.
                        Threading.Thread.Sleep(1000)
                        ConvertirDbf2Txt()
                    End If
                Next
            Else
                NbFichiersAConvertir = NbFichiersAConvertir + 1
                NomFichier = Path.GetFileName(FichierAOuvrir)
                Label1.Text = RechercheResource("T0275") & vbCrLf & RechercheResource("T0215") & ": " & NomFichier
                Label1.Show()
                GroupBox6.Show()
                Application.DoEvents()
                Threading.Thread.Sleep(1000)
                ConvertirDbf2Txt()
            End If

            ' Second pass: every .TXT now in the folder is converted, which includes those the
            ' first pass just wrote.
            If CheckBox1.Checked Then
                Dim filesList As Object
                filesList = Nothing
                filesList = New DirectoryInfo(RepertoireTexte).GetFiles()
                Extension = UCase(Path.GetExtension(FichierAOuvrir))
                Dim RefFichier As Object
                For Each RefFichier In filesList
                    NomFichier = RefFichier.name
                    NomFichier = Replace(NomFichier, "\\", "\")
                    ExtensionFichier = UCase(Path.GetExtension(RefFichier.name))
                    If ExtensionFichier = ".TXT" Then
                        FichierAOuvrir = RepertoireTexte & "\" & NomFichier
                        NbFichiersAConvertir = NbFichiersAConvertir + 1
                        Label1.Text = RechercheResource("T0276") & vbCrLf & RechercheResource("T0215") & ": " & NomFichier
                        Label1.Show()
                        GroupBox6.Show()
                        Application.DoEvents()
                        Threading.Thread.Sleep(1000)
                        ConvertirTxt2Xlsx()

                        ' Without CheckBox2 each file gives both a workbook name and a sheet name.
                        ' With it only the first file name is kept, for the single workbook, and
                        ' each file adds a sheet. For .TXT files a, b and c this gives
                        ' ListeNomFichiers = [a] and ListeNomTabs = [a, b, c].
                        If CheckBox2.Checked = False Then
                            ListeNomFichiers.Add(Path.GetFileNameWithoutExtension(NomFichier))
                            ListeNomTabs.Add(Path.GetFileNameWithoutExtension(NomFichier))
                        Else
                            If ListeNomFichiers.Count = 0 Then
                                ListeNomFichiers.Add(Path.GetFileNameWithoutExtension(NomFichier))
                            End If
                            ListeNomTabs.Add(Path.GetFileNameWithoutExtension(NomFichier))
                        End If
                    End If
                Next
            Else

                NbFichiersAConvertir = NbFichiersAConvertir + 1
                NomFichier = Path.GetFileName(FichierAOuvrir)
                Label1.Text = RechercheResource("T0276") & vbCrLf & RechercheResource("T0215") & ": " & NomFichier
                Label1.Show()
                GroupBox6.Show()
                Application.DoEvents()
                Threading.Thread.Sleep(1000)
                ConvertirTxt2Xlsx()

                ' In single mode both names come from the base name of FichierAOuvrir, which is
                ' still the path set by Button2.
                ListeNomFichiers.Add(Path.GetFileNameWithoutExtension(FichierAOuvrir))
                ListeNomTabs.Add(Path.GetFileNameWithoutExtension(FichierAOuvrir))
            End If

            If CheckBox1.Checked Then  'Plusieurs fichiers (DBF) à convertir ; un seul fichier .XLSX créé

                Dim NbFichiers As Long

                If CheckBox2.Checked Then 'Un fichier Excel créé mais avec plusieurs feuilles

                    ' One-workbook summary. It lists at most five sheet names and then a count of
                    ' the rest.
                    InfosFichiers = ""
                    InfosFichiers = InfosFichiers & RechercheResource("T0211") & vbCrLf
                    NbFichiers = ListeNomTabs.Count

                    For i = 0 To NbFichiers - 1

                        ' At i = 5 the remainder is NbFichiers - 5. For 8 sheets that is 3 and
                        ' takes the plural T0274; for 6 sheets it is 1 and takes T0273. With 5 or
                        ' fewer sheets this branch is never reached.
                        If i > 4 Then
                            If NbFichiers - i = 1 Then
                                InfosFichiers = InfosFichiers & vbCrLf & RechercheResource("T0267") & " " & (NbFichiers - i).ToString & " " & RechercheResource("T0273")
                            Else
                                InfosFichiers = InfosFichiers & vbCrLf & RechercheResource("T0267") & " " & (NbFichiers - i).ToString & " " & RechercheResource("T0274")
                            End If
                            InfosFichiers = InfosFichiers & " ..." & vbCrLf
                            Exit For
                        End If

                        InfosFichiers = InfosFichiers & ListeNomTabs(i) & vbCrLf
                    Next i
                    ' The combined workbook's name is the resource text T0270, not a typed name,
                    ' because TextBox2 and TextBox3 are hidden in batch mode.
                    InfosFichiers = InfosFichiers & vbCrLf & RechercheResource("T0212") & " : " & vbCrLf & RepertoireTexte & "\" & RechercheResource("T0270") & ".xlsx"
                Else  'Plusieurs  fichiers Excel créés
                    ' Several-workbooks summary. Each entry shows the sheet name and the workbook
                    ' path, for at most four files.
                    InfosFichiers = ""
                    NbFichiers = ListeNomFichiers.Count

                    For i = 0 To NbFichiers - 1
                        ' At i = 4 the remainder is NbFichiers - 4. With 5 files, four entries are
                        ' listed and then "1" with T0268.
                        If i > 3 Then
                            If NbFichiers - i = 1 Then
                                InfosFichiers = InfosFichiers & RechercheResource("T0267") & " " & (NbFichiers - i).ToString & " " & RechercheResource("T0268")
                            Else
                                InfosFichiers = InfosFichiers & RechercheResource("T0267") & " " & (NbFichiers - i).ToString & " " & RechercheResource("T0269")
                            End If
                            InfosFichiers = InfosFichiers & " ..."
                            Exit For
                        End If

                        InfosFichiers = InfosFichiers & RechercheResource("T0266") & vbCrLf & ListeNomTabs(i) & vbCrLf
                        InfosFichiers = InfosFichiers & RechercheResource("T0212") & " : " & vbCrLf & RepertoireTexte & "\" & ListeNomFichiers(i) & vbCrLf & vbCrLf
                    Next i
                End If

            Else 'Un seul fichier à convertir

                ' Single-file summary built from the two names validated above.
                InfosFichiers = RechercheResource("T0266") & vbCrLf & TextBox2.Text & vbCrLf & vbCrLf
                InfosFichiers = InfosFichiers & RechercheResource("T0212") & " : " & vbCrLf & RepertoireTexte & "\" & TextBox3.Text & ".xlsx"
            End If

            MsgBox(InfosFichiers, MsgBoxStyle.Information, "Eclats")
        End If

        ' Reached after the conversion in both modes; validation failures exit earlier and leave
        ' the dialog open.
        Me.Hide()
        Me.Dispose()
        Form0.Show()
    End Sub

    ''' <summary>
    ''' Previews the chosen file with the encoding selected in ListBox1. For text it lists the
    ''' header columns; for DBF it loads the field layout and the first records through
    ''' LireDicoVariablesDBF.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        If ConversionDBF = False Then  'Conversion d'un fichier .TXT ou CSV

            GroupBox3.Text = RechercheResource("T0200")

            CheckedListBox1.SelectionMode = SelectionMode.One

            ' The radio checks run in sequence, so a later one overrides an earlier one. The
            ' custom box (RadioButton5) is checked last, and tab is kept when none is checked.
            Dim Delimiteur As String = vbTab

            If RadioButton3.Checked = True Then
                Delimiteur = vbTab
            End If

            If RadioButton1.Checked = True Then
                Delimiteur = ","
            End If

            If RadioButton2.Checked = True Then
                Delimiteur = ";"
            End If

            If RadioButton4.Checked = True Then
                Delimiteur = " "
            End If

            ' An empty custom box is filled with a tab, so choosing the custom option with no text
            ' splits on tabs.
            If TextBox1.Text = "" Then
                TextBox1.Text = vbTab
            End If

            If RadioButton5.Checked = True Then
                Delimiteur = TextBox1.Text
            End If

            Dim CodeSurListBox, LigneEntete As String
            Dim PositionEspace As Object
            Dim CodeSurListBoxEnInteger As Integer

            ' Each list item is "code name", and the text before the first space is the code page.
            ' "1252 ..." gives 1252, and "00000 ..." gives Val = 0, which selects
            ' Encoding.Default.
            CodeSurListBox = ListBox1.Items(ListBox1.SelectedIndex)
            PositionEspace = InStr(1, CodeSurListBox, " ")
            CodeSurListBox = Mid(CodeSurListBox, 1, PositionEspace - 1)
            CodeSurListBoxEnInteger = Val(CodeSurListBox)

            Dim EncodageCsv As Encoding = Nothing
            If CodeSurListBoxEnInteger <> 0 Then EncodageCsv = Encoding.GetEncoding(CodeSurListBoxEnInteger)
            If CodeSurListBoxEnInteger = 0 Then
                EncodageCsv = Encoding.Default
            End If

            ' Only the first line is read. Its fields become the list of columns; an empty file
            ' gives one empty column.
            Using objreader = New StreamReader(FichierAOuvrir, EncodageCsv)
                LigneEntete = If(objreader.ReadLine(), "")
                ' CChar keeps only the first character, so a custom delimiter ";;" splits on ";".
                ' For "a;b;;c" split on ";" the result is four names, with the third empty.
                Dim NomsColonnes As String() = LigneEntete.Split(CChar(Delimiteur))

                Dim limite As Long
                Dim i As Long
                limite = UBound(NomsColonnes)
                CheckedListBox1.Items.Clear()

                For i = 0 To limite
                    ' Blank header cells are listed as "X" so that each column still appears as an
                    ' item.
                    If NomsColonnes(i) = "" Then
                        NomsColonnes(i) = "X"
                    End If
                    CheckedListBox1.Items.Add(NomsColonnes(i))
                Next

            End Using

            GroupBox5.Show()
            ' Both output names default to the source file's base name; Button3 later validates
            ' whatever the user leaves there.
            TextBox2.Text = Path.GetFileNameWithoutExtension(FichierAOuvrir)
            TextBox3.Text = Path.GetFileNameWithoutExtension(FichierAOuvrir)
            GroupBox5.Show()

        Else                      'Conversion d'un fichier .DBF

            GroupBox3.Text = RechercheResource("T0262")
            ' DBF preview items are display rows only, so selection is turned off.
            CheckedListBox1.SelectionMode = SelectionMode.None
            ' EncodageDBF keeps the code as text, for example "1252", and that text is what
            ' DecoderDBF receives.
            EncodageDBF = ListBox1.SelectedItem

            Dim PositionEspace As Object
            PositionEspace = InStr(1, EncodageDBF, " ")
            EncodageDBF = Mid(EncodageDBF, 1, PositionEspace - 1)

            LireDicoVariablesDBF(EncodageDBF)
            TextBox2.Text = Path.GetFileNameWithoutExtension(FichierAOuvrir)
            TextBox3.Text = Path.GetFileNameWithoutExtension(FichierAOuvrir)
        End If

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Batch mode hides the single-file name inputs and offers CheckBox2 (one workbook with several
    ''' sheets).
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

        If CheckBox1.Checked Then
            Label2.Hide()
            TextBox2.Hide()
            Label3.Hide()
            TextBox3.Hide()
            Label5.Hide()
            CheckBox2.Show()
        Else
            Label2.Show()
            TextBox2.Show()
            Label3.Show()
            TextBox3.Show()
            Label5.Show()
            ' CheckBox2 is cleared when it is hidden, so it cannot affect Button3's list
            ' bookkeeping in single-file mode.
            CheckBox2.Checked = False
            CheckBox2.Hide()
        End If

        Application.DoEvents()

    End Sub

    Private Sub ListBox1_Click(sender As Object, e As EventArgs) Handles ListBox1.Click
        ' Clicking an encoding reruns the preview, so the columns or records are decoded again
        ' with the new choice.
        Button4.PerformClick()
    End Sub

    ''' <summary>
    ''' Owner-drawn rows. Like Button4 and Load, this relies on every item holding a space after its
    ''' code; with no space, InStr gives 0 and Mid is called with length -1.
    ''' </summary>
    Private Sub ListBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox1.DrawItem

        e.DrawBackground()

        Dim CodeSurListBox As String
        Dim PositionEspace As Long

        CodeSurListBox = ListBox1.Items(e.Index)
        PositionEspace = InStr(1, CodeSurListBox, " ")
        CodeSurListBox = Mid(CodeSurListBox, 1, PositionEspace - 1)

        ' The default entry and the three code pages that Load moves to the top of the list are
        ' drawn in green.
        If CodeSurListBox = "00000" Or CodeSurListBox = "1252" Or CodeSurListBox = "12000" Or CodeSurListBox = "65001" Then
            e.Graphics.DrawString(ListBox1.Items(e.Index).ToString(), e.Font, Brushes.ForestGreen, New PointF(e.Bounds.X, e.Bounds.Y))
        Else
            e.Graphics.DrawString(ListBox1.Items(e.Index).ToString(), e.Font, Brushes.Black, New PointF(e.Bounds.X, e.Bounds.Y))
        End If

        ' A selected row is filled and its text is drawn again on top, because the fill covers the
        ' text drawn above.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then 'ligne sélectionnée
            e.Graphics.FillRectangle(Brushes.PaleGreen, e.Bounds)
            e.Graphics.DrawString(ListBox1.Items(e.Index).ToString(), e.Font, Brushes.DarkOliveGreen, New PointF(e.Bounds.X, e.Bounds.Y))
        End If

        e.DrawFocusRectangle()

    End Sub

    Private Sub TextBox2_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox2.MouseClick
        TextBox2.SelectAll()
    End Sub

    Private Sub TextBox3_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox3.MouseClick
        TextBox3.SelectAll()
    End Sub


    Private Sub Form8_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Registered before any encoding lookup in this form, so that Encoding.GetEncoding can
        ' resolve code-page numbers outside the runtime's built-in set.
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        Label6.Text = "Eclats  " & Splash.Label1.Text
        Label4.Text = TraitementEnCours
        ' Aligns Label4's right edge with the panel's right edge.
        Label4.Left = Panel1.Width - Label4.Width
        GroupBox1.Text = RechercheResource("T0198")
        GroupBox2.Text = RechercheResource("T0199")
        GroupBox3.Text = RechercheResource("T0200")
        GroupBox4.Text = RechercheResource("T0197")
        GroupBox5.Text = RechercheResource("T0201")
        RadioButton1.Text = RechercheResource("T0202")
        RadioButton2.Text = RechercheResource("T0203")
        RadioButton3.Text = RechercheResource("T0204")
        RadioButton4.Text = RechercheResource("T0205")
        RadioButton5.Text = RechercheResource("T0206")
        RadioButton1.Checked = True
        Button1.Text = RechercheResource("T0013")
        Button2.Text = RechercheResource("T0207")
        If ConversionDBF = False Then
            Button3.Text = RechercheResource("T0208")
        Else
            Button3.Text = RechercheResource("T0272")
        End If

        Button4.Text = RechercheResource("T0258")
        CheckBox1.Text = RechercheResource("T0255")
        CheckBox2.Text = RechercheResource("T0256")
        Label1.Text = RechercheResource("T0196")
        Label2.Text = RechercheResource("T0209")
        Label3.Text = RechercheResource("T0210")
        Label6.Text = "Eclats  " & Splash.Label1.Text
        GroupBox5.Hide()
        GroupBox6.Hide()

        Dim ListeStr As New List(Of String)
        Dim ListeStr2 As New List(Of String)
        Dim CodeSurListBox As String
        Dim i, PositionEspace As Long
        Dim DernierIndexEncodage As Long
        Dim Pointeur As Long

        ' The "00000" entry has no real code page; Button4 turns it into Val = 0 and
        ' Encoding.Default.
        CodeSurListBox = "00000" & " " & RechercheResource("T0254")
        ListeStr.Add(CodeSurListBox)

        DernierIndexEncodage = (Encoding.GetEncodings.Length) - 1

        Dim NomEncodage, CodeEncodage As String
        Dim NumeroEncodage As Integer

        For i = 0 To DernierIndexEncodage
            NomEncodage = Encoding.GetEncodings()(i).DisplayName.ToString
            NumeroEncodage = Encoding.GetEncodings()(i).CodePage
            CodeEncodage = NumeroEncodage.ToString

            ' These code pages join the default entry in the first group, so they appear at the
            ' top of ListBox1 ahead of all the others.
            If CodeEncodage = "12000" Or CodeEncodage = "1252" Or CodeEncodage = "65001" Then
                ListeStr.Add(CodeEncodage & " " & NomEncodage)
            Else
                ListeStr2.Add(CodeEncodage & " " & NomEncodage)
            End If
        Next i

        ' The sort is on text, not numbers. The first group orders as 00000, 12000, 1252, 65001,
        ' and in the second group "437" sorts after "1200".
        ListeStr.Sort()
        ListeStr2.Sort()

        For Each CodeSurListBox In ListeStr

            If CodeSurListBox = "" Then
                CodeSurListBox = "X"
            End If

            ListBox1.Items.Add(CodeSurListBox)
        Next

        For Each CodeSurListBox In ListeStr2

            If CodeSurListBox = "" Then
                CodeSurListBox = "X"
            End If
            ListBox1.Items.Add(CodeSurListBox)
        Next

        Dim T(0 To ((DernierIndexEncodage) + 1)) As Long
        Dim Code, CodeEnInteger As String
        Pointeur = -1
        For Each Element As Object In ListBox1.Items
            Pointeur = Pointeur + 1
            PositionEspace = InStr(1, Element, " ")
            Code = Mid(Element, 1, PositionEspace - 1)
            CodeEnInteger = Val(Code)
            T(Pointeur) = CodeEnInteger
        Next

        ' Overrides the earlier RadioButton1 choice, so tab is the starting delimiter. Selecting
        ' index 0 picks the default-encoding entry.
        RadioButton3.Checked = True
        ListBox1.SetSelected(0, True)

        Label1.Hide()
        GroupBox1.Hide()
        GroupBox5.Hide()
        CheckBox2.Hide()
        Application.DoEvents()

        ' DBF mode relabels Button2 and hides both file-option groups.
        If ConversionDBF = True Then
            Button2.Text = RechercheResource("T0259")
            GroupBox1.Hide()
            GroupBox2.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Reads the dBase header of FichierAOuvrir. It fills the module-level NomVarDbf, TypeVarDbf
    ''' and LongueurVarDbf arrays (1-based, with NombreDeVariablesDbf entries) and lists up to five
    ''' records in CheckedListBox1, decoded with EncodageDBF.
    ''' </summary>
    Private Sub LireDicoVariablesDBF(EncodageDBF As String)

        Dim NombreEnregistrements As Long

        Dim Chaine1 As String
        Dim NomChamp As String
        Dim ContenuDeLaChaine As String
        Dim LigneEntete As String
        Dim Chaine10 As String
        Dim Bytes As Byte()

        ' The arrays are reset to two slots so that ReDim Preserve grows them from scratch for
        ' this file. Slot 0 is never filled.
        ReDim NomVarDbf(0 To 1)
        ReDim TypeVarDbf(0 To 1)
        ReDim LongueurVarDbf(0 To 1)

        Dim myFile = New FileInfo(FichierAOuvrir)
        Dim ImportFileLen = myFile.Length
        Dim myFileStream As FileStream
        Dim myBinaryReader As BinaryReader

        myFileStream = New FileStream(FichierAOuvrir, FileMode.Open, FileAccess.Read)
        myBinaryReader = New BinaryReader(myFileStream)
        ' In the dBase header, bytes 4 to 7 hold the record count as a little-endian 32-bit
        ' integer, which is how BinaryReader reads it.
        myBinaryReader.BaseStream.Seek(4, SeekOrigin.Begin)
        NombreEnregistrements = myBinaryReader.ReadInt32()
        myBinaryReader.Dispose()
        myFileStream.Close()
        myFileStream.Dispose()

        myFileStream = New FileStream(FichierAOuvrir, FileMode.Open, FileAccess.Read)
        ' One byte per character, so that the fixed offsets of the header hold whatever the
        ' encoding; field names and values are decoded with EncodageDBF.
        myBinaryReader = New BinaryReader(myFileStream, Encoding.GetEncoding(28591))
        Try
            ' Skips the 32-byte file header; field descriptors follow it.
            Chaine1 = New String(myBinaryReader.ReadChars(32))
            NombreDeVariablesDbf = 0
            Dim SeparateurDecimal As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            LigneEntete = ""
            ' Each descriptor is read as 16 + 1 + 15 = 32 bytes: the name in bytes 1 to 11, the
            ' type letter at byte 12 and the field length at byte 17. The loop stops when the next
            ' byte is 13, the header terminator; PeekChar returns an Integer, which becomes the
            ' text "13".
            Do
                Chaine1 = New String(myBinaryReader.ReadChars(16))
                NombreDeVariablesDbf = NombreDeVariablesDbf + 1
                ReDim Preserve NomVarDbf(0 To NombreDeVariablesDbf)
                ReDim Preserve TypeVarDbf(0 To NombreDeVariablesDbf)
                ReDim Preserve LongueurVarDbf(0 To NombreDeVariablesDbf)
                ' The name's characters are turned back into their original bytes through the same
                ' single-byte encoding and then decoded with the chosen code page.
                NomChamp = DecoderDBF(UCase(EncodageDBF), Encoding.GetEncoding(28591).GetBytes(Mid(Chaine1, 1, 11)))
                NomChamp = NettoyerNomVarDBF(NomChamp)
                NomVarDbf(NombreDeVariablesDbf) = NomChamp
                TypeVarDbf(NombreDeVariablesDbf) = Mid(Chaine1, 12, 1)

                If TypeVarDbf(NombreDeVariablesDbf) = "C" Then
                    Select Case UCase(NomChamp)
                        Case "NOM", "NAME", "NOMBRE", "NOME", "NUME"
                            LigneEntete = LigneEntete & NomChamp & vbTab
                        Case Else
                            LigneEntete = LigneEntete & NomChamp & "_N_" & vbTab
                    End Select
                Else
                    LigneEntete = LigneEntete & NomChamp & vbTab
                End If

                Bytes = myBinaryReader.ReadBytes(1)
                ' The length is one unsigned byte, so a field spans 0 to 255 bytes of each record.
                LongueurVarDbf(NombreDeVariablesDbf) = Bytes(0)
                Chaine1 = New String(myBinaryReader.ReadChars(15))
                Chaine10 = myBinaryReader.PeekChar()
            Loop Until Chaine10 = "13"

            ' Consumes the terminator and one more byte, which leaves the reader at the first
            ' field of the first record.
            myBinaryReader.ReadChars(2)

            CheckedListBox1.Items.Clear()

            Chaine10 = RechercheResource("T0261")

            ' Record i's separator row is added before the i > 5 test. With 10 records the list
            ' shows five records with their fields and then the separator for record 6 alone; with
            ' 3 records all three are shown.
            For i As Long = 1 To NombreEnregistrements

                Chaine1 = Chaine10 & i.ToString & " ----------------------------------------------------"

                CheckedListBox1.Items.Add(Chaine1)

                If i > 5 Then
                    Exit For
                End If

                For j As Long = 1 To NombreDeVariablesDbf

                    Bytes = myBinaryReader.ReadBytes(LongueurVarDbf(j))
                    ContenuDeLaChaine = ""

                    EncodageDBF = UCase(EncodageDBF)
                    ' Each value is decoded and trimmed, and NUL padding is removed.
                    ContenuDeLaChaine = DecoderDBF(EncodageDBF, Bytes)
                    ContenuDeLaChaine = LTrim(ContenuDeLaChaine)
                    ContenuDeLaChaine = RTrim(ContenuDeLaChaine)
                    ContenuDeLaChaine = Replace(ContenuDeLaChaine, Chr(0), "")

                    Chaine1 = ""
                    If TypeVarDbf(j) = "N" Then
                        ' Numeric fields store "." as the decimal point; under a culture using ","
                        ' the value "3.50" is shown as "3,50".
                        Chaine1 = Replace(ContenuDeLaChaine, ".", SeparateurDecimal)
                    Else
                        Chaine1 = ContenuDeLaChaine
                    End If

                    If Chaine1 = "" Then
                        Chaine1 = "X"
                    End If

                    CheckedListBox1.Items.Add(Chaine1)

                Next j
                ' Skips the single byte between one record's last field and the next record's
                ' first field.
                myBinaryReader.ReadChars(1)
            Next i

        Finally
            ' The reader is closed even when reading fails; in that case the exception propagates
            ' and GroupBox5 is not shown.
            myBinaryReader.Close()
            myBinaryReader.Dispose()
        End Try
        GroupBox5.Show()
    End Sub

End Class
