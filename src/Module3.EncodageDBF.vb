Partial Module Module3
    ''' <summary>
    ''' Decodes one field's bytes with the code page named by Encodage, and stores that code page's
    ''' name in ShapeLecture.EncodageDBF. Every matched case stores a name that GetEncoding accepts.
    ''' A later call with an unrecognized Encodage therefore decodes with whatever the last matched
    ''' call chose. The result is always the String from GetString, returned as Object. Passing
    ''' Nothing for octets makes GetString throw ArgumentNullException, and an empty array gives an
    ''' empty string.
    ''' </summary>
    Public Function DecoderDBF(Encodage As String, octets As Byte()) As Object
        ' This must run before any GetEncoding call below. On .NET only UTF-8, UTF-16, UTF-32,
        ' ASCII and Latin-1 are built in. The DOS, Windows, Mac, EBCDIC and East Asian code pages
        ' come from CodePagesEncodingProvider, and without it GetEncoding throws for those names.
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
        ' Each case lists the code page number, its .NET name and its display name, all in upper
        ' case. Matching is exact under the default binary Option Compare, so lower case or
        ' surrounding spaces miss every label and fall to Case Else. When a label appears in two
        ' cases, only the first of them can ever match it. VB compares a Nothing string as equal
        ' to "", so Encodage = Nothing takes the default case.
        Select Case Encodage
            ' Nothing and the empty string land here, as do "DEFAULT" and "00000".
            Case "DEFAULT", "", "00000"
                ' BodyName is stored rather than "DEFAULT" so that Case Else can pass the stored
                ' value straight to GetEncoding. On .NET, Encoding.Default is UTF-8, so this
                ' stores "utf-8". GetEncoding matches names without regard to case, so the
                ' lower-case form still resolves.
                ShapeLecture.EncodageDBF = System.Text.Encoding.Default.BodyName
                ' The String from GetString comes back typed as Object, so a caller must convert
                ' it before using string members under Option Strict On. The UTF-8 decoder that
                ' Encoding.Default gives on .NET does not throw on malformed bytes. It puts the
                ' replacement character U+FFFD in their place. A leading UTF-8 byte order mark is
                ' not stripped by GetString and stays in the text as U+FEFF.
                Return (System.Text.Encoding.Default.GetString(octets))
            ' Only the exact upper-case word matches here. "ascii", "Ascii" or "ASCII " fall to
            ' Case Else and decode with whatever EncodageDBF already holds.
            Case "ASCII"
                ' In this case and every one below, the name is stored before GetEncoding runs. If
                ' GetEncoding throws for that name, the name stays stored. Every later call that
                ' falls to Case Else then throws the same way until a recognized name replaces it.
                ShapeLecture.EncodageDBF = "ASCII"
                ' GetEncoding looks the name up again on every call. GetString decodes the whole
                ' array in one pass, so no decoder state carries over from an earlier field. The
                ' ASCII decoder does not throw on a byte of 0x80 or above. It outputs a question
                ' mark instead, so a field holding the byte 0xE9 comes back with "?" in that
                ' place, and the byte cannot be recovered from the text.
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' This label is not a code page number, .NET name or display name, unlike the labels
            ' in the cases from 37 onward. It is reached only by this exact spelling.
            Case "BIGENDIANUNICODE"
                ' "UNICODEFFFE" is the .NET name for big-endian UTF-16, and the 1201 case stores
                ' the same text. A caller that reads EncodageDBF therefore cannot tell which of
                ' the two labels was passed. For example, the bytes 00 41 decode here to "A",
                ' while the UNICODE case below reads the same two bytes as U+4100.
                ShapeLecture.EncodageDBF = "UNICODEFFFE"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "UNICODE"
                ' GetEncoding resolves "UNICODE" and "UTF-16" to the same little-endian decoder,
                ' yet this case stores "UNICODE" and the 1200 case stores "UTF-16". Code that
                ' compares EncodageDBF as text therefore sees two values for one decoding. The
                ' bytes 41 00 give "A" here.
                ShapeLecture.EncodageDBF = "UNICODE"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' Labels from here on are compared as text, not as numbers. "0037", "37 " or "037"
            ' match nothing and fall to Case Else.
            Case "37", "IBM037", "IBM EBCDIC (US-CANADA)"
                ' Each case from here to the end stores one fixed name, whichever of its labels
                ' matched. "37", "IBM037" and the display name all leave "IBM037" in EncodageDBF.
                ' EBCDIC pages like this one are single-byte, so every input byte gives one
                ' character. A 10-byte field decodes to a 10-character string, trailing fill bytes
                ' included.
                ShapeLecture.EncodageDBF = "IBM037"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "437", "IBM437", "OEM UNITED STATES"
                ShapeLecture.EncodageDBF = "IBM437"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "500", "IBM500", "IBM EBCDIC (INTERNATIONAL)"
                ShapeLecture.EncodageDBF = "IBM500"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' Several Arabic pages follow: 708, 720, 864, 1256, 10004, 20420 and 28596. Each
            ' display-name label carries its own parenthesised qualifier, so a bare "ARABIC"
            ' matches none of them and falls to Case Else.
            Case "708", "ASMO-708", "ARABIC (ASMO 708)"
                ShapeLecture.EncodageDBF = "ASMO-708"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "720", "DOS-720", "ARABIC (DOS)"
                ' This case and the 862 case store names with a "DOS-" prefix, while their
                ' neighbours store "IBM" names. The stored name cannot be built from the number by
                ' a single rule.
                ShapeLecture.EncodageDBF = "DOS-720"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "737", "IBM737", "GREEK (DOS)"
                ShapeLecture.EncodageDBF = "IBM737"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "775", "IBM775", "BALTIC (DOS)"
                ShapeLecture.EncodageDBF = "IBM775"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "850", "IBM850", "WESTERN EUROPEAN (DOS)"
                ShapeLecture.EncodageDBF = "IBM850"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "852", "IBM852", "CENTRAL EUROPEAN (DOS)"
                ShapeLecture.EncodageDBF = "IBM852"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' The display label here is "OEM CYRILLIC". Every other Cyrillic label also carries a
            ' qualifier: DOS, WINDOWS, MAC, KOI8-R, KOI8-U, ISO, or the two EBCDIC forms. A bare
            ' "CYRILLIC" reaches no case.
            Case "855", "IBM855", "OEM CYRILLIC"
                ShapeLecture.EncodageDBF = "IBM855"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "857", "IBM857", "TURKISH (DOS)"
                ShapeLecture.EncodageDBF = "IBM857"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "858", "IBM00858", "OEM MULTILINGUAL LATIN I"
                ' The number label "858" leads to the stored name "IBM00858", padded to five
                ' digits. The 1047 and 1140 to 1149 cases pad the same way, so putting "IBM" in
                ' front of the label number does not give the stored text for these pages.
                ShapeLecture.EncodageDBF = "IBM00858"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "860", "IBM860", "PORTUGUESE (DOS)"
                ShapeLecture.EncodageDBF = "IBM860"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "861", "IBM861", "ICELANDIC (DOS)"
                ShapeLecture.EncodageDBF = "IBM861"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "862", "DOS-862", "HEBREW (DOS)"
                ShapeLecture.EncodageDBF = "DOS-862"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "863", "IBM863", "FRENCH CANADIAN (DOS)"
                ShapeLecture.EncodageDBF = "IBM863"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "864", "IBM864", "ARABIC (864)"
                ShapeLecture.EncodageDBF = "IBM864"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "865", "IBM865", "NORDIC (DOS)"
                ShapeLecture.EncodageDBF = "IBM865"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "866", "CP866", "CYRILLIC (DOS)"
                ' This case stores a name with a "CP" prefix, a third naming style after the "IBM"
                ' and "DOS-" forms above. The 875 and 21025 cases use the same style.
                ShapeLecture.EncodageDBF = "CP866"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "869", "IBM869", "GREEK, MODERN (DOS)"
                ShapeLecture.EncodageDBF = "IBM869"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "870", "IBM870", "IBM EBCDIC (MULTILINGUAL LATIN-2)"
                ShapeLecture.EncodageDBF = "IBM870"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "874", "WINDOWS-874", "THAI (WINDOWS)"
                ShapeLecture.EncodageDBF = "WINDOWS-874"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "875", "CP875", "IBM EBCDIC (GREEK MODERN)"
                ShapeLecture.EncodageDBF = "CP875"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' Shift_JIS is multi-byte: a character takes one or two bytes, so the string can be
            ' shorter than the array. A 4-byte field holding two double-byte characters yields 2
            ' characters. If the field's length cuts a double-byte character in half, the lone
            ' lead byte at the end goes through the decoder fallback instead of throwing. The text
            ' then ends in a replacement character.
            Case "932", "SHIFT_JIS", "JAPANESE (SHIFT-JIS)"
                ShapeLecture.EncodageDBF = "SHIFT_JIS"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "936", "GB2312", "CHINESE SIMPLIFIED (GB2312)"
                ShapeLecture.EncodageDBF = "GB2312"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' The display label here is the bare word "KOREAN", so exactly that input selects this
            ' page. "KOREAN (JOHAB)", "KOREAN (MAC)", "KOREAN (ISO)", "KOREAN (EUC)" and "KOREAN
            ' WANSUNG" each reach their own case instead.
            Case "949", "KS_C_5601-1987", "KOREAN"
                ShapeLecture.EncodageDBF = "KS_C_5601-1987"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "950", "BIG5", "CHINESE TRADITIONAL (BIG5)"
                ShapeLecture.EncodageDBF = "BIG5"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1026", "IBM1026", "IBM EBCDIC (TURKISH LATIN-5)"
                ShapeLecture.EncodageDBF = "IBM1026"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' Neither "LATIN-1" nor "LATIN1" is a label anywhere, so both fall to Case Else. "IBM
            ' LATIN-1" matches here and selects this EBCDIC page, not ISO-8859-1, which is reached
            ' only through the 28591 case.
            Case "1047", "IBM01047", "IBM LATIN-1"
                ShapeLecture.EncodageDBF = "IBM01047"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' The display names pair each page from 1140 to 1149 with an EBCDIC page elsewhere in
            ' this Select, the same name without "-EURO". Examples are US-CANADA with 37 and
            ' GERMANY with 20273. The suffix in the input decides which of the two is chosen.
            Case "1140", "IBM01140", "IBM EBCDIC (US-CANADA-EURO)"
                ShapeLecture.EncodageDBF = "IBM01140"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1141", "IBM01141", "IBM EBCDIC (GERMANY-EURO)"
                ShapeLecture.EncodageDBF = "IBM01141"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1142", "IBM01142", "IBM EBCDIC (DENMARK-NORWAY-EURO)"
                ShapeLecture.EncodageDBF = "IBM01142"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1143", "IBM01143", "IBM EBCDIC (FINLAND-SWEDEN-EURO)"
                ShapeLecture.EncodageDBF = "IBM01143"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1144", "IBM01144", "IBM EBCDIC (ITALY-EURO)"
                ShapeLecture.EncodageDBF = "IBM01144"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1145", "IBM01145", "IBM EBCDIC (SPAIN-EURO)"
                ShapeLecture.EncodageDBF = "IBM01145"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1146", "IBM01146", "IBM EBCDIC (UK-EURO)"
                ShapeLecture.EncodageDBF = "IBM01146"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1147", "IBM01147", "IBM EBCDIC (FRANCE-EURO)"
                ShapeLecture.EncodageDBF = "IBM01147"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1148", "IBM01148", "IBM EBCDIC (INTERNATIONAL-EURO)"
                ShapeLecture.EncodageDBF = "IBM01148"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1149", "IBM01149", "IBM EBCDIC (ICELANDIC-EURO)"
                ShapeLecture.EncodageDBF = "IBM01149"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' "UTF-16" decodes two bytes per character in little-endian order. The big-endian byte
            ' order is code page 1201, the next case.
            Case "1200", "UTF-16", "UTF16"
                ' An odd-length array leaves a last byte that cannot form a UTF-16 unit, and that
                ' byte decodes to U+FFFD. For example, 41 00 42 00 43 gives "AB" followed by one
                ' replacement character. A leading FF FE byte order mark is not removed and comes
                ' back as U+FEFF at the start of the text.
                ShapeLecture.EncodageDBF = "UTF-16"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1201", "UNICODEFFFE", "UNICODE (BIG ENDIAN)"
                ' Three routes store this name: "1201", its .NET name, and its display name. The
                ' BIGENDIANUNICODE case above stores it as well. Bytes are read high byte first,
                ' so 00 42 decodes to "B".
                ShapeLecture.EncodageDBF = "UNICODEFFFE"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1250", "WINDOWS-1250", "CENTRAL EUROPEAN (WINDOWS)"
                ShapeLecture.EncodageDBF = "WINDOWS-1250"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1251", "WINDOWS-1251", "CYRILLIC (WINDOWS)"
                ShapeLecture.EncodageDBF = "WINDOWS-1251"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' The CP1252 and CP-1252 spellings are accepted only for the Windows 1252 to 1258
            ' pages. Every other code page matches only its number, its .NET name or its display
            ' name.
            Case "1252", "WINDOWS-1252", "WESTERN EUROPEAN (WINDOWS)", "CP1252", "CP-1252"
                ' The CP spellings store the same name as "1252". After a call with "CP-1252", a
                ' call with "cp-1252" in lower case matches no label. It falls to Case Else and
                ' still decodes as WINDOWS-1252, but only because of the preceding call.
                ShapeLecture.EncodageDBF = "WINDOWS-1252"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1253", "WINDOWS-1253", "GREEK (WINDOWS)", "CP1253", "CP-1253"
                ShapeLecture.EncodageDBF = "WINDOWS-1253"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1254", "WINDOWS-1254", "TURKISH (WINDOWS)", "CP1254", "CP-1254"
                ShapeLecture.EncodageDBF = "WINDOWS-1254"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1255", "WINDOWS-1255", "HEBREW (WINDOWS)", "CP1255", "CP-1255"
                ShapeLecture.EncodageDBF = "WINDOWS-1255"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1256", "WINDOWS-1256", "ARABIC (WINDOWS)", "CP1256", "CP-1256"
                ShapeLecture.EncodageDBF = "WINDOWS-1256"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1257", "WINDOWS-1257", "BALTIC (WINDOWS)", "CP1257", "CP-1257"
                ShapeLecture.EncodageDBF = "WINDOWS-1257"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "1258", "WINDOWS-1258", "VIETNAMESE (WINDOWS)", "CP1258", "CP-1258"
                ShapeLecture.EncodageDBF = "WINDOWS-1258"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' Johab is a double-byte Korean encoding. As with the other multi-byte pages, the
            ' character count is not fixed by the byte count, so callers must not assume one
            ' character per byte here.
            Case "1361", "JOHAB", "KOREAN (JOHAB)"
                ShapeLecture.EncodageDBF = "JOHAB"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' The Mac pages run from here to 10082. This Western one stores the plain "MACINTOSH"
            ' name, and all the others store names with the "X-MAC-" prefix.
            Case "10000", "MACINTOSH", "WESTERN EUROPEAN (MAC)"
                ShapeLecture.EncodageDBF = "MACINTOSH"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' The Japanese, Chinese and Korean Mac pages in this and the next cases are
            ' multi-byte. A field cut in the middle of a character ends in a replacement
            ' character, as with Shift_JIS above.
            Case "10001", "X-MAC-JAPANESE", "JAPANESE (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-JAPANESE"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10002", "X-MAC-CHINESETRAD", "CHINESE TRADITIONAL (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-CHINESETRAD"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10003", "X-MAC-KOREAN", "KOREAN (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-KOREAN"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10004", "X-MAC-ARABIC", "ARABIC (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-ARABIC"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10005", "X-MAC-HEBREW", "HEBREW (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-HEBREW"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10006", "X-MAC-GREEK", "GREEK (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-GREEK"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10007", "X-MAC-CYRILLIC", "CYRILLIC (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-CYRILLIC"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10008", "X-MAC-CHINESESIMP", "CHINESE SIMPLIFIED (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-CHINESESIMP"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10010", "X-MAC-ROMANIAN", "ROMANIAN (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-ROMANIAN"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10017", "X-MAC-UKRAINIAN", "UKRAINIAN (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-UKRAINIAN"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10021", "X-MAC-THAI", "THAI (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-THAI"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10029", "X-MAC-CE", "CENTRAL EUROPEAN (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-CE"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10079", "X-MAC-ICELANDIC", "ICELANDIC (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-ICELANDIC"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10081", "X-MAC-TURKISH", "TURKISH (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-TURKISH"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "10082", "X-MAC-CROATIAN", "CROATIAN (MAC)"
                ShapeLecture.EncodageDBF = "X-MAC-CROATIAN"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' UTF-32 decodes four bytes per character in little-endian order, and 12001 below is
            ' the big-endian form. For example, 8 bytes give 2 characters.
            Case "12000", "UTF-32", "UNICODE (UTF-32)", "UTF32"
                ' A code point above U+FFFF decodes to a surrogate pair, so one 4-byte group can
                ' give 2 chars and the string can be longer than the byte count divided by four.
                ' Trailing bytes that do not fill a whole group of four become a replacement
                ' character instead of throwing.
                ShapeLecture.EncodageDBF = "UTF-32"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "12001", "UTF-32BE", "UNICODE (UTF-32 BIG ENDIAN)"
                ' Bytes are read most significant first here, so 00 00 00 41 decodes to "A". The
                ' same four bytes through the 12000 case give U+41000000, which lies outside
                ' Unicode and becomes a replacement character.
                ShapeLecture.EncodageDBF = "UTF-32BE"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' For 20001 and 20003 to 20005, the stored name is "X-CP" followed by the number. For
            ' 20000 and 20002, it is a descriptive name. In both styles the stored text is a .NET
            ' name that GetEncoding accepts.
            Case "20000", "X-CHINESE-CNS", "CHINESE TRADITIONAL (CNS)"
                ShapeLecture.EncodageDBF = "X-CHINESE-CNS"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20001", "X-CP20001", "TCA TAIWAN"
                ShapeLecture.EncodageDBF = "X-CP20001"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20002", "X-CHINESE-ETEN", "CHINESE TRADITIONAL (ETEN)"
                ShapeLecture.EncodageDBF = "X-CHINESE-ETEN"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20003", "X-CP20003", "IBM5550 TAIWAN"
                ShapeLecture.EncodageDBF = "X-CP20003"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20004", "X-CP20004", "TELETEXT TAIWAN"
                ShapeLecture.EncodageDBF = "X-CP20004"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20005", "X-CP20005", "WANG TAIWAN"
                ShapeLecture.EncodageDBF = "X-CP20005"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' The IA5 pages are 7-bit national variants. German, Swedish and Norwegian each assign
            ' some 7-bit positions differently from US-ASCII, so the same byte can give a
            ' different character depending on which of these four cases was chosen.
            Case "20105", "X-IA5", "WESTERN EUROPEAN (IA5)"
                ShapeLecture.EncodageDBF = "X-IA5"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20106", "X-IA5-GERMAN", "GERMAN (IA5)"
                ShapeLecture.EncodageDBF = "X-IA5-GERMAN"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20107", "X-IA5-SWEDISH", "SWEDISH (IA5)"
                ShapeLecture.EncodageDBF = "X-IA5-SWEDISH"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20108", "X-IA5-NORWEGIAN", "NORWEGIAN (IA5)"
                ShapeLecture.EncodageDBF = "X-IA5-NORWEGIAN"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' This case has no display-name label, so only the number or "US-ASCII" reach it.
            Case "20127", "US-ASCII"
                ' Decoding here matches the ASCII case near the top, but the stored name differs:
                ' "US-ASCII" here and "ASCII" there. String comparisons on EncodageDBF see two
                ' values.
                ShapeLecture.EncodageDBF = "US-ASCII"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' The display labels "T.61" and "ISO-6937" on the next case select the X-CP20261 and
            ' X-CP20269 pages by exact text. Any other spelling, such as "T61", falls to Case
            ' Else.
            Case "20261", "X-CP20261", "T.61"
                ShapeLecture.EncodageDBF = "X-CP20261"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20269", "X-CP20269", "ISO-6937"
                ShapeLecture.EncodageDBF = "X-CP20269"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' The national EBCDIC pages from here to 20905 are single-byte, like the 37 and 500
            ' cases. The display names of 20273 through 20297, and of 20871, pair them with the
            ' euro pages 1141 to 1149, which differ only by the "-EURO" suffix.
            Case "20273", "IBM273", "IBM EBCDIC (GERMANY)"
                ShapeLecture.EncodageDBF = "IBM273"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20277", "IBM277", "IBM EBCDIC (DENMARK-NORWAY)"
                ShapeLecture.EncodageDBF = "IBM277"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20278", "IBM278", "IBM EBCDIC (FINLAND-SWEDEN)"
                ShapeLecture.EncodageDBF = "IBM278"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20280", "IBM280", "IBM EBCDIC (ITALY)"
                ShapeLecture.EncodageDBF = "IBM280"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20284", "IBM284", "IBM EBCDIC (SPAIN)"
                ShapeLecture.EncodageDBF = "IBM284"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20285", "IBM285", "IBM EBCDIC (UK)"
                ShapeLecture.EncodageDBF = "IBM285"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20290", "IBM290", "IBM EBCDIC (JAPANESE KATAKANA)"
                ShapeLecture.EncodageDBF = "IBM290"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20297", "IBM297", "IBM EBCDIC (FRANCE)"
                ShapeLecture.EncodageDBF = "IBM297"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20420", "IBM420", "IBM EBCDIC (ARABIC)"
                ShapeLecture.EncodageDBF = "IBM420"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20423", "IBM423", "IBM EBCDIC (GREEK)"
                ShapeLecture.EncodageDBF = "IBM423"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20424", "IBM424", "IBM EBCDIC (HEBREW)"
                ShapeLecture.EncodageDBF = "IBM424"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20833", "X-EBCDIC-KOREANEXTENDED", "IBM EBCDIC (KOREAN EXTENDED)"
                ShapeLecture.EncodageDBF = "X-EBCDIC-KOREANEXTENDED"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' Thai appears in three display labels: "THAI (WINDOWS)", "THAI (MAC)" and "IBM EBCDIC
            ' (THAI)". A bare "THAI" matches none of them.
            Case "20838", "IBM-THAI", "IBM EBCDIC (THAI)"
                ShapeLecture.EncodageDBF = "IBM-THAI"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20866", "KOI8-R", "CYRILLIC (KOI8-R)"
                ShapeLecture.EncodageDBF = "KOI8-R"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20871", "IBM871", "IBM EBCDIC (ICELANDIC)"
                ShapeLecture.EncodageDBF = "IBM871"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20880", "IBM880", "IBM EBCDIC (CYRILLIC RUSSIAN)"
                ShapeLecture.EncodageDBF = "IBM880"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20905", "IBM905", "IBM EBCDIC (TURKISH)"
                ShapeLecture.EncodageDBF = "IBM905"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' Like the 20127 case, this one has only the number and the .NET name as labels. A
            ' display-name spelling does not reach it and falls to Case Else.
            Case "20924", "IBM00924"
                ShapeLecture.EncodageDBF = "IBM00924"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' "EUC-JP" is also listed under 51932. Since this case comes first, the name "EUC-JP"
            ' always lands here. Both cases store "EUC-JP", so the stored name is the same either
            ' way.
            Case "20932", "EUC-JP", "JAPANESE (JIS 0208-1990 AND 0212-1990)"
                ' EUC-JP uses from one to three bytes per character, so a field's character count
                ' can be well below its byte count. This case and the 51932 case store the same
                ' name, so either label gives the same decoding afterwards.
                ShapeLecture.EncodageDBF = "EUC-JP"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20936", "X-CP20936", "CHINESE SIMPLIFIED (GB2312-80)"
                ShapeLecture.EncodageDBF = "X-CP20936"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "20949", "X-CP20949", "KOREAN WANSUNG"
                ShapeLecture.EncodageDBF = "X-CP20949"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "21025", "CP1025", "IBM EBCDIC (CYRILLIC SERBIAN-BULGARIAN)"
                ShapeLecture.EncodageDBF = "CP1025"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "21866", "KOI8-U", "CYRILLIC (KOI8-U)"
                ShapeLecture.EncodageDBF = "KOI8-U"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' ISO-8859-1 maps each byte to the code point of the same value. The byte 0xE9 decodes
            ' to U+00E9 and a 10-byte field always gives 10 characters. No byte value produces a
            ' replacement character, unlike the ASCII case.
            Case "28591", "ISO-8859-1", "WESTERN EUROPEAN (ISO)"
                ShapeLecture.EncodageDBF = "ISO-8859-1"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "28592", "ISO-8859-2", "CENTRAL EUROPEAN (ISO)"
                ShapeLecture.EncodageDBF = "ISO-8859-2"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "28593", "ISO-8859-3", "LATIN 3 (ISO)"
                ShapeLecture.EncodageDBF = "ISO-8859-3"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "28594", "ISO-8859-4", "BALTIC (ISO)"
                ShapeLecture.EncodageDBF = "ISO-8859-4"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "28595", "ISO-8859-5", "CYRILLIC (ISO)"
                ShapeLecture.EncodageDBF = "ISO-8859-5"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "28596", "ISO-8859-6", "ARABIC (ISO)"
                ShapeLecture.EncodageDBF = "ISO-8859-6"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "28597", "ISO-8859-7", "GREEK (ISO)"
                ShapeLecture.EncodageDBF = "ISO-8859-7"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' This visual Hebrew case and the logical one at 38598 store different names.
            ' GetString returns characters in the order of the bytes either way and does not
            ' reorder them for display.
            Case "28598", "ISO-8859-8", "HEBREW (ISO-VISUAL)"
                ShapeLecture.EncodageDBF = "ISO-8859-8"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "28599", "ISO-8859-9", "TURKISH (ISO)"
                ShapeLecture.EncodageDBF = "ISO-8859-9"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' The display labels of the ISO cases are not uniform. 8859-3 is "LATIN 3 (ISO)",
            ' 8859-13 is "ESTONIAN (ISO)" and 8859-15 is "LATIN 9 (ISO)", so a caller passing
            ' display names must use these exact forms.
            Case "28603", "ISO-8859-13", "ESTONIAN (ISO)"
                ShapeLecture.EncodageDBF = "ISO-8859-13"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "28605", "ISO-8859-15", "LATIN 9 (ISO)"
                ShapeLecture.EncodageDBF = "ISO-8859-15"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "29001", "X-EUROPA", "EUROPA"
                ShapeLecture.EncodageDBF = "X-EUROPA"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "38598", "ISO-8859-8-I", "HEBREW (ISO-LOGICAL)"
                ShapeLecture.EncodageDBF = "ISO-8859-8-I"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' "ISO-2022-JP" is also listed under 50222. Because this case comes first, that name
            ' always matches here.
            Case "50220", "ISO-2022-JP", "JAPANESE (JIS)"
                ' ISO-2022-JP is stateful: escape sequences inside the bytes switch between
                ' character sets. Each GetString call starts in the initial state, so a field
                ' whose bytes rely on an escape sequence from an earlier field decodes as if that
                ' switch never happened.
                ShapeLecture.EncodageDBF = "ISO-2022-JP"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "50221", "CSISO2022JP", "JAPANESE (JIS-ALLOW 1 BYTE KANA)"
                ' The stored name "CSISO2022JP" differs from the "ISO-2022-JP" stored by the 50220
                ' and 50222 cases, so this is the only one of the three Japanese JIS cases with
                ' its own stored text.
                ShapeLecture.EncodageDBF = "CSISO2022JP"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' This case is reached only by "50222" or its display name, since the 50220 case takes
            ' "ISO-2022-JP" first. It stores the same name as the 50220 case.
            Case "50222", "ISO-2022-JP", "JAPANESE (JIS-ALLOW 1 BYTE KANA - SO/SI)"
                ShapeLecture.EncodageDBF = "ISO-2022-JP"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' ISO-2022-KR is also stateful and switches sets with shift bytes, so each field is
            ' decoded from the initial state, as in the 50220 case.
            Case "50225", "ISO-2022-KR", "KOREAN (ISO)"
                ShapeLecture.EncodageDBF = "ISO-2022-KR"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "50227", "X-CP50227", "CHINESE SIMPLIFIED (ISO-2022)"
                ShapeLecture.EncodageDBF = "X-CP50227"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' "EUC-JP" never reaches this case, because the 20932 case matches it first. Only
            ' "51932" and "JAPANESE (EUC)" arrive here.
            Case "51932", "EUC-JP", "JAPANESE (EUC)"
                ShapeLecture.EncodageDBF = "EUC-JP"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' EUC-CN and EUC-KR decode with one byte per ASCII character and two bytes per Chinese
            ' or Korean character. A 6-byte field holding three double-byte characters gives a
            ' 3-character string.
            Case "51936", "EUC-CN", "CHINESE SIMPLIFIED (EUC)"
                ShapeLecture.EncodageDBF = "EUC-CN"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "51949", "EUC-KR", "KOREAN (EUC)"
                ShapeLecture.EncodageDBF = "EUC-KR"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' HZ-GB-2312 is a 7-bit form in which "~{" switches into GB2312 mode, "~}" switches
            ' back and "~~" stands for a single tilde. The decoded text can therefore be much
            ' shorter than the array.
            Case "52936", "HZ-GB-2312", "CHINESE SIMPLIFIED (HZ)"
                ShapeLecture.EncodageDBF = "HZ-GB-2312"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' GB18030 uses one, two or four bytes per character, so neither the byte count nor the
            ' count divided by two gives the string length.
            Case "54936", "GB18030", "CHINESE SIMPLIFIED (GB18030)"
                ShapeLecture.EncodageDBF = "GB18030"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' The ten ISCII cases from here to 57011 each store "X-ISCII-" followed by a
            ' two-letter suffix. Their display labels all begin with "ISCII" and a script name.
            Case "57002", "X-ISCII-DE", "ISCII DEVANAGARI"
                ShapeLecture.EncodageDBF = "X-ISCII-DE"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "57003", "X-ISCII-BE", "ISCII BENGALI"
                ShapeLecture.EncodageDBF = "X-ISCII-BE"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "57004", "X-ISCII-TA", "ISCII TAMIL"
                ShapeLecture.EncodageDBF = "X-ISCII-TA"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "57005", "X-ISCII-TE", "ISCII TELUGU"
                ShapeLecture.EncodageDBF = "X-ISCII-TE"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "57006", "X-ISCII-AS", "ISCII ASSAMESE"
                ShapeLecture.EncodageDBF = "X-ISCII-AS"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "57007", "X-ISCII-OR", "ISCII ORIYA"
                ShapeLecture.EncodageDBF = "X-ISCII-OR"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "57008", "X-ISCII-KA", "ISCII KANNADA"
                ShapeLecture.EncodageDBF = "X-ISCII-KA"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "57009", "X-ISCII-MA", "ISCII MALAYALAM"
                ShapeLecture.EncodageDBF = "X-ISCII-MA"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "57010", "X-ISCII-GU", "ISCII GUJARATI"
                ShapeLecture.EncodageDBF = "X-ISCII-GU"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "57011", "X-ISCII-PA", "ISCII PUNJABI"
                ShapeLecture.EncodageDBF = "X-ISCII-PA"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' Like UTF-8 and UTF-32, this case also accepts the spelling without the hyphen. The
            ' 1200 case does the same with "UTF16".
            Case "65000", "UTF-7", "UNICODE (UTF-7)", "UTF7"
                ShapeLecture.EncodageDBF = "UTF-7"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            Case "65001", "UTF-8", "UNICODE (UTF-8)", "UTF8"
                ' This decodes exactly as the default case does on .NET, but stores "UTF-8" in
                ' upper case, where the default case stores BodyName's lower-case "utf-8". A
                ' case-sensitive comparison on EncodageDBF sees two values. Malformed bytes become
                ' U+FFFD and a leading byte order mark stays as U+FEFF.
                ShapeLecture.EncodageDBF = "UTF-8"
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
            ' With no recognized label, EncodageDBF is left unchanged and reused as it stands. If
            ' it is Nothing or holds a name GetEncoding does not know, GetEncoding throws here
            ' instead of falling back a second time.
            Case Else
                ' A trace shows the order dependence. A call with "1251" stores "WINDOWS-1251". A
                ' call with "cp1251" then lands here and decodes as Windows-1251. A call with ""
                ' then stores "utf-8". The same "cp1251" input, called after that, now decodes as
                ' UTF-8. The same label therefore gives different text depending on the calls
                ' before it.
                Return (System.Text.Encoding.GetEncoding(ShapeLecture.EncodageDBF).GetString(octets))
        End Select
    End Function
End Module
