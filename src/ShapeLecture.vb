' Reads a shapefile's attribute table and sets up readers for its geometry and index files.
' LireCPG takes an encoding name from the .cpg file and falls back to the system default. LireDBF
' uses that name to decode field names and values into TabDbf, and it fills Form3's list on the
' first read. InitialiserSHX_SHP opens the .shx and .shp files, leaves both readers past their
' 100-byte headers and returns the shape type and .shp length; callers close them with the
' FermerStreams routines. ChaineEncoding reads a string's default-encoded bytes back under another
' encoding name.
Imports System.IO
Imports System.Text

Module ShapeLecture
    Public EncodageDBF as string
    Public FichierDBF As String
    Public FichierTXT As String
    Public RecoderSHP As Boolean
    Public DejaLuDBF As Boolean
    Public CodesRecodage(,) As String
    Public nLignesRecode As Long
    Public numVarRecode As Integer
    ''' <summary>
    ''' Upper-cases the name and drops NUL characters, which pad DBF field names to eleven bytes; an
    ''' empty or all-NUL input gives "".
    ''' </summary>
    Function NettoyerNomVarDBF(Texte As String) As String
        Dim TexteNettoye as String=""
        For k as long=1 to Len(Texte)
            Dim Caractere as string=UCase(Mid(Texte,k,1))
            If AscW(Caractere) <> 0 Then TexteNettoye = TexteNettoye & Caractere
        Next
        Return TexteNettoye
    End Function
    Public Sub LireDBF(FichierDbf As String, EncodageDBF As String)
        'Réinitialisation des Variables DBF'
        ReDim NomVarDbf(1), LongueurVarDbf(1), TypeVarDbf(1)
        ' Enregistrement des codepages
        Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
        Dim BinaryReaderDbf As System.IO.BinaryReader
        ' 1 charge les tables attributaires
        Dim OpenFileDbf As System.IO.FileStream = New System.IO.FileStream(FichierDbf, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        ' The header is read one byte per character, so that its fixed offsets hold whatever the
        ' encoding; field names and values are decoded with EncodageDBF.
        BinaryReaderDbf = New System.IO.BinaryReader(OpenFileDbf, Encoding.GetEncoding(28591))
        Try
            ' The dBASE header holds the record count as a little-endian Int32 at byte 4 and the
            ' header length as an Int16 at byte 8; field descriptors start at byte 32.
            BinaryReaderDbf.BaseStream.Seek(4, System.IO.SeekOrigin.Begin)
            NombreEnregistrementsDBF = BinaryReaderDbf.ReadInt32()

            BinaryReaderDbf.BaseStream.Seek(8, System.IO.SeekOrigin.Begin)
            Dim LongueurHeader As Long = BinaryReaderDbf.ReadInt16()

            BinaryReaderDbf.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
            ReDim HeaderDBF(LongueurHeader)
            ' HeaderDBF receives the first LongueurHeader bytes as they are, descriptors and
            ' terminator included.
            HeaderDBF = BinaryReaderDbf.ReadBytes(LongueurHeader)

            BinaryReaderDbf.BaseStream.Seek(32, System.IO.SeekOrigin.Begin)

            Dim ChaineVars As String
            Dim NomVarsDBF As String
            Dim ChaineVarsTester As String

            NombreDeVariablesDbf = 0

            ' Each descriptor is 32 bytes, read as 16 chars, one length byte and 15 chars, which
            ' keeps the reader aligned. The body runs at least once. The loop stops when the next
            ' byte is 0x0D: PeekChar gives 13, which the string compares as "13". For example, a
            ' 97-byte header is 32 + 2×32 + 1, so it holds two fields.
            Do
                ChaineVars = New String(BinaryReaderDbf.ReadChars(16))
                NombreDeVariablesDbf = NombreDeVariablesDbf + 1

                ReDim Preserve NomVarDbf(NombreDeVariablesDbf), TypeVarDbf(NombreDeVariablesDbf), LongueurVarDbf(NombreDeVariablesDbf)
                ' The name is the descriptor's first 11 bytes, turned back into bytes and decoded
                ' with the given encoding. The type is byte 12, and the length byte sits at offset
                ' 16.
                NomVarsDBF = DecoderDBF(UCase(EncodageDBF), Encoding.GetEncoding(28591).GetBytes(Mid(ChaineVars, 1, 11)))
                NomVarsDBF=NettoyerNomVarDBF(NomVarsDBF)
                NomVarDbf(NombreDeVariablesDbf) = NomVarsDBF
                TypeVarDbf(NombreDeVariablesDbf) = Mid(ChaineVars, 12, 1)
                Dim OctetLongueur() As Byte = BinaryReaderDbf.ReadBytes(1)
                ' The length is read as an unsigned byte, so a field is 0 to 255 bytes long.
                LongueurVarDbf(NombreDeVariablesDbf) = OctetLongueur(0)
                ChaineVars = New String(BinaryReaderDbf.ReadChars(15))
                ChaineVarsTester = BinaryReaderDbf.PeekChar
            Loop Until ChaineVarsTester = "13"
            ' Consumes the 0x0D terminator and the byte after it; records are then read from this
            ' stream position, not from LongueurHeader.
            BinaryReaderDbf.ReadChars(2)

            ' Le nombre d'enregistrements ne peut dépasser ce que contient le fichier
            Dim LongueurEnregistrement As Long = 1
            For j As Long = 1 To NombreDeVariablesDbf
                LongueurEnregistrement = LongueurEnregistrement + LongueurVarDbf(j)
            Next
            Dim OctetsDonnees As Long = BinaryReaderDbf.BaseStream.Length - LongueurHeader
            If OctetsDonnees < 0 Then OctetsDonnees = 0
            ' Example: with a 97-byte header and fields of 10 and 4 bytes, a record is 15 bytes
            ' including the leading flag byte. A 400-byte file holds 303 data bytes, so 20 records
            ' at most, and a header count of 25 is cut to 20. A negative count becomes 0, which
            ' leaves only the name row.
            Dim MaxEnregistrements As Long = OctetsDonnees \ LongueurEnregistrement
            If NombreEnregistrementsDBF < 0 Then NombreEnregistrementsDBF = 0
            If NombreEnregistrementsDBF > MaxEnregistrements Then NombreEnregistrementsDBF = MaxEnregistrements

            ' TabDbf is indexed (field, record) from 1, and row 0 repeats the field names as
            ' column titles.
            ReDim TabDbf(NombreDeVariablesDbf, NombreEnregistrementsDBF)
            For j As Long = 1 To NombreDeVariablesDbf
                TabDbf(j, 0) = NomVarDbf(j)
            Next


            For i As Long = 1 To NombreEnregistrementsDBF

                For k As Long = 1 To NombreDeVariablesDbf

                    Dim ValeurAsByte() As Byte = BinaryReaderDbf.ReadBytes((LongueurVarDbf(k)))
                    Dim ValeurAsString As String = ""
                    ' EncodageDBF is a ByVal parameter that hides the module field, so
                    ' upper-casing it here changes only the local copy.
                    EncodageDBF=UCase(EncodageDBF)
                    ValeurAsString = DecoderDBF(EncodageDBF, ValeurAsByte)
                    ' Values are trimmed on both sides and stripped of NULs; numbers and dates
                    ' stay as text.
                    ValeurAsString = LTrim(ValeurAsString)
                    ValeurAsString = RTrim(ValeurAsString)
                    ValeurAsString=Replace(ValeurAsString,Chr(0),"")
                    TabDbf(k, i) = ValeurAsString

                Next
                ' Skips one byte after each record's fields, so each pass advances one full record
                ' length.
                BinaryReaderDbf.ReadChars(1)

            Next
        Finally
            BinaryReaderDbf.Close()
        End Try

        ' The list is filled only on the first read made while Form3 is shown. DejaLuDBF must be
        ' reset before it can be refreshed. Empty names are stored back as "X".
        If DejaLuDBF = False Then
            If Form3.Visible = True Then
                Form3.ListBox1.Items.Clear()
                Form3.ListBox1.Items.Add(RechercheResource("T0065"))
                For k As Long = 1 To NombreDeVariablesDbf
                   ' The blank name is replaced in NomVarDbf itself, while TabDbf row 0 keeps the
                   ' empty name.
                   if NomVarDbf(k)="" then NomVarDbf(k) = "X"
                   Form3.ListBox1.Items.Add(NomVarDbf(k))
                Next
                DejaLuDBF = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets EncodageDBF to the .cpg file's whole text with CR LF pairs removed, upper-cased. The
    ''' name is then checked by building a reader with Encoding.GetEncoding on the same file. An
    ''' unknown name or a failure to open falls back to the default's BodyName.
    ''' </summary>
    Public sub LireCPG (NomFichierCpg As String, byRef EncodageDBF As String)


        EncodageDBF = ""
        If File.Exists(NomFichierCpg) = True Then
            Try
                Dim sr2 As Object = New StreamReader(NomFichierCpg, System.Text.Encoding.Default)
                Dim t As String
                t = sr2.ReadToEnd
                t = Replace(t, vbcrlf, "")
                EncodageDBF = t
                ' Pour renommer en UCASE
                EncodageDBF=UCase(EncodageDBF)
               sr2.Close()
               sr2.Dispose() 
            
            Catch
            
            End Try
        End If
        ' Reached with an empty name when the file is missing, unreadable or blank, since read
        ' errors are swallowed above.
        If EncodageDBF = "" then 
            EncodageDBF = System.Text.Encoding.Default.BodyName
        End If
        Try
            ' GetEncoding throws for an unknown name before the reader is built; only the
            ' exception matters, and the reader is closed unread.
            Dim sr As Object = New StreamReader(NomFichierCpg, Encoding.GetEncoding(EncodageDBF))

            sr.Close()
            sr.Dispose()
        Catch ex As Exception

            EncodageDBF = System.Text.Encoding.Default.BodyName         
        End Try
    End Sub
    ''' <summary>
    ''' Opens the file read-only and returns the stream and reader through ByRef; the caller owns
    ''' both and closes them with FermerStreamsSHX.
    ''' </summary>
    Public Sub OuvrirStreamSHX(FichierSHX As String, ByRef FileStreamSHX As System.IO.FileStream, ByRef BinaryReaderSHX As System.IO.BinaryReader)

        FileStreamSHX = File.Open(FichierSHX, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        BinaryReaderSHX = New BinaryReader(FileStreamSHX)
    End Sub
    Public Sub FermerStreamsSHX(FileStreamSHX As System.IO.FileStream, BinaryReaderSHX As System.IO.BinaryReader)

        ' Closing the reader already closes the stream it wraps, so the second Close has no
        ' further effect.
        BinaryReaderSHX.Close()
        FileStreamSHX.Close()
    End Sub
    ''' <summary>
    ''' Same pattern as the .shx opener; the pair is closed with FermerStreamsSHP.
    ''' </summary>
    Public Sub OuvrirStreamSHP(FichierSHP As String, ByRef FileStreamSHP As System.IO.FileStream, ByRef BinaryReaderSHP As System.IO.BinaryReader)

        FileStreamSHP = File.Open(FichierSHP, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        BinaryReaderSHP = New BinaryReader(FileStreamSHP)
    End Sub
    Public Sub FermerStreamsSHP(FileStreamSHP As System.IO.FileStream, BinaryReaderSHP As System.IO.BinaryReader)

        BinaryReaderSHP.Close()
        FileStreamSHP.Close()
    End Sub
    ''' <summary>
    ''' Left-pads a hex byte string to two characters: "" gives "00" and "A" gives "0A"; longer
    ''' strings come back unchanged.
    ''' </summary>
    Public Function CompleterHexa(Byte1 As String) As String

        Select Case Len(Byte1)
            Case 0
                Byte1 = "00"
            Case 1
                Byte1 = "0" & Byte1
        End Select
        Return Byte1

    End Function
    ''' <summary>
    ''' Shapefile header lengths are big-endian, so reversing before BitConverter gives the value on
    ''' a little-endian host. Bytes 00 00 00 32 become 32 00 00 00, read as 50. The caller's array
    ''' is reversed in place.
    ''' </summary>
    Private Function BigEndian32(ByVal ChaineBytes() As Byte) As Long

        Array.Reverse(ChaineBytes)
        Return BitConverter.ToInt32(ChaineBytes, 0)

    End Function
    Public Sub InitialiserSHX_SHP(FichierSHP As String, ByRef FileStreamSHP As System.IO.FileStream, FichierSHX As String, ByRef FileStreamSHX As System.IO.FileStream, ByRef BinaryReaderSHX As System.IO.BinaryReader, ByRef BinaryReaderSHP As System.IO.BinaryReader, ByRef ShapeType As Long, ByRef LongueurFichierSHP As Long)

        OuvrirStreamSHX(FichierSHX, FileStreamSHX, BinaryReaderSHX)
        ' The .shx header is 100 bytes, so skipping it puts the reader on the first 8-byte index
        ' entry.
        BinaryReaderSHX.ReadBytes(100)
        OuvrirStreamSHP(FichierSHP, FileStreamSHP, BinaryReaderSHP)
        BinaryReaderSHP.ReadBytes(24)
        ' The length at byte 24 counts 16-bit words, so doubling gives bytes: 50 words is a
        ' 100-byte file holding only the header.
        LongueurFichierSHP = BigEndian32(BinaryReaderSHP.ReadBytes(4))
        LongueurFichierSHP = LongueurFichierSHP * 2
        ' Version and shape type are little-endian, unlike the length; the version is read only to
        ' advance the reader.
        Dim VersionSHP As Long = BinaryReaderSHP.ReadInt32
        ShapeType = BinaryReaderSHP.ReadInt32
        ' Skips the bounding box so the reader ends at byte 100 (24+4+4+4+64), on the first
        ' record.
        BinaryReaderSHP.ReadBytes(64)

    End Sub
    ' Encodage / Decodage
    Public Function ChaineEncoding(ChaineAEncoder As String, Encoding As String) As String
        Try
            Dim TabDbs() As Byte = Text.Encoding.Default.GetBytes(ChaineAEncoder)
            Select Case Encoding
                Case "DEFAULT", "Default", "default"
                    Return ChaineAEncoder
                Case "ASCII", "Ascii", "ascii"
                    Return Text.Encoding.ASCII.GetString(TabDbs)
                Case "BIGENDIANUNICODE", "BigEndianUnicode", "bigendianunicode"
                    Return Text.Encoding.BigEndianUnicode.GetString(TabDbs)
                Case "UNICODE", "Unicode", "unicode"
                    Return Text.Encoding.Unicode.GetString(TabDbs)
                Case "UTF32", "UTF-32", "utf32", "utf-32"
                    Return Text.Encoding.UTF32.GetString(TabDbs)
                Case "UTF7", "UTF-7", "utf7", "utf-7"
                    Return Text.Encoding.UTF8.GetString(TabDbs)
                Case "UTF8", "UTF-8", "utf8", "utf-8"
                    Return Text.Encoding.UTF8.GetString(TabDbs)

                Case Else ' <default>, Big5, EUCJP, EUCKR, GB18030, GB2312, GBK, IBM705, IBM866, IBM866, ISO-2022-JP, ISO-2022-KR, ISO-8859-13, ISO-8859-15, ISO-8859-2, ISO_8859-2, ISO-8859-3, ISO_8859-3, ISO-8859-4, ISO_8859-4, ISO-8859-5, ISO_8859-5, ISO-8859-6, ISO_8859-6, ISO-8859-7, ISO_8859-7, ISO-8859-8, ISO_8859-8, ISO-8859-8-I, ISO-8859-9, ISO_8859-9, Iso-8859-9, koi8-r, Shift_JIS, windows-1250, windows-1251, windows-1252, windows-1253, windows-1254, windows-1255, windows-1256, windows-1257, windows-1258, x-mac-cyrillic, x-mac-cyrillic, x-Europa
                    Return Text.Encoding.GetEncoding(Encoding).GetString(TabDbs)
            End Select

        Catch ex As Exception
            Return ChaineAEncoder
        End Try

    End Function
End Module
