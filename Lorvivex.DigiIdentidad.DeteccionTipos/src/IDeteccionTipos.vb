Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Lorvivex.DigiIdentidad.DeteccionTipos.AForge.Math.Metrics

''' <summary>
''' Contract for recognising the document type in an image, either by an image id or by a file path.
''' Each CheckImageType call returns a list of candidate types with their confidence rather than a
''' single answer, so callers choose the entry they need.
''' </summary>
Public Interface IDeteccionTipos
    ''' <summary>
    ''' Compares an integer feature vector with the supplied cluster vectors and returns a list of
    ''' confidences, not one best match.
    ''' </summary>
    Function CheckVectorConfidence(vector As Integer(), listaVectoresClusters As List(Of ClusterVector)) As List(Of ClusterConfidence)
    ''' <summary>
    ''' Overloads of CheckImageType are picked by argument type and count: a single Integer lands
    ''' here, a single String goes to the path overload, and an Integer plus a Boolean variable goes
    ''' to the ByRef overload. Nothing in the contract says whether the returned list is sorted, can
    ''' be empty or may hold Nothing, so a caller wanting the best type should compare Confidence
    ''' across the entries itself rather than take the first one.
    ''' </summary>
    Function CheckImageType(IdImage As Integer) As List(Of MatchPairConfidenceIdImageType)
    ''' <summary>
    ''' The inverted-image checks are separate members, not a flag on CheckImageType, so every
    ''' implementation must provide them for both the id and the path inputs.
    ''' </summary>
    Function CheckImageType_InvertedImage(IdImage As Integer) As List(Of MatchPairConfidenceIdImageType)
    ''' <summary>
    ''' The argument's declared type, not its content, picks the overload. An image id held in a
    ''' String variable, such as "42", therefore reaches this path overload and is read as a file
    ''' path, not as IdImage 42.
    ''' </summary>
    Function CheckImageType(rutaImagen As String) As List(Of MatchPairConfidenceIdImageType)
    ''' <summary>
    ''' InvertedImage is ByRef, so the implementation can write back into the caller's variable.
    ''' Passing a constant or an expression compiles, but any value written back is lost.
    ''' </summary>
    Function CheckImageType(IdImage As Integer, ByRef InvertedImage As Boolean) As List(Of MatchPairConfidenceIdImageType)
    ''' <summary>
    ''' There is no path overload with a ByRef InvertedImage parameter. Only an image id input can
    ''' have an inversion result written back into the caller's variable. Path callers must choose
    ''' between this method and the plain path overload themselves.
    ''' </summary>
    Function CheckImageType_InvertedImage(rutaImagen As String) As List(Of MatchPairConfidenceIdImageType)
End Interface

''' <summary>
''' One candidate in a CheckImageType result.
''' </summary>
Public Class MatchPairConfidenceIdImageType
    ''' <summary>
    ''' A plain Integer, so nothing here limits it to values defined in ntnTipoCarasDocumento.
    ''' Casting an undefined Integer to that enum does not throw in .NET; it gives an unnamed value.
    ''' </summary>
    Public Property IdImageType As Integer
    ''' <summary>
    ''' Neither property is validated and the class has no constructor. A new instance therefore
    ''' holds IdImageType 0 and Confidence 0.0, and 0 reads as DNICaraA, not Desconocido. Confidence
    ''' has no enforced range, so only values produced by the same implementation should be compared
    ''' against each other.
    ''' </summary>
    Public Property Confidence As Double
End Class

''' <summary>
''' The Guid fixes the enum's COM identity, so changing it breaks COM clients built against it.
''' Every value is set explicitly, so adding a member never shifts the others. A new member must
''' take an unused number, and existing numbers must not change.
''' </summary>
<Guid("40B0609F-82B2-4345-9E8F-3EB75988DB21")>
Public Enum ntnTipoCarasDocumento
    ''' <summary>
    ''' Desconocido is -1, not 0. An uninitialised variable of this type is therefore DNICaraA (0),
    ''' not Desconocido, so code that means "unknown" must assign Desconocido itself.
    ''' </summary>
    <Description("Desconocido")>
    Desconocido = -1
    ''' <summary>
    ''' Labels differ from member names in spacing and wording, for example "DNI Cara A" against
    ''' DNICaraA. Passing a label to Enum.Parse therefore fails, and converting back from a label
    ''' means searching the Description attributes.
    ''' </summary>
    <Description("DNI Cara A")>
    DNICaraA = 0
    <Description("DNI Cara B")>
    DNICaraB = 1
    ''' <summary>
    ''' Versions of the same card are separate, widely spaced members. Code that treats every eDNI
    ''' face alike must list 2, 3, 82, 83, 157, 158, 165 and 166, because no range or bit groups
    ''' them.
    ''' </summary>
    <Description("eDNI Cara A")>
    eDNICaraA = 2
    <Description("eDNI Cara B")>
    eDNICaraB = 3
    ''' <summary>
    ''' The older model gets its own pair (4, 5) instead of a flag on DNICaraA, so a detector result
    ''' of 4 is never equal to DNICaraA.
    ''' </summary>
    <Description("DNI Antiguo Cara A")>
    DNIAntiguoCaraA = 4
    <Description("DNI Antiguo Cara B")>
    DNIAntiguoCaraB = 5
    <Description("P. Residencia Cara A")>
    PermisoResidenciaCaraA = 6
    <Description("P. Residencia Cara B")>
    PermisoResidenciaCaraB = 7
    <Description("NIE Cara A")>
    NIECaraA = 8
    <Description("NIE Cara B")>
    NIECaraB = 9
    <Description("NIE Antiguo Cara A")>
    NIEAntiguoCaraA = 10
    <Description("NIE Antiguo Cara B")>
    NIEAntiguoCaraB = 11
    ''' <summary>
    ''' PermisoConducirA and permisoConducirB omit the "Cara" word used by most other members. Code
    ''' that finds the side by looking for "CaraA" or "CaraB" in the member name misses both.
    ''' </summary>
    <Description("P. Conducir Cara A")>
    PermisoConducirA = 12
    ''' <summary>
    ''' VB identifiers ignore case, so permisoConducirB compiles wherever PermisoConducirB is
    ''' written. ToString still returns the lowercase "permisoConducirB", and a case-sensitive
    ''' Enum.Parse("PermisoConducirB") fails.
    ''' </summary>
    <Description("P. Conducir Cara B")>
    permisoConducirB = 13
    ''' <summary>
    ''' Passports (14 to 16) and NoEsDocumentodeIdentidad (17) have no B side, but 18 starts again
    ''' on an even A value. Up to 129, each A side is even and its B side is A + 1, for example
    ''' IDFranciaCaraA 42 and IDFranciaCaraB 43.
    ''' </summary>
    <Description("Pasaporte Español")>
    PasaporteEspanol = 14
    ''' <summary>
    ''' Single-face member: no matching Cara B value exists, so code that pairs each A with its B
    ''' must skip 14, 15 and 16.
    ''' </summary>
    <Description("Pasaporte Español Antiguo")>
    PasaporteEspanolAntiguo = 15
    <Description("Pasaporte Extranjero")>
    PasaporteExtranjero = 16
    ''' <summary>
    ''' The label "No Admitido" does not match the member name. Code that maps labels to members
    ''' must read the Description attribute, not the name.
    ''' </summary>
    <Description("No Admitido")>
    NoEsDocumentodeIdentidad = 17
    ''' <summary>
    ''' The labels keep "Cara A" and "Cara B" while the names drop it, so the side cannot be read
    ''' from the name alone.
    ''' </summary>
    <Description("Extranjero Cara A")>
    ExtranjeroA = 18
    <Description("Extranjero Cara B")>
    ExtranjeroB = 19
    ''' <summary>
    ''' Values 20 to 23 sit in the same numbering as the identity cards. Code that limits itself to
    ''' identity documents has to exclude them explicitly.
    ''' </summary>
    <Description("Cheque Cara A")>
    ChequeA = 20
    <Description("Cheque Cara B")>
    ChequeB = 21
    <Description("Codigo Barras Cara A")>
    CodigoBarrasA = 22
    <Description("Codigo Barras Cara B")>
    CodigoBarrasB = 23
    ''' <summary>
    ''' Country cards 24 to 59 run in the label order shown here, each as an A/B pair. A country's A
    ''' value is 24 + 2 × its position, so Francia, in ninth position (index 9), is 42.
    ''' </summary>
    <Description("ID Alemania Cara A")>
    IDAlemaniaCaraA = 24
    <Description("ID Alemania Cara B")>
    IDAlemaniaCaraB = 25
    <Description("ID Austria Cara A")>
    IDAustriaCaraA = 26
    <Description("ID Austria Cara B")>
    IDAustriaCaraB = 27
    <Description("ID Belgica Cara A")>
    IDBelgicaCaraA = 28
    <Description("ID Belgica Cara B")>
    IDBelgicaCaraB = 29
    <Description("ID Bulgaria Cara A")>
    IDBulgariaCaraA = 30
    <Description("ID Bulgaria Cara B")>
    IDBulgariaCaraB = 31
    <Description("ID Chequia Cara A")>
    IDChequiaCaraA = 32
    <Description("ID Chequia Cara B")>
    IDChequiaCaraB = 33
    <Description("ID Eslovaquia Cara A")>
    IDEslovaquiaCaraA = 34
    <Description("ID Eslovaquia Cara B")>
    IDEslovaquiaCaraB = 35
    <Description("ID Eslovenia Cara A")>
    IDEsloveniaCaraA = 36
    <Description("ID Eslovenia Cara B")>
    IDEsloveniaCaraB = 37
    <Description("ID Estonia Cara A")>
    IDEstoniaCaraA = 38
    <Description("ID Estonia Cara B")>
    IDEstoniaCaraB = 39
    <Description("ID Finlandia Cara A")>
    IDFinlandiaCaraA = 40
    <Description("ID Finlandia Cara B")>
    IDFinlandiaCaraB = 41
    <Description("ID Francia Cara A")>
    IDFranciaCaraA = 42
    <Description("ID Francia Cara B")>
    IDFranciaCaraB = 43
    <Description("ID Lituania Cara A")>
    IDLituaniaCaraA = 44
    <Description("ID Lituania Cara B")>
    IDLituaniaCaraB = 45
    <Description("ID Luxemburgo Cara A")>
    IDLuxemburgoCaraA = 46
    <Description("ID Luxemburgo Cara B")>
    IDLuxemburgoCaraB = 47
    <Description("ID Malta Cara A")>
    IDMaltaCaraA = 48
    <Description("ID Malta Cara B")>
    IDMaltaCaraB = 49
    <Description("ID Paises Bajos Cara A")>
    IDPaisesBajosCaraA = 50
    <Description("ID Paises Bajos Cara B")>
    IDPaisesBajosCaraB = 51
    <Description("ID Polonia Cara A")>
    IDPoloniaCaraA = 52
    <Description("ID Polonia Cara B")>
    IDPoloniaCaraB = 53
    <Description("ID Portugal Cara A")>
    IDPortugalCaraA = 54
    <Description("ID Portugal Cara B")>
    IDPortugalCaraB = 55
    <Description("ID Rumania Cara A")>
    IDRumaniaCaraA = 56
    <Description("ID Rumania Cara B")>
    IDRumaniaCaraB = 57
    <Description("ID Suecia Cara A")>
    IDSueciaCaraA = 58
    <Description("ID Suecia Cara B")>
    IDSueciaCaraB = 59
    ''' <summary>
    ''' Older models get new pairs after the current ones instead of sitting beside them.
    ''' IDAlemaniaCaraA is 24 while IDAlemaniaAntiguoCaraA is 60, so no fixed offset links the two.
    ''' </summary>
    <Description("ID Alemania Antiguo Cara A")>
    IDAlemaniaAntiguoCaraA = 60
    <Description("ID Alemania Antiguo Cara B")>
    IDAlemaniaAntiguoCaraB = 61
    <Description("ID Paises Bajos Antiguo Cara A")>
    IDPaisesBajosAntiguoCaraA = 62
    <Description("ID Paises Bajos Antiguo Cara B")>
    IDPaisesBajosAntiguoCaraB = 63
    <Description("ID Colombia Cara A")>
    IDColombiaCaraA = 64
    <Description("ID Colombia Cara B")>
    IDColombiaCaraB = 65
    <Description("P. Residencia Italia Cara A")>
    PermisoResidenciaItaliaCaraA = 66
    <Description("P. Residencia Italia Cara B")>
    PermisoResidenciaItaliaCaraB = 67
    <Description("P. Residencia Lituania Cara A")>
    PermisoResidenciaLituaniaCaraA = 68
    <Description("P. Residencia Lituania Cara B")>
    PermisoResidenciaLituaniaCaraB = 69
    <Description("ID Bulgaria Antiguo Cara A")>
    IDBulgariaAntiguoCaraA = 70
    <Description("ID Bulgaria Antiguo Cara B")>
    IDBulgariaAntiguoCaraB = 71
    <Description("NIE Estudiante Cara A")>
    NIEEstudianteCaraA = 72
    <Description("NIE Estudiante Cara B")>
    NIEEstudianteCaraB = 73
    <Description("P. Residencia IR Cara A")>
    PermisoResidenciaIRCaraA = 74
    <Description("P. Residencia IR Cara B")>
    PermisoResidenciaIRCaraB = 75
    <Description("ID Suiza Cara A")>
    IDSuizaCaraA = 76
    <Description("ID Suiza Cara B")>
    IDSuizaCaraB = 77
    ''' <summary>
    ''' This label writes "PaisesBajos" without the space used in "ID Paises Bajos". Matching on
    ''' label text must be exact, because the labels are not uniform.
    ''' </summary>
    <Description("ID PaisesBajos Modelo 011 Cara A")>
    IDPaisesBajosModelo011CaraA = 78
    <Description("ID PaisesBajos Modelo 011 Cara B")>
    IDPaisesBajosModelo011CaraB = 79
    <Description("ID Belgica Menores Cara A")>
    IDBelgicaMenoresCaraA = 80
    <Description("ID Belgica Menores Cara B")>
    IDBelgicaMenoresCaraB = 81
    ''' <summary>
    ''' "eDNI 3.0" in the label becomes eDNI30 in the name, since an identifier cannot contain a dot
    ''' or a space.
    ''' </summary>
    <Description("eDNI 3.0 Cara A")>
    eDNI30CaraA = 82
    <Description("eDNI 3.0 Cara B")>
    eDNI30CaraB = 83
    <Description("ID Polonia 2015 Cara A")>
    IDPolonia2015CaraA = 84
    <Description("ID Polonia 2015 Cara B")>
    IDPolonia2015CaraB = 85
    <Description("ID Lituania Antiguo Cara A")>
    IDLituaniaAntiguoCaraA = 86
    <Description("ID Lituania Antiguo Cara B")>
    IDLituaniaAntiguoCaraB = 87
    <Description("ID Letonia Cara A")>
    IDLetoniaCaraA = 88
    <Description("ID Letonia Cara B")>
    IDLetoniaCaraB = 89
    <Description("ID Italia Cara A")>
    IDItaliaCaraA = 90
    <Description("ID Italia Cara B")>
    IDItaliaCaraB = 91
    <Description("ID Peru Cara A")>
    IDPeruCaraA = 92
    <Description("ID Peru Cara B")>
    IDPeruCaraB = 93
    <Description("ID Moldovia Cara A")>
    IDMoldoviaCaraA = 94
    <Description("ID Moldovia Cara B")>
    IDMoldoviaCaraB = 95
    <Description("ID Hungria Cara A")>
    IDHungriaCaraA = 96
    <Description("ID Hungria Cara B")>
    IDHungriaCaraB = 97
    <Description("ID Pakistan Cara A")>
    IDPakistanCaraA = 98
    <Description("ID Pakistan Cara B")>
    IDPakistanCaraB = 99
    <Description("ID Argentina Cara A")>
    IDArgentinaCaraA = 100
    <Description("ID Argentina Cara B")>
    IDArgentinaCaraB = 101
    <Description("ID Argentina Extranjero Cara A")>
    IDArgentinaExtranjeroCaraA = 102
    <Description("ID Argentina Extranjero Cara B")>
    IDArgentinaExtranjeroCaraB = 103
    <Description("ID Chile Cara A")>
    IDChileCaraA = 104
    <Description("ID Chile Cara B")>
    IDChileCaraB = 105
    <Description("ID Cuba Cara A")>
    IDCubaCaraA = 106
    <Description("ID Cuba Cara B")>
    IDCubaCaraB = 107
    <Description("ID Ecuador Cara A")>
    IDEcuadorCaraA = 108
    <Description("ID Ecuador Cara B")>
    IDEcuadorCaraB = 109
    <Description("ID Ecuador Antiguo Cara A")>
    IDEcuadorAntiguoCaraA = 110
    <Description("ID Ecuador Antiguo Cara B")>
    IDEcuadorAntiguoCaraB = 111
    <Description("ID Guatemala Cara A")>
    IDGuatemalaCaraA = 112
    <Description("ID Guatemala Cara B")>
    IDGuatemalaCaraB = 113
    <Description("ID Honduras Cara A")>
    IDHondurasCaraA = 114
    <Description("ID Honduras Cara B")>
    IDHondurasCaraB = 115
    <Description("ID Italia 2016 Cara A")>
    IDItalia2016CaraA = 116
    <Description("ID Italia 2016 Cara B")>
    IDItalia2016CaraB = 117
    <Description("ID Luxemburgo 2014 Cara A")>
    IDLuxemburgo2014CaraA = 118
    <Description("ID Luxemburgo 2014 Cara B")>
    IDLuxemburgo2014CaraB = 119
    <Description("ID Paises Bajos 2001 Cara A")>
    IDPaisesBajos2001CaraA = 120
    <Description("ID Paises Bajos 2001 Cara B")>
    IDPaisesBajos2001CaraB = 121
    <Description("ID Paraguay Cara A")>
    IDParaguayCaraA = 122
    <Description("ID Paraguay Cara B")>
    IDParaguayCaraB = 123
    <Description("ID Portugal Antiguo Cara A")>
    IDPortugalAntiguoCaraA = 124
    <Description("ID Portugal Antiguo Cara B")>
    IDPortugalAntiguoCaraB = 125
    <Description("ID Republica Dominicana Antiguo Cara A")>
    IDRepublicaDominicanaAntiguoCaraA = 126
    <Description("ID Republica Dominicana Antiguo Cara B")>
    IDRepublicaDominicanaAntiguoCaraB = 127
    <Description("ID Venezuela Cara A")>
    IDVenezuelaCaraA = 128
    <Description("ID Venezuela Cara B")>
    IDVenezuelaCaraB = 129
    ''' <summary>
    ''' LicenciaConducirCaraA (130) has no B side, so from 131 on, A sides are odd:
    ''' PConducirAlemaniaCaraA is 131 and PConducirAlemaniaCaraB is 132. The side therefore cannot
    ''' be worked out from parity across the whole enum.
    ''' </summary>
    <Description("Licencia Conducir Cara A")>
    LicenciaConducirCaraA = 130
    <Description("P.Conducir Alemania Cara A")>
    PConducirAlemaniaCaraA = 131
    <Description("P.Conducir Alemania Cara B")>
    PConducirAlemaniaCaraB = 132
    <Description("P.Conducir Armenia Cara A")>
    PConducirArmeniaCaraA = 133
    <Description("P.Conducir Armenia Cara B")>
    PConducirArmeniaCaraB = 134
    ''' <summary>
    ''' Cap Francia and Francia (137, 138) are distinct pairs. A check for "any French licence" must
    ''' test both.
    ''' </summary>
    <Description("P.Conducir Cap Francia Cara A")>
    PConducirCapFranciaCaraA = 135
    <Description("P.Conducir Cap Francia Cara B")>
    PConducirCapFranciaCaraB = 136
    <Description("P.Conducir Francia Cara A")>
    PConducirFranciaCaraA = 137
    <Description("P.Conducir Francia Cara B")>
    PConducirFranciaCaraB = 138
    <Description("P.Conducir Italia Cara A")>
    PConducirItaliaCaraA = 139
    <Description("P.Conducir Italia Cara B")>
    PConducirItaliaCaraB = 140
    <Description("P.Conducir Paises Bajos Cara A")>
    PConducirPaisesBajosCaraA = 141
    ''' <summary>
    ''' This B-side label lacks the space after "P.Conducir" that its A side at 141 has. Code that
    ''' builds or parses labels by pattern treats the two sides differently.
    ''' </summary>
    <Description("P.ConducirPaises Bajos Cara B")>
    PConducirPaisesBajosCaraB = 142
    <Description("P.ConducirPaises Bajos Antiguo Cara A")>
    PConducirPaisesBajosAntiguoCaraA = 143
    <Description("P.ConducirPaises Bajos Antiguo Cara B")>
    PConducirPaisesBajosAntiguoCaraB = 144
    <Description("P.Conducir Reino Unido Cara A")>
    PConducirReinoUnidoCaraA = 145
    <Description("P.Conducir Reino Unido Cara B")>
    PConducirReinoUnidoCaraB = 146
    <Description("P.Conducir Suecia Cara A")>
    PConducirSueciaCaraA = 147
    <Description("P.Conducir Suecia Cara B")>
    PConducirSueciaCaraB = 148
    <Description("P.Conducir Suiza Cara A")>
    PConducirSuizaCaraA = 149
    <Description("P.Conducir Suiza Cara B")>
    PConducirSuizaCaraB = 150
    <Description("P.Residencia Belgica Cara A")>
    PResidenciaBelgicaCaraA = 151
    <Description("P.Residencia Belgica Cara B")>
    PResidenciaBelgicaCaraB = 152
    <Description("P.Residencia Francia Cara A")>
    PResidenciaFranciaCaraA = 153
    <Description("P.Residencia Francia Cara B")>
    PResidenciaFranciaCaraB = 154
    <Description("Pasaporte Irlanda Tarjeta Cara A")>
    PasaporteIrlandaTarjetaCaraA = 155
    <Description("Pasaporte Irlanda Tarjeta Cara B")>
    PasaporteIrlandaTarjetaCaraB = 156
    <Description("eDNI 4.0 Cara A")>
    eDNI40CaraA = 157
    <Description("eDNI 4.0 Cara B")>
    eDNI40CaraB = 158
    ''' <summary>
    ''' ePermisoRedidencia (159, 160) and ePermisoResidencia (163, 164) are different members with
    ''' different values. A lookup by name must use each spelling exactly as written.
    ''' </summary>
    <Description("eP. Residencia Cara A")>
    ePermisoRedidenciaCaraA = 159
    <Description("eP. Residencia Cara B")>
    ePermisoRedidenciaCaraB = 160
    <Description("NIE Verde Cara A")>
    NIEVerdeCaraA = 161
    <Description("NIE Verde Cara B")>
    NIEVerdeCaraB = 162
    ' Faces that 021's ModDetectarTipoDocumento maps from the detector; numbered after the
    ' faces above, so no existing value moves.
    ePermisoResidenciaCaraA = 163
    ePermisoResidenciaCaraB = 164
    eDNIPermisoConducirCaraA = 165
    eDNIPermisoConducirCaraB = 166
    eResidenciaAlemaniaCaraA = 167
    eResidenciaAlemaniaCaraB = 168
    ''' <summary>
    ''' Bulgaria, China and Croacia each have only an A member here (169 to 171). A pairs again
    ''' start at 172, so the A/B pattern restarts after this group.
    ''' </summary>
    eResidenciaBulgariaCaraA = 169
    eResidenciaChinaCaraA = 170
    eResidenciaCroaciaCaraA = 171
    ''' <summary>
    ''' These names contain ñ, so ToString yields "eResidenciaEspañaAnteriorCaraA". An ASCII
    ''' spelling such as "Espana" will not parse, unlike PasaporteEspanol at 14, which uses a plain
    ''' n.
    ''' </summary>
    eResidenciaEspañaAnteriorCaraA = 172
    eResidenciaEspañaAnteriorCaraB = 173
    eResidenciaEspañaCaraA = 174
    eResidenciaEspañaCaraB = 175
    eResidenciaEspañaVerdeCaraA = 176
    eResidenciaEspañaVerdeCaraB = 177
    eResidenciaFranciaCaraA = 178
    eResidenciaFranciaCaraB = 179
    eResidenciaItaliaCaraA = 180
    eResidenciaItaliaCaraB = 181
    eResidenciaNorwayCaraA = 182
    eResidenciaNorwayCaraB = 183
    eResidenciaPoloniaCaraA = 184
    eResidenciaPoloniaCaraB = 185
    eResidenciaReinoUnidoCaraA = 186
    eResidenciaReinoUnidoCaraB = 187
    eResidenciaRuanaCaraA = 188
    eResidenciaRuanaCaraB = 189
    eResidenciaIrlandaCaraA = 190
    eResidenciaIrlandaCaraB = 191
    eResidenciaGreciaCaraA = 192
    eResidenciaGreciaCaraB = 193
    ''' <summary>
    ''' Here the B member takes the lower number: Sueca B is 194 and A is 195. Hollanda (198, 199),
    ''' PermisoConducirEspaña (234, 235), Norway (246, 247), Suecia (248, 249) and Polandia (284,
    ''' 285) follow the same order. The side must come from the name, not from "B = A + 1".
    ''' </summary>
    eResidenciaSuecaB = 194
    eResidenciaSuecaA = 195
    eResidenciaBelgicaA = 196
    eResidenciaBelgicaB = 197
    eResidenciaHollandaB = 198
    eResidenciaHollandaA = 199
    eResidenciaGAustriaA = 200
    eResidenciaGAustriaB = 201
    eResidenciaChequiaA = 202
    eResidenciaChequiaB = 203
    eResidenciaPortugalA = 204
    eResidenciaPortugalB = 205
    eResidenciaFinlandiaA = 206
    eResidenciaFinlandiaB = 207
    eResidenciaDanesaA = 208
    eResidenciaDanesaB = 209
    eResidenciaIslandiaA = 210
    eResidenciaIslandiaB = 211
    eResidenciaEslovaquiaA = 212
    eResidenciaEslovaquiaB = 213
    eResidenciaEstoniaA = 214
    eResidenciaEstoniaB = 215
    ''' <summary>
    ''' EstoniaCaraA (216), IDEstoniaCaraA (38) and eResidenciaEstoniaA (214) are separate values,
    ''' and this enum does not map between them.
    ''' </summary>
    EstoniaCaraA = 216
    EstoniaCaraB = 217
    LituaniaCaraA = 218
    LituaniaCaraB = 219
    RumaniaCaraA = 220
    RumaniaCaraB = 221
    HolandaCaraA = 222
    HolandaCaraB = 223
    ''' <summary>
    ''' Unlike most pairs in this range, which name a country, this pair carries no country in its
    ''' name.
    ''' </summary>
    PermisoConducirExtranjeroCaraA = 224
    PermisoConducirExtranjeroCaraB = 225
    AlemaniaCaraA = 226
    AlemaniaCaraB = 227
    BelgicaCaraA = 228
    BelgicaCaraB = 229
    BulgariaCaraA = 230
    BulgariaCaraB = 231
    PortugalCaraA = 232
    PortugalCaraB = 233
    ''' <summary>
    ''' B comes before A here (234, then 235), the reverse of PermisoConducirCroacia at 256 and 257.
    ''' </summary>
    PermisoConducirEspañaB = 234
    PermisoConducirEspañaA = 235
    FinlandiaCaraA = 236
    FinlandiaCaraB = 237
    GreciaCaraA = 238
    GreciaCaraB = 239
    IrlandaCaraA = 240
    IrlandaCaraB = 241
    ItaliaCaraA = 242
    ItaliaCaraB = 243
    LetoniaCaraA = 244
    LetoniaCaraB = 245
    NorwayCaraB = 246
    NorwayCaraA = 247
    SueciaCaraB = 248
    SueciaCaraA = 249
    CypriaCaraA = 250
    CypriaCaraB = 251
    EspañaCaraA = 252
    EspañaCaraB = 253
    PermisoConducirBulgariaA = 254
    PermisoConducirBulgariaB = 255
    PermisoConducirCroaciaA = 256
    PermisoConducirCroaciaB = 257
    PermisoConducirChequiaA = 258
    PermisoConducirChequiaB = 259
    ''' <summary>
    ''' Names are kept exactly as declared. Code that builds these names from a country word will
    ''' not produce this one.
    ''' </summary>
    PermisoConducirEstonioraA = 260
    PermisoConducirEstonioraB = 261
    PermisoConducirGreciaA = 262
    PermisoConducirGreciaB = 263
    PermisoConducirItaliaA = 264
    PermisoConducirItaliaB = 265
    PermisoConducirLetoniaA = 266
    PermisoConducirLetoniaB = 267
    PermisoConducirFinlandiaA = 268
    PermisoConducirFinlandiaB = 269
    PermisoConducirBelgicaA = 270
    PermisoConducirBelgicaB = 271
    PermisoConducirAlemaniaA = 272
    PermisoConducirAlemaniaB = 273
    PermisoConducirPoloniaA = 274
    PermisoConducirPoloniaB = 275
    PermisoConducirPortugalA = 276
    PermisoConducirPortugalB = 277
    PermisoConducirRumaniaA = 278
    PermisoConducirRumaniaB = 279
    PermisoConducirSueciaA = 280
    PermisoConducirSueciaB = 281
    ''' <summary>
    ''' PermisoConducirPrueba (282) and DesconocidoTipoEUEEA (283) have no B side. From 284 the
    ''' numbering starts again from an even value.
    ''' </summary>
    PermisoConducirPrueba = 282
    ''' <summary>
    ''' This is a separate value from Desconocido (-1). A test such as "value = Desconocido" does
    ''' not catch 283, so code that means any unknown type must check both.
    ''' </summary>
    DesconocidoTipoEUEEA = 283
    PolandiaCaraB = 284
    PolandiaCaraA = 285
    FranciaCaraA = 286
    FranciaCaraB = 287
    AustriaVerdeCaraA = 288
    AustriaVerdeCaraB = 289
    ChequiaVerdeCaraA = 290
    ChequiaVerdeCaraB = 291
    HollandaVerdeCaraA = 292
    HollandaVerdeCaraB = 293
    ''' <summary>
    ''' The suffix is CaraD, not CaraA or CaraB, and the member has no partner. It is the only value
    ''' in 294 to 298 outside the pairs, so code that sorts faces by an A/B suffix has no side to
    ''' give it.
    ''' </summary>
    EeuuPermisoConducirOrCaraD = 294
    FranciaPermisoConducirCaraA = 295
    FranciaPermisoConducirCaraB = 296
    ''' <summary>
    ''' This is distinct from PermisoResidenciaCaraA (6), PResidencia (151) and the ePermiso
    ''' members. It is the last value, so a new member must take 299 or higher.
    ''' </summary>
    PermisoResidenciaEspañaCaraA = 297
    ''' <summary>
    ''' The values run from -1 to 298, but a few numbers in that span mean nothing here. An array
    ''' indexed by type therefore needs 299 slots and separate handling for -1, or a dictionary
    ''' keyed by value.
    ''' </summary>
    PermisoResidenciaEspañaCaraB = 298
End Enum
