Imports System.Text
''' <summary>
''' Holds the byte-to-character tables used to decode device text and the character-to-byte lookups
''' used to encode it. The arrays stay Nothing and the lookups stay empty until
''' BuildCharacterMappings runs.
''' </summary>
Public Module DeviceLanguage

    ''' <summary>
    ''' Each map has 256 entries indexed by the device byte, so any byte value decodes without a
    ''' range check.
    ''' </summary>
    Private caNXTMap() As Char = Nothing
    Private caXRMap() As Char = Nothing
    Private caNXTRussianMap() As Char = Nothing

    ''' <summary>
    ''' Keys are stored upper case, which lets GetXRMap match language names in any case.
    ''' </summary>
    Private oXRMaps As New SortedList(Of String, Char())
    Private oNXTLookup As New SortedList(Of Char, Byte)
    Private oNXTRussianLookup As New SortedList(Of Char, Byte)

    ''' <summary>
    ''' Maps a device ID to a language code. Only "RUS", in any case, selects the Russian tables,
    ''' and devices that are not listed use the standard ones.
    ''' </summary>
    Public oDeviceLanguage As New SortedList(Of String, String)

    ''' <summary>
    ''' An unknown or empty language name falls back to the base map. The shared array itself is
    ''' returned, so writing into it changes decoding for every caller.
    ''' </summary>
    Public Function GetXRMap(Optional ByVal sLang As String = "") As Char()

        ' Return the map for this key or the default
        If oXRMaps.ContainsKey(UCase(sLang)) Then
            Return oXRMaps(UCase(sLang))
        Else
            Return caXRMap
        End If

    End Function

    Public Function GetNXTMap(ByVal DeviceID As String) As Char()

        If oDeviceLanguage.ContainsKey(DeviceID) Then

            Select Case UCase(oDeviceLanguage(DeviceID))
                Case "RUS"
                    Return caNXTRussianMap
                Case Else
                    Return caNXTMap
            End Select

        Else
            Return caNXTMap
        End If

    End Function

    Public Function GetNXTMap() As Char()
        Return caNXTMap
    End Function

    ''' <summary>
    ''' Use this together with GetNXTMap for the same device. Otherwise text is encoded with one
    ''' table and decoded with the other.
    ''' </summary>
    Public Function GetLookup(ByVal DeviceID As String) As SortedList(Of Char, Byte)

        If oDeviceLanguage.ContainsKey(DeviceID) Then

            Select Case UCase(oDeviceLanguage(DeviceID))
                Case "RUS"
                    Return oNXTRussianLookup
                Case Else
                    Return oNXTLookup
            End Select

        Else
            Return oNXTLookup
        End If

    End Function

    ''' <summary>
    ''' Registers a character in both directions. With bRussian False it goes into the standard and
    ''' the Russian tables, and with True only into the Russian ones. For example, Cyrillic А at 65
    ''' replaces Latin A in the Russian decode table only. SortedList.Add throws if the character is
    ''' already present, so each character can be mapped once per lookup. A later call for the same
    ''' byte replaces the array entry without any error.
    ''' </summary>
    Private Sub MapCharacter(ByVal iUnicode As Integer, ByVal bASCII As Byte, Optional ByVal bRussian As Boolean = False)

        If Not bRussian Then

            ' Standard non Russian character
            caNXTMap(bASCII) = ChrW(iUnicode)
            oNXTLookup.Add(ChrW(iUnicode), bASCII)

        End If

        ' Instance of russian character
        caNXTRussianMap(bASCII) = ChrW(iUnicode)
        oNXTRussianLookup.Add(ChrW(iUnicode), bASCII)

    End Sub

    ''' <summary>
    ''' Sets the decode direction only. Adding to the lookups here would make the character encode
    ''' to this byte instead of its usual code. For example, 'E' would go out as 233 rather than 69.
    ''' </summary>
    Private Sub MapCharacterUpOnly(ByVal iUnicode As Integer, ByVal bASCII As Byte, Optional ByVal bRussian As Boolean = False)

        If Not bRussian Then

            ' Standard non Russian character
            caNXTMap(bASCII) = ChrW(iUnicode)

        End If

        ' Instance of russian character
        caNXTRussianMap(bASCII) = ChrW(iUnicode)

    End Sub

    ''' <summary>
    ''' Call this once, before any map or lookup is used. A second call throws because every Add
    ''' hits an existing key. Order matters because later writes to the same byte win. YO is mapped
    ''' to 145 after Ë, so the Russian table decodes 145 as Ё while both Ë and Ё encode to 145.
    ''' </summary>
    Public Sub BuildCharacterMappings()

        ' =====================================================
        ' Map extended characters to device defined ASCII codes
        ' =====================================================

        ' Define a base character maps

        ReDim caNXTMap(0 To 255)
        ReDim caNXTRussianMap(0 To 255)
        ReDim caXRMap(0 To 255)

        ' Control codes show as blanks on NXT devices, but the XR map keeps them as raw
        ' characters. Bytes 8 to 31, except 28, are later given lowercase Cyrillic letters in both
        ' NXT tables.
        For iBuild As Integer = 0 To 31

            caNXTMap(iBuild) = " "
            caNXTRussianMap(iBuild) = " "
            caXRMap(iBuild) = Chr(iBuild)

        Next

        ' Printable ASCII maps to itself in all three tables until later entries replace
        ' individual slots.
        For iBuild As Integer = 32 To 127

            caNXTMap(iBuild) = Chr(iBuild)
            caNXTRussianMap(iBuild) = Chr(iBuild)
            caXRMap(iBuild) = Chr(iBuild)

        Next


        ' Extended Portion
        For iBuild As Integer = 128 To 255

            caNXTMap(iBuild) = " "
            caNXTRussianMap(iBuild) = " "
            caXRMap(iBuild) = " "

        Next

        'EXTENDED CHARACTERS DEFAULTED TO BLANKS
        'PUT IN CHARACTERS THAT ARE SUPPORTED
        'French letter tilda
        caXRMap(125) = "E"
        'square root
        caXRMap(126) = "√"
        'acute accent a
        caXRMap(127) = "á"
        'acute accent e
        caXRMap(128) = "é"
        'acute accent i
        caXRMap(129) = "í"
        'acute accent o
        caXRMap(130) = "ó"
        'acute accent u
        caXRMap(131) = "ú"
        'acute accent y
        caXRMap(132) = "ý"
        'Euro sign
        caXRMap(134) = "€"

        ' =====================================================
        ' Language Maps
        ' =====================================================
        Dim aNewMap() As Char

        ' CZECH-CZ
        aNewMap = New Char(0 To 255) {}
        ' This copy is a snapshot taken after the base XR entries above are set, so later changes
        ' to caXRMap do not reach the language maps. Each language then overrides only its own
        ' slots.
        Array.Copy(caXRMap, aNewMap, caXRMap.Length)
        aNewMap(133) = "č"
        aNewMap(135) = "ě"
        aNewMap(136) = "ř"
        aNewMap(137) = "š"
        aNewMap(138) = "ž"
        aNewMap(139) = "ď"
        oXRMaps.Add("CZECH-CZ", aNewMap)

        ' FRENCH-FR
        aNewMap = New Char(0 To 255) {}
        Array.Copy(caXRMap, aNewMap, caXRMap.Length)
        aNewMap(133) = "º"
        aNewMap(135) = "à"
        aNewMap(136) = "è"
        oXRMaps.Add("FRENCH-FR", aNewMap)

        ' GERMAN-DE
        aNewMap = New Char(0 To 255) {}
        Array.Copy(caXRMap, aNewMap, caXRMap.Length)
        ' German replaces the accented a, e and i at 127 to 129 with umlauts.
        aNewMap(127) = "ä"
        aNewMap(128) = "ö"
        aNewMap(129) = "ü"
        oXRMaps.Add("GERMAN-DE", aNewMap)


        ' PORTUGESE-BR
        aNewMap = New Char(0 To 255) {}
        Array.Copy(caXRMap, aNewMap, caXRMap.Length)
        aNewMap(133) = "º"
        aNewMap(135) = "ã"
        aNewMap(136) = "õ"
        aNewMap(137) = "ç"
        oXRMaps.Add("PORTUGUESE-BR", aNewMap)

        ' SPAINISH-ES
        aNewMap = New Char(0 To 255) {}
        Array.Copy(caXRMap, aNewMap, caXRMap.Length)
        aNewMap(132) = "¿"
        aNewMap(133) = "º"
        oXRMaps.Add("SPANISH-ES", aNewMap)


        ' =====================================================
        ' NXT
        ' =====================================================

        ' square root
        MapCharacter(8730, 127)
        ' inverted exclamation mark
        MapCharacter(161, 128)
        ' Euro sign
        MapCharacter(8364, 129)
        ' pound sign
        MapCharacter(163, 130)
        ' left angle quotes
        MapCharacter(171, 131)
        ' right angle quotes
        MapCharacter(187, 132)
        ' upside down question mark
        MapCharacter(191, 133)
        ' A with grave accent
        MapCharacter(192, 134)
        ' A with acute accent
        MapCharacter(193, 135)
        ' A with circumflex
        MapCharacter(194, 136)
        ' A with tilde
        MapCharacter(195, 137)
        ' A with umlaut
        MapCharacter(196, 138)
        ' A with ring
        MapCharacter(197, 139)
        ' AE
        MapCharacter(198, 140)
        ' C with cedilla
        MapCharacter(199, 141)
        ' E with grave accent
        MapCharacter(200, 142)
        ' E with acute accent
        MapCharacter(201, 143)
        ' E with circumflex
        MapCharacter(202, 144)
        ' E with umlaut
        MapCharacter(203, 145)
        ' I with grave accent
        MapCharacter(204, 146)
        ' I with acute accent
        MapCharacter(205, 147)
        ' I with circumflex
        MapCharacter(206, 148)
        ' I with umlaut
        MapCharacter(207, 149)
        ' N with tilde
        MapCharacter(209, 150)
        ' O with grave accent
        MapCharacter(210, 151)
        ' O with acute accent
        MapCharacter(211, 152)
        ' O with circumflex
        MapCharacter(212, 153)
        ' O with tilde
        MapCharacter(213, 154)
        ' O with umlaut
        MapCharacter(214, 155)
        ' O with slash
        MapCharacter(216, 156)
        ' U with grave accent
        MapCharacter(217, 157)
        ' U with acute accent
        MapCharacter(218, 158)
        ' U with circumflex
        MapCharacter(219, 159)
        ' U with umlaut
        MapCharacter(220, 160)
        ' Y with acute accent
        MapCharacter(221, 161)
        'SS German
        MapCharacter(223, 162)
        ' a with grave accent
        MapCharacter(224, 163)
        ' a with acute accent
        MapCharacter(225, 164)
        ' a with circumflex
        MapCharacter(226, 165)
        ' a with tilde
        MapCharacter(227, 166)
        ' a with umlaut
        MapCharacter(228, 167)
        ' a with ring
        MapCharacter(229, 168)
        ' ae
        MapCharacter(230, 169)
        ' c with cedilla
        MapCharacter(231, 170)
        ' e with grave accent
        MapCharacter(232, 171)
        ' e with acute accent
        MapCharacter(233, 172)
        ' e with circumflex
        MapCharacter(234, 173)
        ' e with umlaut
        MapCharacter(235, 174)
        ' i with grave accent
        MapCharacter(236, 175)
        ' i with acute accent
        MapCharacter(237, 176)
        ' i with circumflex
        MapCharacter(238, 177)
        ' i with umlaut
        MapCharacter(239, 178)
        ' n with tilde
        MapCharacter(241, 179)
        ' o with grave accent
        MapCharacter(242, 180)
        ' o with acute accent
        MapCharacter(243, 181)
        ' o with circumflex
        MapCharacter(244, 182)
        ' o with tilde
        MapCharacter(245, 183)
        ' o with umlaut
        MapCharacter(246, 184)
        ' o with slash
        MapCharacter(248, 185)
        ' u with grave accent
        MapCharacter(249, 186)
        ' u with acute accent
        MapCharacter(250, 187)
        ' u with circumflex
        MapCharacter(251, 188)
        ' u with umlaut
        MapCharacter(252, 189)
        ' y with acute accent
        MapCharacter(253, 190)
        ' y with umlaut
        MapCharacter(255, 191)
        ' ----------------------------------------------------
        ' CZECH
        ' ----------------------------------------------------
        ' A with ogonek
        MapCharacter(260, 192)
        ' a with ogonek
        MapCharacter(261, 193)
        ' C with acute accent
        MapCharacter(262, 194)
        ' c with acute accent
        MapCharacter(263, 195)
        ' C with caron
        MapCharacter(268, 196)
        ' c with caron
        MapCharacter(269, 197)
        ' D with caron
        MapCharacter(270, 198)
        ' d with caron
        MapCharacter(271, 199)
        ' E with ogonek
        MapCharacter(280, 200)
        ' e with ogonek
        MapCharacter(281, 201)
        ' E with caron
        MapCharacter(282, 202)
        ' e with caron
        MapCharacter(283, 203)
        ' L with stroke
        MapCharacter(321, 204)
        ' l with stroke
        MapCharacter(322, 205)
        ' N with acute accent
        MapCharacter(323, 206)
        ' n with acute accent
        MapCharacter(324, 207)
        ' N with caron
        MapCharacter(327, 208)
        ' n with caron
        MapCharacter(328, 209)
        ' O with Double acute accent
        MapCharacter(336, 210)
        ' o with Double acute accent
        MapCharacter(337, 211)
        ' OElig
        MapCharacter(338, 212)
        ' oelig
        MapCharacter(339, 213)
        ' R with caron
        MapCharacter(344, 214)
        ' r with caron
        MapCharacter(345, 215)
        ' S with acute accent
        MapCharacter(346, 216)
        ' s with acute accent
        MapCharacter(347, 217)
        ' S with caron
        MapCharacter(352, 218)
        ' s with caron
        MapCharacter(353, 219)
        ' T with caron
        MapCharacter(356, 220)
        ' t with caron
        MapCharacter(357, 221)
        ' U with ring
        MapCharacter(366, 222)
        ' u with ring
        MapCharacter(367, 223)
        ' U with Double acute accent
        MapCharacter(368, 224)
        ' u with Double acute accent
        MapCharacter(369, 225)
        ' Y with umlaut
        MapCharacter(376, 226)
        ' Z with acute accent
        MapCharacter(377, 227)
        ' z with acute accent
        MapCharacter(378, 228)
        ' Z with dot above
        MapCharacter(379, 229)
        ' z with dot above
        MapCharacter(380, 230)
        ' Z with caron
        MapCharacter(381, 231)
        ' z with caron
        MapCharacter(382, 232)


        ' ----------------------------------------------------
        ' Russian
        ' ----------------------------------------------------

        ' A
        MapCharacter(1040, 65, True)
        ' A from Czech up
        MapCharacterUpOnly(69, 233, False)
        ' GE
        MapCharacter(1043, 234, False)
        ' DE
        MapCharacter(1044, 235, False)
        ' IE
        MapCharacter(1045, 69, True)
        ' YO
        MapCharacter(1025, 145, True)
        ' ZHE
        MapCharacter(1046, 236, False)
        ' ZE
        MapCharacter(1047, 51, True)
        ' I
        MapCharacter(1048, 237, False)
        ' SHORT I
        MapCharacter(1049, 238, False)
        ' KA
        MapCharacter(1050, 239, False)
        ' EL
        MapCharacter(1051, 240, False)
        ' EM
        MapCharacter(1052, 77, True)
        ' EN
        MapCharacter(1053, 72, True)
        ' O
        MapCharacter(1054, 79, True)
        ' PE
        MapCharacter(1055, 241, False)
        ' ER
        MapCharacter(1056, 80, True)
        ' ES
        MapCharacter(1057, 67, True)
        ' TE
        MapCharacter(1058, 84, True)
        ' U
        MapCharacter(1059, 242, False)
        ' EF
        MapCharacter(1060, 243, False)
        ' HA
        MapCharacter(1061, 88, True)
        ' TSE
        MapCharacter(1062, 244, False)
        ' CHE
        MapCharacter(1063, 245, False)
        ' SHA
        MapCharacter(1064, 246, False)
        ' SHCHA
        MapCharacter(1065, 247, False)
        ' HARD SIGN
        MapCharacter(1066, 248, False)
        ' YERY
        MapCharacter(1067, 249, False)
        ' SOFT SIGN
        MapCharacter(1068, 250, False)
        ' EH
        MapCharacter(1069, 251, False)
        ' YU
        MapCharacter(1070, 252, False)
        ' YA
        MapCharacter(1071, 253, False)
        ' ----------------------------------------------------
        ' Lowercase
        ' ----------------------------------------------------

        ' a
        MapCharacter(1072, 97, True)
        ' be
        MapCharacter(1073, 254, False)
        ' ve
        MapCharacter(1074, 255, False)
        ' ge
        MapCharacter(1075, 8, False)
        ' de
        MapCharacter(1076, 9, False)
        ' ye
        MapCharacter(1077, 101, True)
        ' yo
        MapCharacter(1105, 174, True)
        ' zhe
        MapCharacter(1078, 10, False)
        ' ze
        MapCharacter(1079, 11, False)
        ' i
        MapCharacter(1080, 12, False)
        ' short i
        MapCharacter(1081, 13, False)
        ' ka
        MapCharacter(1082, 14, False)
        ' el
        MapCharacter(1083, 15, False)
        ' em
        MapCharacter(1084, 16, False)
        ' en
        MapCharacter(1085, 17, False)
        ' o
        MapCharacter(1086, 111, True)
        ' pe
        MapCharacter(1087, 18, False)
        ' er
        MapCharacter(1088, 112, True)
        ' es
        MapCharacter(1089, 99, True)
        ' te
        MapCharacter(1090, 19, False)
        ' u
        MapCharacter(1091, 121, True)
        ' ef
        MapCharacter(1092, 20, False)
        ' ha
        MapCharacter(1093, 120, True)
        ' tse
        MapCharacter(1094, 21, False)
        ' che
        MapCharacter(1095, 22, False)
        ' sha
        MapCharacter(1096, 23, False)
        ' shcha
        MapCharacter(1097, 24, False)
        ' hard
        MapCharacter(1098, 25, False)
        ' y
        MapCharacter(1099, 26, False)
        ' soft
        MapCharacter(1100, 27, False)
        ' eh
        MapCharacter(1101, 29, False)
        ' yu
        MapCharacter(1102, 30, False)
        ' ya
        MapCharacter(1103, 31, False)


    End Sub

    ''' <summary>
    ''' Decodes iLength bytes starting at iStart through the given map. A length of zero gives an
    ''' empty string. A range past the end of bData throws IndexOutOfRangeException. A map taken
    ''' before BuildCharacterMappings is Nothing and throws.
    ''' </summary>
    Public Function BuildString(ByVal bData() As Byte, ByVal oMap() As Char, ByVal iStart As Integer, ByVal iLength As Integer) As String

        Dim cDecoded(0 To iLength - 1) As Char

        For iBuild As Integer = 0 To iLength - 1

            cDecoded(iBuild) = oMap(bData(iStart + iBuild))

        Next

        Return New String(cDecoded)

    End Function

    ''' <summary>
    ''' Encodes text at one byte per UTF-16 unit. The result is one byte longer than the text, so it
    ''' always ends in a 0 byte, and an empty string yields just that byte.
    ''' </summary>
    Public Function BuildStringDown(ByVal sData As String, ByVal oLookup As SortedList(Of Char, Byte)) As Byte()

        Dim c As Char
        Dim iAnsi As Integer
        Dim i As Integer = 0
        Dim bResult(0 To sData.Length) As Byte

        i = 0
        For Each c In sData

            ' A lookup entry takes precedence over the plain character code. For example, "ü"
            ' becomes 189 with the standard lookup.
            If oLookup.ContainsKey(c) Then

                bResult(i) = oLookup(c)

            Else

                iAnsi = AscW(c)

                ' Unmapped control characters become spaces, and codes 32 to 125 pass through
                ' unchanged. Codes from 126 up match no case and keep the array's initial 0.
                Select Case iAnsi
                    Case Is < 32
                        bResult(i) = 32
                    Case Is < 126
                        bResult(i) = iAnsi
                End Select

            End If

            i += 1

        Next

        Return bResult

    End Function

End Module
