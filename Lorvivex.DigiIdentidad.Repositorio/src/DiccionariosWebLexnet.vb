' Holds three fixed lookup tables that turn uppercase text (country names, Spanish province names
' and abbreviated street-type codes) into integer codes, plus two Select Case functions that turn
' an ntnTipoDocumento value into integer codes. The constructor fills all three dictionaries, so
' an instance is fully loaded before any caller can read it, and nothing in the class changes them
' afterwards. Lookups match the exact key, so callers must pass names in the same uppercase,
' mostly accent-free form used here, keeping Ñ where a key contains it. The two functions read no
' dictionary state and depend only on their argument.
Imports Lorvivex.DigiIdentidad.Core
''' <summary>
''' Each instance builds its own copy of every table, so creating an instance repeats all 333 Add
''' calls (243 countries, 52 provinces, 38 street types); code that needs many lookups can reuse one
''' instance instead.
''' </summary>
Public Class DiccionariosWebLexnet
    ''' <summary>
    ''' Maps a country name to its numeric code using the default string comparer, so keys are case-
    ''' and accent-sensitive. "ESPAÑA" gives 1, but "España" or "ESPANA" is not found, and the
    ''' indexer then throws KeyNotFoundException; TryGetValue avoids the exception. The public
    ''' setter lets a caller replace the dictionary, which drops every entry loaded here.
    ''' </summary>
    Public Property PaisesDiccionary() As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)()
    ''' <summary>
    ''' Maps a province name to a code from 1 to 52 with no gaps. Names must use the exact forms in
    ''' the table, such as "ALACANT", "CASTELLO" and "ILLES BALEARS", so "ALICANTE" or "CASTELLON"
    ''' will not match.
    ''' </summary>
    Public Property ProvinciasDiccionary() As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)()
    ''' <summary>
    ''' Maps an abbreviation to a pair that holds both the full street-type name and its code, so
    ''' one lookup gives both. For "AVDA", the pair's Key is "AVENIDA" and its Value is 12, so the
    ''' code is read as ViasDiccionary("AVDA").Value; the pair's Key is a name, not the
    ''' abbreviation.
    ''' </summary>
    Public Property ViasDiccionary() As Dictionary(Of String, KeyValuePair(Of String, Integer)) = New Dictionary(Of String, KeyValuePair(Of String, Integer))()

    ''' <summary>
    ''' The three loads fill separate dictionaries, so their order has no effect. If a loader ever
    ''' adds the same key twice, Dictionary.Add throws ArgumentException here and no object is
    ''' created.
    ''' </summary>
    Public Sub New()
        loadPaises()
        loadProvincias()
        loadVias()
    End Sub

#Region "Carga de diccionarios"

    ''' <summary>
    ''' Adds 243 entries with codes 1 to 242; code 94 appears twice. Codes are fixed per name, not
    ''' by alphabetical position (MACEDONIA is 10), so a new entry needs its own unused code and
    ''' existing entries must not be renumbered. Some keys are not countries, such as "APATRIDA",
    ''' "DESCONOCIDO" and "NACIDO EN EL MAR", but they resolve like any other key.
    ''' </summary>
    Private Sub loadPaises()
        ' This value 1 is also what CalcularPaisResidencia returns for most document types.
        PaisesDiccionary.Add("ESPAÑA", 1)
        PaisesDiccionary.Add("AFGANISTAN", 2)
        PaisesDiccionary.Add("ALBANIA", 3)
        PaisesDiccionary.Add("ALEMANIA", 4)
        PaisesDiccionary.Add("ANDORRA", 5)
        PaisesDiccionary.Add("ANGOLA", 6)
        PaisesDiccionary.Add("ANGUILLA", 7)
        PaisesDiccionary.Add("ANTARTIDA", 8)
        PaisesDiccionary.Add("ANTIGUA CHECOSLOVAQUIA", 9)
        PaisesDiccionary.Add("MACEDONIA", 10)
        PaisesDiccionary.Add("ANTIGUA URSS", 11)
        PaisesDiccionary.Add("ANTIGUA Y BARBUDA", 12)
        PaisesDiccionary.Add("ANTILLAS HOLANDESAS", 13)
        PaisesDiccionary.Add("APATRIDA", 14)
        PaisesDiccionary.Add("ARABIA SAUDI", 15)
        PaisesDiccionary.Add("ARGELIA", 16)
        PaisesDiccionary.Add("ARGENTINA", 17)
        PaisesDiccionary.Add("ARMENIA", 18)
        PaisesDiccionary.Add("ARUBA", 19)
        PaisesDiccionary.Add("AUSTRALIA", 20)
        PaisesDiccionary.Add("AUSTRIA", 21)
        PaisesDiccionary.Add("AZERBAIJAN", 22)
        PaisesDiccionary.Add("BAHAMAS", 23)
        PaisesDiccionary.Add("BAHRAIN", 24)
        PaisesDiccionary.Add("BANGLADESH", 25)
        PaisesDiccionary.Add("BARBADOS", 26)
        PaisesDiccionary.Add("BELGICA", 27)
        PaisesDiccionary.Add("BELICE", 28)
        PaisesDiccionary.Add("BENIN", 29)
        PaisesDiccionary.Add("BERMUDA", 30)
        PaisesDiccionary.Add("BHUTAN", 31)
        PaisesDiccionary.Add("BIELORRUSIA", 32)
        PaisesDiccionary.Add("BOLIVIA", 33)
        PaisesDiccionary.Add("BOSNIA Y HERZEGOVINA", 34)
        PaisesDiccionary.Add("BOTSWANA", 35)
        PaisesDiccionary.Add("BRASIL", 36)
        PaisesDiccionary.Add("BRUNEI", 37)
        PaisesDiccionary.Add("BULGARIA", 38)
        PaisesDiccionary.Add("BURKINA FASO", 39)
        PaisesDiccionary.Add("BURUNDI", 40)
        PaisesDiccionary.Add("CABO VERDE", 41)
        PaisesDiccionary.Add("CAMBOYA", 42)
        PaisesDiccionary.Add("CAMERUN", 43)
        PaisesDiccionary.Add("CANADA", 44)
        PaisesDiccionary.Add("CHAD (TCHAD)", 45)
        PaisesDiccionary.Add("CHILE", 46)
        PaisesDiccionary.Add("CHINA", 47)
        PaisesDiccionary.Add("CHIPRE", 48)
        PaisesDiccionary.Add("SERBIA Y MONTENEGRO", 49)
        PaisesDiccionary.Add("COLOMBIA", 50)
        PaisesDiccionary.Add("COMOROS", 51)
        PaisesDiccionary.Add("REPUBLICA DEMOCRATICA DEL CONGO", 52)
        PaisesDiccionary.Add("COSTA DE MARFIL", 53)
        PaisesDiccionary.Add("COSTA RICA", 54)
        PaisesDiccionary.Add("CROACIA", 55)
        PaisesDiccionary.Add("CUBA", 56)
        PaisesDiccionary.Add("DESCONOCIDO", 57)
        PaisesDiccionary.Add("DINAMARCA", 58)
        PaisesDiccionary.Add("DOMINICA", 59)
        PaisesDiccionary.Add("ECUADOR", 60)
        PaisesDiccionary.Add("EGIPTO", 61)
        PaisesDiccionary.Add("EL SALVADOR", 62)
        PaisesDiccionary.Add("EL VATICANO", 63)
        PaisesDiccionary.Add("EMIRATOS ARABES UNIDOS", 64)
        PaisesDiccionary.Add("ERITREA", 65)
        PaisesDiccionary.Add("ESLOVAQUIA", 66)
        PaisesDiccionary.Add("ESLOVENIA", 67)
        PaisesDiccionary.Add("ESTADOS FEDERADOS DE MICRONESIA", 68)
        PaisesDiccionary.Add("ESTADOS UNIDOS", 69)
        PaisesDiccionary.Add("ESTONIA", 70)
        PaisesDiccionary.Add("ETIOPIA", 71)
        PaisesDiccionary.Add("FIJI", 72)
        PaisesDiccionary.Add("FILIPINAS", 73)
        PaisesDiccionary.Add("FINLANDIA", 74)
        PaisesDiccionary.Add("FRANCIA", 75)
        PaisesDiccionary.Add("GABON", 76)
        PaisesDiccionary.Add("GAMBIA", 77)
        PaisesDiccionary.Add("GEORGIA", 78)
        PaisesDiccionary.Add("GEORGIA DEL SUR E ISLAS SANDWICH DEL SUR", 79)
        PaisesDiccionary.Add("GHANA", 80)
        PaisesDiccionary.Add("GIBRALTAR", 81)
        PaisesDiccionary.Add("GRANADA", 82)
        PaisesDiccionary.Add("GRECIA", 83)
        PaisesDiccionary.Add("GROENLANDIA", 84)
        PaisesDiccionary.Add("GUADALUPE", 85)
        PaisesDiccionary.Add("GUAM", 86)
        PaisesDiccionary.Add("GUATEMALA", 87)
        PaisesDiccionary.Add("GUINEA", 88)
        PaisesDiccionary.Add("GUINEA ECUATORIAL", 89)
        PaisesDiccionary.Add("GUINEA-BISSAU", 90)
        PaisesDiccionary.Add("GUYANA", 91)
        PaisesDiccionary.Add("GUYANA FRANCESA", 92)
        PaisesDiccionary.Add("HAITI", 93)
        PaisesDiccionary.Add("HOLANDA", 94)
        ' A second name for code 94, so both "HOLANDA" and "PAISES BAJOS" resolve to it. Values
        ' need not be unique, so a reverse search from 94 finds two names.
        PaisesDiccionary.Add("PAISES BAJOS", 94)
        PaisesDiccionary.Add("HONDURAS", 95)
        PaisesDiccionary.Add("HONG KONG", 96)
        PaisesDiccionary.Add("HUNGRIA", 97)
        PaisesDiccionary.Add("INDIA", 98)
        PaisesDiccionary.Add("INDONESIA", 99)
        PaisesDiccionary.Add("IRAK", 100)
        PaisesDiccionary.Add("IRAN", 101)
        PaisesDiccionary.Add("IRLANDA", 102)
        PaisesDiccionary.Add("ISLA BOUVET", 103)
        PaisesDiccionary.Add("ISLA CHRISTMAS", 104)
        PaisesDiccionary.Add("ISLA HEAD Y ISLAS MCDONALD", 105)
        PaisesDiccionary.Add("ISLA NORFOLK", 106)
        PaisesDiccionary.Add("ISLANDIA", 107)
        PaisesDiccionary.Add("ISLAS CAYMAN", 108)
        PaisesDiccionary.Add("ISLAS COCOS (KEELING)", 109)
        PaisesDiccionary.Add("ISLAS COOK", 110)
        PaisesDiccionary.Add("ISLAS FALKLAND", 111)
        PaisesDiccionary.Add("ISLAS FEROE", 112)
        PaisesDiccionary.Add("ISLAS MARIANAS", 113)
        PaisesDiccionary.Add("ISLAS MARSHALL", 114)
        PaisesDiccionary.Add("ISLAS REMOTAS MENORES DE LOS ESTADOS UNIDOS", 115)
        PaisesDiccionary.Add("ISLAS PITCAIRN", 116)
        PaisesDiccionary.Add("ISLAS SALOMON", 117)
        PaisesDiccionary.Add("ISLAS SVALBARD Y JAN MAYEN", 118)
        PaisesDiccionary.Add("ISLAS VIRGENES BRITANICAS", 119)
        PaisesDiccionary.Add("ISLAS VIRGENES (ESTADOS UNIDOS)", 120)
        PaisesDiccionary.Add("ISRAEL", 121)
        PaisesDiccionary.Add("ITALIA", 122)
        PaisesDiccionary.Add("JAMAICA", 123)
        PaisesDiccionary.Add("JAPON", 124)
        PaisesDiccionary.Add("JORDANIA", 125)
        PaisesDiccionary.Add("KAZAJSTAN", 126)
        PaisesDiccionary.Add("KENIA", 127)
        PaisesDiccionary.Add("KIRGUIZSTAN", 128)
        PaisesDiccionary.Add("KIRIBATI", 129)
        PaisesDiccionary.Add("KUWAIT", 130)
        PaisesDiccionary.Add("LESOTHO", 131)
        PaisesDiccionary.Add("LETONIA", 132)
        PaisesDiccionary.Add("LIBANO", 133)
        PaisesDiccionary.Add("LIBERIA", 134)
        PaisesDiccionary.Add("LIBIA", 135)
        PaisesDiccionary.Add("LIECHTENSTEIN", 136)
        PaisesDiccionary.Add("LITUANIA", 137)
        PaisesDiccionary.Add("LUXEMBURGO", 138)
        PaisesDiccionary.Add("MACAO (MACAU)", 139)
        PaisesDiccionary.Add("MADAGASCAR", 140)
        PaisesDiccionary.Add("MALASIA", 141)
        PaisesDiccionary.Add("MALAWI", 142)
        PaisesDiccionary.Add("MALDIVAS", 143)
        PaisesDiccionary.Add("MALI", 144)
        PaisesDiccionary.Add("MALTA", 145)
        PaisesDiccionary.Add("MARRUECOS", 146)
        PaisesDiccionary.Add("MARTINICA", 147)
        PaisesDiccionary.Add("MAURICIO", 148)
        PaisesDiccionary.Add("MAURITANIA", 149)
        PaisesDiccionary.Add("MAYOTTE", 150)
        PaisesDiccionary.Add("MEXICO", 151)
        PaisesDiccionary.Add("MOLDAVIA", 152)
        PaisesDiccionary.Add("MONACO", 153)
        PaisesDiccionary.Add("MONGOLIA", 154)
        PaisesDiccionary.Add("MONTSERRAT", 155)
        PaisesDiccionary.Add("MOZAMBIQUE", 156)
        PaisesDiccionary.Add("MYANMAR", 157)
        PaisesDiccionary.Add("NACIDO EN EL MAR", 158)
        PaisesDiccionary.Add("NAMIBIA", 159)
        PaisesDiccionary.Add("NAURU", 160)
        PaisesDiccionary.Add("NEPAL", 161)
        PaisesDiccionary.Add("NICARAGUA", 162)
        PaisesDiccionary.Add("NIGER", 163)
        PaisesDiccionary.Add("NIGERIA", 164)
        PaisesDiccionary.Add("NIUE", 165)
        PaisesDiccionary.Add("NORUEGA", 166)
        PaisesDiccionary.Add("NUEVA CALEDONIA", 167)
        PaisesDiccionary.Add("NUEVA ZELANDA", 168)
        PaisesDiccionary.Add("OMAN", 169)
        PaisesDiccionary.Add("PAKISTAN", 170)
        PaisesDiccionary.Add("PALAU", 171)
        PaisesDiccionary.Add("PANAMA", 172)
        PaisesDiccionary.Add("PAPUA NUEVA GUINEA", 173)
        PaisesDiccionary.Add("PARAGUAY", 174)
        PaisesDiccionary.Add("PERU", 175)
        PaisesDiccionary.Add("POLINESIA FRANCESA", 176)
        PaisesDiccionary.Add("POLONIA", 177)
        PaisesDiccionary.Add("PORTUGAL", 178)
        PaisesDiccionary.Add("PUERTO RICO", 179)
        PaisesDiccionary.Add("QATAR", 180)
        PaisesDiccionary.Add("REINO UNIDO", 181)
        PaisesDiccionary.Add("REPUBLICA CENTRO AFRICANA", 182)
        PaisesDiccionary.Add("REPUBLICA CHECA", 183)
        PaisesDiccionary.Add("REPUBLICA DE COREA", 184)
        PaisesDiccionary.Add("REPUBLICA DE MONTENEGRO", 185)
        PaisesDiccionary.Add("REPUBLICA DE SERBIA", 186)
        PaisesDiccionary.Add("ZAIRE", 187)
        PaisesDiccionary.Add("REPUBLICA DOMINICANA", 188)
        PaisesDiccionary.Add("REPUBLICA POPULAR DEMOCRATICA DE COREA (COREA DEL NORTE)", 189)
        PaisesDiccionary.Add("REPUBLICA DEMOCRATICA POPULAR DE LAOS", 190)
        PaisesDiccionary.Add("REUNION", 191)
        PaisesDiccionary.Add("RUANDA", 192)
        PaisesDiccionary.Add("RUMANIA", 193)
        PaisesDiccionary.Add("RUSIA", 194)
        PaisesDiccionary.Add("SAHARA OCCIDENTAL", 195)
        PaisesDiccionary.Add("SAMOA ESTADOUNIDENSE", 196)
        PaisesDiccionary.Add("SAMOA", 197)
        PaisesDiccionary.Add("SAN KITTS Y NEVIS", 198)
        PaisesDiccionary.Add("SAN MARINO", 199)
        PaisesDiccionary.Add("SAN PIERRE Y MIQUELON", 200)
        PaisesDiccionary.Add("SANT VINCENT", 201)
        PaisesDiccionary.Add("SANTA HELENA (INCLUYENDO ISLA ASCENSION Y OTRAS DEPENDENCIAS)", 202)
        PaisesDiccionary.Add("SANTA LUCIA", 203)
        PaisesDiccionary.Add("SANTO TOME Y PRINCIPE", 204)
        PaisesDiccionary.Add("SENEGAL", 205)
        PaisesDiccionary.Add("SEYCHELLES", 206)
        PaisesDiccionary.Add("SIERRA LEONA", 207)
        PaisesDiccionary.Add("SINGAPUR", 208)
        PaisesDiccionary.Add("SIRIA", 209)
        PaisesDiccionary.Add("SOMALIA", 210)
        PaisesDiccionary.Add("SRI LANKA", 211)
        PaisesDiccionary.Add("SUDAFRICA", 212)
        PaisesDiccionary.Add("SUDAN", 213)
        PaisesDiccionary.Add("SUECIA", 214)
        PaisesDiccionary.Add("SUIZA", 215)
        PaisesDiccionary.Add("SURINAM", 216)
        PaisesDiccionary.Add("SWAZILANDIA", 217)
        PaisesDiccionary.Add("TAILANDIA", 218)
        PaisesDiccionary.Add("TAIWAN", 219)
        PaisesDiccionary.Add("TAJIKISTAN", 220)
        PaisesDiccionary.Add("TANZANIA", 221)
        PaisesDiccionary.Add("TERRITORIOS FRANCESES DEL SUR", 222)
        PaisesDiccionary.Add("TERRITORIOS PALESTINOS OCUPADOS", 223)
        PaisesDiccionary.Add("TIMOR ORIENTAL", 224)
        PaisesDiccionary.Add("TOGO", 225)
        PaisesDiccionary.Add("TOKELAU", 226)
        PaisesDiccionary.Add("TONGA", 227)
        PaisesDiccionary.Add("TRINIDAD Y TOBAGO", 228)
        PaisesDiccionary.Add("TUNEZ", 229)
        PaisesDiccionary.Add("TURKMENISTAN", 230)
        PaisesDiccionary.Add("TURKS Y ISLAS CAICOS", 231)
        PaisesDiccionary.Add("TURQUIA", 232)
        PaisesDiccionary.Add("TUVALU", 233)
        PaisesDiccionary.Add("UCRANIA", 234)
        PaisesDiccionary.Add("UGANDA", 235)
        PaisesDiccionary.Add("URUGUAY", 236)
        PaisesDiccionary.Add("UZBEKISTAN", 237)
        PaisesDiccionary.Add("VANUATU", 238)
        PaisesDiccionary.Add("VENEZUELA", 239)
        PaisesDiccionary.Add("VIETNAM", 240)
        PaisesDiccionary.Add("WALLIS Y FUTUNA", 241)
        PaisesDiccionary.Add("YEMEN", 242)
    End Sub

    ''' <summary>
    ''' Adds 52 entries whose codes run 1 to 52 in table order. "GRANADA" is also a key in
    ''' PaisesDiccionary with a different code (82 there, 20 here), so the caller must pick the
    ''' right table.
    ''' </summary>
    Private Sub loadProvincias()
        ProvinciasDiccionary.Add("A CORUÑA", 1)
        ProvinciasDiccionary.Add("ALAVA", 2)
        ProvinciasDiccionary.Add("ALBACETE", 3)
        ProvinciasDiccionary.Add("ALACANT", 4)
        ProvinciasDiccionary.Add("ALMERIA", 5)
        ProvinciasDiccionary.Add("ASTURIAS", 6)
        ProvinciasDiccionary.Add("AVILA", 7)
        ProvinciasDiccionary.Add("BADAJOZ", 8)
        ProvinciasDiccionary.Add("BARCELONA", 9)
        ProvinciasDiccionary.Add("BURGOS", 10)
        ProvinciasDiccionary.Add("CACERES", 11)
        ProvinciasDiccionary.Add("CADIZ", 12)
        ProvinciasDiccionary.Add("CANTABRIA", 13)
        ProvinciasDiccionary.Add("CASTELLO", 14)
        ProvinciasDiccionary.Add("CEUTA", 15)
        ProvinciasDiccionary.Add("CIUDAD REAL", 16)
        ProvinciasDiccionary.Add("CORDOBA", 17)
        ProvinciasDiccionary.Add("CUENCA", 18)
        ProvinciasDiccionary.Add("GIRONA", 19)
        ProvinciasDiccionary.Add("GRANADA", 20)
        ProvinciasDiccionary.Add("GUADALAJARA", 21)
        ProvinciasDiccionary.Add("GUIPUZCOA", 22)
        ProvinciasDiccionary.Add("HUELVA", 23)
        ProvinciasDiccionary.Add("HUESCA", 24)
        ProvinciasDiccionary.Add("ILLES BALEARS", 25)
        ProvinciasDiccionary.Add("JAEN", 26)
        ProvinciasDiccionary.Add("LA RIOJA", 27)
        ProvinciasDiccionary.Add("LAS PALMAS", 28)
        ProvinciasDiccionary.Add("LEON", 29)
        ProvinciasDiccionary.Add("LLEIDA", 30)
        ProvinciasDiccionary.Add("LUGO", 31)
        ProvinciasDiccionary.Add("MADRID", 32)
        ProvinciasDiccionary.Add("MALAGA", 33)
        ProvinciasDiccionary.Add("MELILLA", 34)
        ProvinciasDiccionary.Add("MURCIA", 35)
        ProvinciasDiccionary.Add("NAVARRA", 36)
        ProvinciasDiccionary.Add("OURENSE", 37)
        ProvinciasDiccionary.Add("PALENCIA", 38)
        ProvinciasDiccionary.Add("PONTEVEDRA", 39)
        ProvinciasDiccionary.Add("SALAMANCA", 40)
        ProvinciasDiccionary.Add("SANTA CRUZ DE TENERIFE", 41)
        ProvinciasDiccionary.Add("SEGOVIA", 42)
        ProvinciasDiccionary.Add("SEVILLA", 43)
        ProvinciasDiccionary.Add("SORIA", 44)
        ProvinciasDiccionary.Add("TARRAGONA", 45)
        ProvinciasDiccionary.Add("TERUEL", 46)
        ProvinciasDiccionary.Add("TOLEDO", 47)
        ProvinciasDiccionary.Add("VALENCIA", 48)
        ProvinciasDiccionary.Add("VALLADOLID", 49)
        ProvinciasDiccionary.Add("VIZCAYA", 50)
        ProvinciasDiccionary.Add("ZAMORA", 51)
        ProvinciasDiccionary.Add("ZARAGOZA", 52)
    End Sub

    ''' <summary>
    ''' Adds 38 abbreviations. The codes skip numbers and are not in ascending order (TRSA 99 comes
    ''' after VRDA 103); only the key matters for lookup, so order here has no effect.
    ''' </summary>
    Private Sub loadVias()
        ViasDiccionary.Add("AREA", New KeyValuePair(Of String, Integer)("ACERA", 2))
        ViasDiccionary.Add("ALMD", New KeyValuePair(Of String, Integer)("ALAMEDA", 3))
        ViasDiccionary.Add("APTA", New KeyValuePair(Of String, Integer)("APARTAMENTO", 7))
        ViasDiccionary.Add("APE", New KeyValuePair(Of String, Integer)("APEADERO", 8))
        ViasDiccionary.Add("AVDA", New KeyValuePair(Of String, Integer)("AVENIDA", 12))
        ViasDiccionary.Add("BJDA", New KeyValuePair(Of String, Integer)("BAJADA", 14))
        ViasDiccionary.Add("BNCO", New KeyValuePair(Of String, Integer)("BARRANCO", 16))
        ViasDiccionary.Add("BARO", New KeyValuePair(Of String, Integer)("BARRIO", 18))
        ' "C" and the next key "CRER" both give the same ("CALLE", 20) pair, so either
        ' abbreviation produces identical output.
        ViasDiccionary.Add("C", New KeyValuePair(Of String, Integer)("CALLE", 20))
        ViasDiccionary.Add("CRER", New KeyValuePair(Of String, Integer)("CALLE", 20))
        ViasDiccionary.Add("CJON", New KeyValuePair(Of String, Integer)("CALLEJON", 21))
        ViasDiccionary.Add("CMNO", New KeyValuePair(Of String, Integer)("CAMINO", 24))
        ViasDiccionary.Add("CRTA", New KeyValuePair(Of String, Integer)("CARRETERA", 28))
        ViasDiccionary.Add("CRIL", New KeyValuePair(Of String, Integer)("CARRIL", 29))
        ViasDiccionary.Add("CHLT", New KeyValuePair(Of String, Integer)("CHALET", 35))
        ViasDiccionary.Add("COL", New KeyValuePair(Of String, Integer)("COLONIA", 38))
        ViasDiccionary.Add("CNTO", New KeyValuePair(Of String, Integer)("CONVENTO", 40))
        ViasDiccionary.Add("CSTA", New KeyValuePair(Of String, Integer)("CUESTA", 45))
        ViasDiccionary.Add("FNCA", New KeyValuePair(Of String, Integer)("FINCA", 53))
        ViasDiccionary.Add("GRTA", New KeyValuePair(Of String, Integer)("GLORIETA", 54))
        ViasDiccionary.Add("GRVA", New KeyValuePair(Of String, Integer)("GRAN VIA", 55))
        ViasDiccionary.Add("GRPO", New KeyValuePair(Of String, Integer)("GRUPO", 57))
        ViasDiccionary.Add("LGAR", New KeyValuePair(Of String, Integer)("LUGAR", 59))
        ViasDiccionary.Add("MNTE", New KeyValuePair(Of String, Integer)("MONTE", 64))
        ViasDiccionary.Add("MNPO", New KeyValuePair(Of String, Integer)("MUNICIPIO", 66))
        ViasDiccionary.Add("PTDA", New KeyValuePair(Of String, Integer)("PARTIDA", 73))
        ViasDiccionary.Add("PDZO", New KeyValuePair(Of String, Integer)("PASADIZO", 74))
        ViasDiccionary.Add("PSJE", New KeyValuePair(Of String, Integer)("PASAJE", 75))
        ViasDiccionary.Add("PSEO", New KeyValuePair(Of String, Integer)("PASEO", 76))
        ViasDiccionary.Add("PLZA", New KeyValuePair(Of String, Integer)("PLAZA", 77))
        ViasDiccionary.Add("POL", New KeyValuePair(Of String, Integer)("POBLACION", 79))
        ViasDiccionary.Add("PBDO", New KeyValuePair(Of String, Integer)("POBLADO", 80))
        ViasDiccionary.Add("PGNO", New KeyValuePair(Of String, Integer)("POLIGONO", 81))
        ViasDiccionary.Add("RNDA", New KeyValuePair(Of String, Integer)("RONDA", 93))
        ViasDiccionary.Add("VRDA", New KeyValuePair(Of String, Integer)("VEREDA", 103))
        ViasDiccionary.Add("TRSA", New KeyValuePair(Of String, Integer)("TRASERA", 99))
        ViasDiccionary.Add("TSIA", New KeyValuePair(Of String, Integer)("TRAVESIA", 100))
        ViasDiccionary.Add("URBO", New KeyValuePair(Of String, Integer)("URBANIZACION", 102))
    End Sub

#End Region

#Region "Funciones Auxiliares"

    ''' <summary>
    ''' Maps the document type to an integer code with a plain Select Case and uses no dictionary.
    ''' Several types share a result: nif, SS, Resguardo and Descripcion give 1, cif and objeto give
    ''' 2, pasaporte gives 5 and ntr gives 7. Nulo, Desconocido and any value not named give 0, so a
    ''' caller cannot tell these cases apart from the result alone.
    ''' </summary>
    Public Function MapearTipoDocIdentidadLexnet(tipoDoc As ntnTipoDocumento) As Integer

        Select Case tipoDoc

            Case ntnTipoDocumento.Nulo
                Return 0
            Case ntnTipoDocumento.nif
                Return 1
            Case ntnTipoDocumento.SS
                Return 1
            Case ntnTipoDocumento.Resguardo
                Return 1
            Case ntnTipoDocumento.Descripcion
                Return 1
            ' pasaporte is the only type that yields 5 and ntr the only one that yields 7. For
            ' example, an ntr input returns 7 here and 1 from CalcularPaisResidencia.
            Case ntnTipoDocumento.pasaporte
                Return 5
            Case ntnTipoDocumento.ntr
                Return 7
            Case ntnTipoDocumento.cif
                Return 2
            Case ntnTipoDocumento.objeto
                Return 2
            Case ntnTipoDocumento.Desconocido
                Return 0
            ' Catches any ntnTipoDocumento value not named above, including an integer cast to the
            ' enum that matches no member, and treats it like Nulo.
            Case Else
                Return 0
        End Select

    End Function

    ''' <summary>
    ''' Returns 1, the same code PaisesDiccionary gives "ESPAÑA", for every named type except Nulo
    ''' and pasaporte, which return 0; no key in PaisesDiccionary maps to 0. Unlike
    ''' MapearTipoDocIdentidadLexnet, which returns 0 for Desconocido, this function returns 1 for
    ''' it, so a change to either function's cases should be checked against the other.
    ''' </summary>
    Public Function CalcularPaisResidencia(tipoDoc As ntnTipoDocumento) As Integer

        'Las normativas de uso de firma digital requieren que se tomen 
        'las hipótesis más frecuentes. Pero como en el caso Español, 
        'todos los contactos son personas jurídicas residentes en España, 
        'y no sabemos el documento de idetidad se opta por rellenr con los 
        'datos por defecto del pais Español

        Select Case tipoDoc

            ' Nulo returns 0 in both functions, so an empty document type gives no country code
            ' and no document code.
            Case ntnTipoDocumento.Nulo
                Return 0
            Case ntnTipoDocumento.nif
                Return 1
            Case ntnTipoDocumento.SS
                Return 1
            Case ntnTipoDocumento.Resguardo
                Return 1
            Case ntnTipoDocumento.Descripcion
                Return 1
            ' pasaporte is the only named type that returns 0 here, a value with no entry in
            ' PaisesDiccionary, while MapearTipoDocIdentidadLexnet returns 5 for the same input.
            Case ntnTipoDocumento.pasaporte
                Return 0
            Case ntnTipoDocumento.ntr
                Return 1
            Case ntnTipoDocumento.cif
                Return 1
            Case ntnTipoDocumento.objeto
                Return 1
            ' Desconocido goes to 1 along with nif and cif, following the default-country rule in
            ' the note above, even though its document-type code is 0.
            Case ntnTipoDocumento.Desconocido
                Return 1
            ' Values not named above return 0 rather than 1, so only the types listed explicitly
            ' get the default country code.
            Case Else
                Return 0

        End Select
    End Function

#End Region

End Class
