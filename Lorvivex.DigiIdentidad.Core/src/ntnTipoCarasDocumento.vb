' Names every document face the engine can tell apart, one Integer per face with a
' DescriptionAttribute for display, and is the type of TipoDeDocumentoAnverso and
' TipoDeDocumentoReverso in IntnDocumentoIdentidad. Primary values run without gaps from -1 to
' 236, mostly as Cara A / Cara B pairs added in blocks, followed by alias names that reuse those
' values. Each alias repeats the Description of the face it names, so the Description read through
' whichever name ToString returns for a shared value is the same text; the name itself is not
' fixed, so code should store and compare numbers, not ToString output.
Imports System.ComponentModel

<System.Runtime.InteropServices.Guid("40B0609F-82B2-4345-9E8F-3EB75988DB21")>
Public Enum ntnTipoCarasDocumento
    ''' <summary>
    ''' Desconocido is -1, not 0: a variable or field of this type that is never assigned holds 0,
    ''' which is DNICaraA, so an unset face reads as a DNI face rather than as unknown.
    ''' </summary>
    <Description("Desconocido")> Desconocido = -1
    ''' <summary>
    ''' Up to IDVenezuelaCaraB (129) each Cara A value is even and its Cara B is the next number,
    ''' e.g. DNICaraA 0 / DNICaraB 1 and IDVenezuelaCaraA 128 / 129; the single faces at 14 to 17
    ''' keep that parity because there are four of them.
    ''' </summary>
    <Description("DNI Cara A")> DNICaraA = 0
    <Description("DNI Cara B")> DNICaraB = 1
    <Description("eDNI Cara A")> eDNICaraA = 2
    <Description("eDNI Cara B")> eDNICaraB = 3
    <Description("DNI Antiguo Cara A")> DNIAntiguoCaraA = 4
    <Description("DNI Antiguo Cara B")> DNIAntiguoCaraB = 5
    <Description("P. Residencia Cara A")> PermisoResidenciaCaraA = 6
    <Description("P. Residencia Cara B")> PermisoResidenciaCaraB = 7
    <Description("NIE Cara A")> NIECaraA = 8
    <Description("NIE Cara B")> NIECaraB = 9
    <Description("NIE Antiguo Cara A")> NIEAntiguoCaraA = 10
    <Description("NIE Antiguo Cara B")> NIEAntiguoCaraB = 11
    <Description("P. Conducir Cara A")> PermisoConducirA = 12
    <Description("P. Conducir Cara B")> permisoConducirB = 13
    ''' <summary>
    ''' PasaporteEspanol (14) to NoEsDocumentodeIdentidad (17) are single faces with no A/B split,
    ''' so adding 1 to one of them gives another document, e.g. 14 + 1 = 15,
    ''' PasaporteEspanolAntiguo.
    ''' </summary>
    <Description("Pasaporte Español")> PasaporteEspanol = 14
    <Description("Pasaporte Español Antiguo")> PasaporteEspanolAntiguo = 15
    <Description("Pasaporte Extranjero")> PasaporteExtranjero = 16
    ''' <summary>
    ''' The same Description text appears on ntnTipoDocumento.NoEsDocumentodeIdentidad, whose value
    ''' is 8, not 17: the two enums are numbered independently, so a face value must not be cast
    ''' straight to a document type.
    ''' </summary>
    <Description("No Admitido")> NoEsDocumentodeIdentidad = 17
    <Description("Extranjero Cara A")> ExtranjeroA = 18
    <Description("Extranjero Cara B")> ExtranjeroB = 19
    ''' <summary>
    ''' Cheque (20, 21) and barcode (22, 23) faces sit inside the same numbering as identity cards,
    ''' so "is an identity face" cannot be tested as one range starting at 0.
    ''' </summary>
    <Description("Cheque Cara A")> ChequeA = 20
    <Description("Cheque Cara B")> ChequeB = 21
    <Description("Codigo Barras Cara A")> CodigoBarrasA = 22
    <Description("Codigo Barras Cara B")> CodigoBarrasB = 23
    ''' <summary>
    ''' From IDAlemaniaCaraA (24) to IDSueciaCaraB (59) the countries follow the alphabetical order
    ''' of their names; later faces take the next free value instead of being inserted, which keeps
    ''' every existing number unchanged for any caller that already holds it as an Integer or
    ''' receives it over COM.
    ''' </summary>
    <Description("ID Alemania Cara A")> IDAlemaniaCaraA = 24
    <Description("ID Alemania Cara B")> IDAlemaniaCaraB = 25
    <Description("ID Austria Cara A")> IDAustriaCaraA = 26
    <Description("ID Austria Cara B")> IDAustriaCaraB = 27
    <Description("ID Belgica Cara A")> IDBelgicaCaraA = 28
    <Description("ID Belgica Cara B")> IDBelgicaCaraB = 29
    <Description("ID Bulgaria Cara A")> IDBulgariaCaraA = 30
    <Description("ID Bulgaria Cara B")> IDBulgariaCaraB = 31
    <Description("ID Chequia Cara A")> IDChequiaCaraA = 32
    <Description("ID Chequia Cara B")> IDChequiaCaraB = 33
    <Description("ID Eslovaquia Cara A")> IDEslovaquiaCaraA = 34
    <Description("ID Eslovaquia Cara B")> IDEslovaquiaCaraB = 35
    <Description("ID Eslovenia Cara A")> IDEsloveniaCaraA = 36
    <Description("ID Eslovenia Cara B")> IDEsloveniaCaraB = 37
    <Description("ID Estonia Cara A")> IDEstoniaCaraA = 38
    <Description("ID Estonia Cara B")> IDEstoniaCaraB = 39
    <Description("ID Finlandia Cara A")> IDFinlandiaCaraA = 40
    <Description("ID Finlandia Cara B")> IDFinlandiaCaraB = 41
    <Description("ID Francia Cara A")> IDFranciaCaraA = 42
    <Description("ID Francia Cara B")> IDFranciaCaraB = 43
    <Description("ID Lituania Cara A")> IDLituaniaCaraA = 44
    <Description("ID Lituania Cara B")> IDLituaniaCaraB = 45
    <Description("ID Luxemburgo Cara A")> IDLuxemburgoCaraA = 46
    <Description("ID Luxemburgo Cara B")> IDLuxemburgoCaraB = 47
    <Description("ID Malta Cara A")> IDMaltaCaraA = 48
    <Description("ID Malta Cara B")> IDMaltaCaraB = 49
    <Description("ID Paises Bajos Cara A")> IDPaisesBajosCaraA = 50
    <Description("ID Paises Bajos Cara B")> IDPaisesBajosCaraB = 51
    <Description("ID Polonia Cara A")> IDPoloniaCaraA = 52
    <Description("ID Polonia Cara B")> IDPoloniaCaraB = 53
    <Description("ID Portugal Cara A")> IDPortugalCaraA = 54
    <Description("ID Portugal Cara B")> IDPortugalCaraB = 55
    <Description("ID Rumania Cara A")> IDRumaniaCaraA = 56
    <Description("ID Rumania Cara B")> IDRumaniaCaraB = 57
    <Description("ID Suecia Cara A")> IDSueciaCaraA = 58
    <Description("ID Suecia Cara B")> IDSueciaCaraB = 59
    ''' <summary>
    ''' Variants of a country already listed get values far from the original, e.g.
    ''' IDPaisesBajosCaraA 50, IDPaisesBajosAntiguoCaraA 62, IDPaisesBajosModelo011CaraA 78 and
    ''' IDPaisesBajos2001CaraA 120, so grouping faces by country needs an explicit list, not a
    ''' range.
    ''' </summary>
    <Description("ID Alemania Antiguo Cara A")> IDAlemaniaAntiguoCaraA = 60
    <Description("ID Alemania Antiguo Cara B")> IDAlemaniaAntiguoCaraB = 61
    <Description("ID Paises Bajos Antiguo Cara A")> IDPaisesBajosAntiguoCaraA = 62
    <Description("ID Paises Bajos Antiguo Cara B")> IDPaisesBajosAntiguoCaraB = 63
    <Description("ID Colombia Cara A")> IDColombiaCaraA = 64
    <Description("ID Colombia Cara B")> IDColombiaCaraB = 65
    <Description("P. Residencia Italia Cara A")> PermisoResidenciaItaliaCaraA = 66
    <Description("P. Residencia Italia Cara B")> PermisoResidenciaItaliaCaraB = 67
    <Description("P. Residencia Lituania Cara A")> PermisoResidenciaLituaniaCaraA = 68
    <Description("P. Residencia Lituania Cara B")> PermisoResidenciaLituaniaCaraB = 69
    <Description("ID Bulgaria Antiguo Cara A")> IDBulgariaAntiguoCaraA = 70
    <Description("ID Bulgaria Antiguo Cara B")> IDBulgariaAntiguoCaraB = 71
    <Description("NIE Estudiante Cara A")> NIEEstudianteCaraA = 72
    <Description("NIE Estudiante Cara B")> NIEEstudianteCaraB = 73
    <Description("P. Residencia IR Cara A")> PermisoResidenciaIRCaraA = 74
    <Description("P. Residencia IR Cara B")> PermisoResidenciaIRCaraB = 75
    <Description("ID Suiza Cara A")> IDSuizaCaraA = 76
    <Description("ID Suiza Cara B")> IDSuizaCaraB = 77
    <Description("ID PaisesBajos Modelo 011 Cara A")> IDPaisesBajosModelo011CaraA = 78
    <Description("ID PaisesBajos Modelo 011 Cara B")> IDPaisesBajosModelo011CaraB = 79
    <Description("ID Belgica Menores Cara A")> IDBelgicaMenoresCaraA = 80
    <Description("ID Belgica Menores Cara B")> IDBelgicaMenoresCaraB = 81
    <Description("eDNI 3.0 Cara A")> eDNI30CaraA = 82
    <Description("eDNI 3.0 Cara B")> eDNI30CaraB = 83
    <Description("ID Polonia 2015 Cara A")> IDPolonia2015CaraA = 84
    <Description("ID Polonia 2015 Cara B")> IDPolonia2015CaraB = 85
    <Description("ID Lituania Antiguo Cara A")> IDLituaniaAntiguoCaraA = 86
    <Description("ID Lituania Antiguo Cara B")> IDLituaniaAntiguoCaraB = 87
    <Description("ID Letonia Cara A")> IDLetoniaCaraA = 88
    <Description("ID Letonia Cara B")> IDLetoniaCaraB = 89
    <Description("ID Italia Cara A")> IDItaliaCaraA = 90
    <Description("ID Italia Cara B")> IDItaliaCaraB = 91
    <Description("ID Peru Cara A")> IDPeruCaraA = 92
    <Description("ID Peru Cara B")> IDPeruCaraB = 93
    <Description("ID Moldovia Cara A")> IDMoldoviaCaraA = 94
    <Description("ID Moldovia Cara B")> IDMoldoviaCaraB = 95
    <Description("ID Hungria Cara A")> IDHungriaCaraA = 96
    <Description("ID Hungria Cara B")> IDHungriaCaraB = 97
    <Description("ID Pakistan Cara A")> IDPakistanCaraA = 98
    <Description("ID Pakistan Cara B")> IDPakistanCaraB = 99

    ''' <summary>
    ''' IDArgentinaCaraA (100) to IDVenezuelaCaraB (129) is a second alphabetical run, mixing
    ''' further countries with variants of earlier ones such as IDItalia2016CaraA 116 and
    ''' IDPortugalAntiguoCaraA 124.
    ''' </summary>
    <Description("ID Argentina Cara A")> IDArgentinaCaraA = 100
    <Description("ID Argentina Cara B")> IDArgentinaCaraB = 101
    <Description("ID Argentina Extranjero Cara A")> IDArgentinaExtranjeroCaraA = 102
    <Description("ID Argentina Extranjero Cara B")> IDArgentinaExtranjeroCaraB = 103
    <Description("ID Chile Cara A")> IDChileCaraA = 104
    <Description("ID Chile Cara B")> IDChileCaraB = 105
    <Description("ID Cuba Cara A")> IDCubaCaraA = 106
    <Description("ID Cuba Cara B")> IDCubaCaraB = 107
    <Description("ID Ecuador Cara A")> IDEcuadorCaraA = 108
    <Description("ID Ecuador Cara B")> IDEcuadorCaraB = 109
    <Description("ID Ecuador Antiguo Cara A")> IDEcuadorAntiguoCaraA = 110
    <Description("ID Ecuador Antiguo Cara B")> IDEcuadorAntiguoCaraB = 111
    <Description("ID Guatemala Cara A")> IDGuatemalaCaraA = 112
    <Description("ID Guatemala Cara B")> IDGuatemalaCaraB = 113
    <Description("ID Honduras Cara A")> IDHondurasCaraA = 114
    <Description("ID Honduras Cara B")> IDHondurasCaraB = 115
    <Description("ID Italia 2016 Cara A")> IDItalia2016CaraA = 116
    <Description("ID Italia 2016 Cara B")> IDItalia2016CaraB = 117
    <Description("ID Luxemburgo 2014 Cara A")> IDLuxemburgo2014CaraA = 118
    <Description("ID Luxemburgo 2014 Cara B")> IDLuxemburgo2014CaraB = 119
    <Description("ID Paises Bajos 2001 Cara A")> IDPaisesBajos2001CaraA = 120
    <Description("ID Paises Bajos 2001 Cara B")> IDPaisesBajos2001CaraB = 121
    <Description("ID Paraguay Cara A")> IDParaguayCaraA = 122
    <Description("ID Paraguay Cara B")> IDParaguayCaraB = 123
    <Description("ID Portugal Antiguo Cara A")> IDPortugalAntiguoCaraA = 124
    <Description("ID Portugal Antiguo Cara B")> IDPortugalAntiguoCaraB = 125
    <Description("ID Republica Dominicana Antiguo Cara A")> IDRepublicaDominicanaAntiguoCaraA = 126
    <Description("ID Republica Dominicana Antiguo Cara B")> IDRepublicaDominicanaAntiguoCaraB = 127
    <Description("ID Venezuela Cara A")> IDVenezuelaCaraA = 128
    <Description("ID Venezuela Cara B")> IDVenezuelaCaraB = 129

    ''' <summary>
    ''' LicenciaConducirCaraA (130) has no Cara B, which shifts parity: from 131 to 166 every Cara A
    ''' is odd and its Cara B even, e.g. PConducirAlemaniaCaraA 131 / CaraB 132, so "even means Cara
    ''' A" no longer holds past 129.
    ''' </summary>
    <Description("Licencia Conducir Cara A")> LicenciaConducirCaraA = 130
    ''' <summary>
    ''' Driving licences 131 to 150 run alphabetically by country and are separate from the
    ''' PermisoConducirA / permisoConducirB pair at 12 and 13.
    ''' </summary>
    <Description("P.Conducir Alemania Cara A")> PConducirAlemaniaCaraA = 131
    <Description("P.Conducir Alemania Cara B")> PConducirAlemaniaCaraB = 132
    <Description("P.Conducir Armenia Cara A")> PConducirArmeniaCaraA = 133
    <Description("P.Conducir Armenia Cara B")> PConducirArmeniaCaraB = 134
    <Description("P.Conducir Cap Francia Cara A")> PConducirCapFranciaCaraA = 135
    <Description("P.Conducir Cap Francia Cara B")> PConducirCapFranciaCaraB = 136
    <Description("P.Conducir Francia Cara A")> PConducirFranciaCaraA = 137
    <Description("P.Conducir Francia Cara B")> PConducirFranciaCaraB = 138
    <Description("P.Conducir Italia Cara A")> PConducirItaliaCaraA = 139
    <Description("P.Conducir Italia Cara B")> PConducirItaliaCaraB = 140
    <Description("P.Conducir Paises Bajos Cara A")> PConducirPaisesBajosCaraA = 141
    <Description("P.ConducirPaises Bajos Cara B")> PConducirPaisesBajosCaraB = 142
    <Description("P.ConducirPaises Bajos Antiguo Cara A")> PConducirPaisesBajosAntiguoCaraA = 143
    <Description("P.ConducirPaises Bajos Antiguo Cara B")> PConducirPaisesBajosAntiguoCaraB = 144
    <Description("P.Conducir Reino Unido Cara A")> PConducirReinoUnidoCaraA = 145
    <Description("P.Conducir Reino Unido Cara B")> PConducirReinoUnidoCaraB = 146
    <Description("P.Conducir Suecia Cara A")> PConducirSueciaCaraA = 147
    <Description("P.Conducir Suecia Cara B")> PConducirSueciaCaraB = 148
    <Description("P.Conducir Suiza Cara A")> PConducirSuizaCaraA = 149
    <Description("P.Conducir Suiza Cara B")> PConducirSuizaCaraB = 150

    <Description("P.Residencia Belgica Cara A")> PResidenciaBelgicaCaraA = 151
    <Description("P.Residencia Belgica Cara B")> PResidenciaBelgicaCaraB = 152
    <Description("P.Residencia Francia Cara A")> PResidenciaFranciaCaraA = 153
    <Description("P.Residencia Francia Cara B")> PResidenciaFranciaCaraB = 154

    <Description("Pasaporte Irlanda Tarjeta Cara A")> PasaporteIrlandaTarjetaCaraA = 155
    <Description("Pasaporte Irlanda Tarjeta Cara B")> PasaporteIrlandaTarjetaCaraB = 156

    ''' <summary>
    ''' eDNI faces are scattered: eDNICaraA is 2, eDNI30CaraA 82 and eDNI40CaraA 157, each with its
    ''' Cara B one higher, so code that handles every eDNI must name all three pairs.
    ''' </summary>
    <Description("eDNI 4.0 Cara A")> eDNI40CaraA = 157
    <Description("eDNI 4.0 Cara B")> eDNI40CaraB = 158

    ''' <summary>
    ''' This pair, 159 and 160, is also reached through ePermisoResidenciaCaraA/B and
    ''' ePermisoResidenciaEspañaCaraA/B near the end, so all three name forms compare equal.
    ''' </summary>
    <Description("eP. Residencia Cara A")> ePermisoRedidenciaCaraA = 159
    <Description("eP. Residencia Cara B")> ePermisoRedidenciaCaraB = 160

    ''' <summary>
    ''' Any range check or lookup table sized to this enum must grow when members are added.
    ''' </summary>
    <Description("NIE Verde Cara A")> NIEVerdeCaraA = 161
    <Description("NIE Verde Cara B")> NIEVerdeCaraB = 162

    ''' <summary>
    ''' Faces added after NIEVerdeCaraB take the values from 163 on.
    ''' </summary>
    <Description("Alemania Residencia Cara A")> AlemaniaResidenciaCaraA = 163
    <Description("Alemania Residencia Cara B")> AlemaniaResidenciaCaraB = 164
    <Description("Austria Residencia Cara A")> AustriaResidenciaCaraA = 165
    <Description("Austria Residencia Cara B")> AustriaResidenciaCaraB = 166
    ''' <summary>
    ''' BulgariaResidenciaCaraA (167) has no Cara B, so parity flips back: ChequiaResidenciaCaraA is
    ''' 168, even.
    ''' </summary>
    <Description("Bulgaria Residencia Cara A")> BulgariaResidenciaCaraA = 167
    <Description("Chequia Residencia Cara A")> ChequiaResidenciaCaraA = 168
    <Description("Chequia Residencia Cara B")> ChequiaResidenciaCaraB = 169
    ''' <summary>
    ''' ChinaResidenciaCaraA (170) and CroaciaResidenciaCaraA (171) are also single faces; after
    ''' them DanesaResidenciaCaraA is 172, and Cara A stays even up to SuciaResidenciaCaraA 204.
    ''' </summary>
    <Description("China Residencia Cara A")> ChinaResidenciaCaraA = 170
    <Description("Croacia Residencia Cara A")> CroaciaResidenciaCaraA = 171
    <Description("Danesa Residencia Cara A")> DanesaResidenciaCaraA = 172
    <Description("Danesa Residencia Cara B")> DanesaResidenciaCaraB = 173
    <Description("Eslovaquia Residencia Cara A")> EslovaquiaResidenciaCaraA = 174
    <Description("Eslovaquia Residencia Cara B")> EslovaquiaResidenciaCaraB = 175
    ''' <summary>
    ''' Three España residence pairs follow: 176 / 177, Antiguo 178 / 179 and VerdeNuevo 180 / 181;
    ''' they are separate values from ePermisoRedidenciaCaraA/B (159, 160), even though that pair's
    ''' alias names also say España.
    ''' </summary>
    <Description("España Residencia Cara A")> EspañaResidenciaCaraA = 176
    <Description("España Residencia Cara B")> EspañaResidenciaCaraB = 177
    <Description("España Residencia Antiguo Cara A")> EspañaResidenciaAntiguoCaraA = 178
    <Description("España Residencia Antiguo Cara B")> EspañaResidenciaAntiguoCaraB = 179
    <Description("España Residencia Cara AVerde Nuevo")> EspañaResidenciaCaraAVerdeNuevo = 180
    <Description("España Residencia Cara BVerde Nuevo")> EspañaResidenciaCaraBVerdeNuevo = 181
    <Description("Estonia Residencia Cara A")> EstoniaResidenciaCaraA = 182
    <Description("Estonia Residencia Cara B")> EstoniaResidenciaCaraB = 183
    <Description("Finlandia Residencia Cara A")> FinlandiaResidenciaCaraA = 184
    <Description("Finlandia Residencia Cara B")> FinlandiaResidenciaCaraB = 185
    <Description("Grecia Residencia Cara A")> GreciaResidenciaCaraA = 186
    <Description("Grecia Residencia Cara B")> GreciaResidenciaCaraB = 187
    <Description("Hollanda Residencia Cara A")> HollandaResidenciaCaraA = 188
    <Description("Hollanda Residencia Cara B")> HollandaResidenciaCaraB = 189
    <Description("Irlanda Residencia Cara A")> IrlandaResidenciaCaraA = 190
    <Description("Irlanda Residencia Cara B")> IrlandaResidenciaCaraB = 191
    <Description("Islandia Residencia Cara A")> IslandiaResidenciaCaraA = 192
    <Description("Islandia Residencia Cara B")> IslandiaResidenciaCaraB = 193
    <Description("Norway Residencia Cara A")> NorwayResidenciaCaraA = 194
    <Description("Norway Residencia Cara B")> NorwayResidenciaCaraB = 195
    <Description("Polonia Residencia Cara A")> PoloniaResidenciaCaraA = 196
    <Description("Polonia Residencia Cara B")> PoloniaResidenciaCaraB = 197
    <Description("Portugal Residencia Cara A")> PortugalResidenciaCaraA = 198
    <Description("Portugal Residencia Cara B")> PortugalResidenciaCaraB = 199
    <Description("Reino Unido Residencia Cara A")> ReinoUnidoResidenciaCaraA = 200
    <Description("Reino Unido Residencia Cara B")> ReinoUnidoResidenciaCaraB = 201
    <Description("Rumania Residencia Cara A")> RumaniaResidenciaCaraA = 202
    <Description("Rumania Residencia Cara B")> RumaniaResidenciaCaraB = 203
    <Description("Sucia Residencia Cara A")> SuciaResidenciaCaraA = 204
    <Description("Sucia Residencia Cara B")> SuciaResidenciaCaraB = 205
    ''' <summary>
    ''' IdNacionalCypriaCaraB (206) is a lone Cara B: deriving its Cara A by subtracting 1 gives
    ''' 205, SuciaResidenciaCaraB, a different document.
    ''' </summary>
    <Description("Id Nacional Cypria Cara B")> IdNacionalCypriaCaraB = 206
    ''' <summary>
    ''' PasaporteCaraA (207) and EeuuPermisoConducirOrCaraD (208) are single faces too; 208 is the
    ''' one member whose name ends in CaraD, so a name test for CaraA or CaraB misses it.
    ''' </summary>
    <Description("Pasaporte Cara A")> PasaporteCaraA = 207
    <Description("Eeuu Permiso Conducir Or Cara D")> EeuuPermisoConducirOrCaraD = 208
    ''' <summary>
    ''' After the three single faces at 206 to 208, Cara A values are odd again up to the end, e.g.
    ''' eDNIPermisoConducirCaraA 209 / CaraB 210; from PermisoConducirEspañaA (213) on, the names
    ''' end in A or B without Cara.
    ''' </summary>
    <Description("e DNIPermiso Conducir Cara A")> eDNIPermisoConducirCaraA = 209
    <Description("e DNIPermiso Conducir Cara B")> eDNIPermisoConducirCaraB = 210
    <Description("Permiso Conducir Extranjero Cara A")> PermisoConducirExtranjeroCaraA = 211
    <Description("Permiso Conducir Extranjero Cara B")> PermisoConducirExtranjeroCaraB = 212
    <Description("Permiso Conducir España A")> PermisoConducirEspañaA = 213
    <Description("Permiso Conducir España B")> PermisoConducirEspañaB = 214
    <Description("Permiso Conducir Belgica A")> PermisoConducirBelgicaA = 215
    <Description("Permiso Conducir Belgica B")> PermisoConducirBelgicaB = 216
    <Description("Permiso Conducir Bulgaria A")> PermisoConducirBulgariaA = 217
    <Description("Permiso Conducir Bulgaria B")> PermisoConducirBulgariaB = 218
    <Description("Permiso Conducir Chequia A")> PermisoConducirChequiaA = 219
    <Description("Permiso Conducir Chequia B")> PermisoConducirChequiaB = 220
    <Description("Permiso Conducir Croacia A")> PermisoConducirCroaciaA = 221
    <Description("Permiso Conducir Croacia B")> PermisoConducirCroaciaB = 222
    <Description("Permiso Conducir Estoniora A")> PermisoConducirEstonioraA = 223
    <Description("Permiso Conducir Estoniora B")> PermisoConducirEstonioraB = 224
    <Description("Permiso Conducir Finlandia A")> PermisoConducirFinlandiaA = 225
    <Description("Permiso Conducir Finlandia B")> PermisoConducirFinlandiaB = 226
    <Description("Permiso Conducir Grecia A")> PermisoConducirGreciaA = 227
    <Description("Permiso Conducir Grecia B")> PermisoConducirGreciaB = 228
    <Description("Permiso Conducir Letonia A")> PermisoConducirLetoniaA = 229
    <Description("Permiso Conducir Letonia B")> PermisoConducirLetoniaB = 230
    <Description("Permiso Conducir Polonia A")> PermisoConducirPoloniaA = 231
    <Description("Permiso Conducir Polonia B")> PermisoConducirPoloniaB = 232
    <Description("Permiso Conducir Portugal A")> PermisoConducirPortugalA = 233
    <Description("Permiso Conducir Portugal B")> PermisoConducirPortugalB = 234
    <Description("Permiso Conducir Rumania A")> PermisoConducirRumaniaA = 235
    ''' <summary>
    ''' PermisoConducirRumaniaB is the highest value, 236; a table indexed by face needs 238 entries
    ''' to cover -1 to 236, with the index shifted by 1 so that Desconocido lands on 0.
    ''' </summary>
    <Description("Permiso Conducir Rumania B")> PermisoConducirRumaniaB = 236

    ''' <summary>
    ''' Other names that the engine uses for the faces above: each has the value of the face it
    ''' names.
    ''' </summary>
    <Description("Desconocido")> Nada = Desconocido
    ''' <summary>
    ''' Enum.Parse of an alias name, such as Nada above, returns the same number as its primary
    ''' name, so a stored name maps back to the right face even when ToString later prints a
    ''' different name for that value.
    ''' </summary>
    <Description("eP. Residencia Cara A")> ePermisoResidenciaCaraA = ePermisoRedidenciaCaraA
    <Description("eP. Residencia Cara B")> ePermisoResidenciaCaraB = ePermisoRedidenciaCaraB
    ''' <summary>
    ''' These two point at 159 and 160, not at EspañaResidenciaCaraA/B (176, 177).
    ''' </summary>
    <Description("eP. Residencia Cara A")> ePermisoResidenciaEspañaCaraA = ePermisoRedidenciaCaraA
    <Description("eP. Residencia Cara B")> ePermisoResidenciaEspañaCaraB = ePermisoRedidenciaCaraB
    ''' <summary>
    ''' Licence faces can have three names each: PConducirAlemaniaCaraA,
    ''' AlemaniaPermisoConducirCaraA and PermisoConducirAlemaniaA are all 131.
    ''' </summary>
    <Description("P.Conducir Alemania Cara A")> AlemaniaPermisoConducirCaraA = PConducirAlemaniaCaraA
    <Description("P.Conducir Alemania Cara B")> AlemaniaPermisoConducirCaraB = PConducirAlemaniaCaraB
    <Description("P.Conducir Alemania Cara A")> PermisoConducirAlemaniaA = PConducirAlemaniaCaraA
    <Description("P.Conducir Alemania Cara B")> PermisoConducirAlemaniaB = PConducirAlemaniaCaraB
    <Description("P.Conducir Francia Cara A")> FranciaPermisoConducirCaraA = PConducirFranciaCaraA
    <Description("P.Conducir Francia Cara B")> FranciaPermisoConducirCaraB = PConducirFranciaCaraB
    <Description("P.Conducir Italia Cara A")> PermisoConducirItaliaA = PConducirItaliaCaraA
    <Description("P.Conducir Italia Cara B")> PermisoConducirItaliaB = PConducirItaliaCaraB
    <Description("P.Conducir Suecia Cara A")> PermisoConducirSueciaA = PConducirSueciaCaraA
    <Description("P.Conducir Suecia Cara B")> PermisoConducirSueciaB = PConducirSueciaCaraB
    ''' <summary>
    ''' Residence aliases point back at earlier numbers, not into the block from 163:
    ''' BelgicaResidenciaCaraA is 151, FranciaResidenciaCaraA 153 and ItaliaResidenciaCaraA 66.
    ''' </summary>
    <Description("P.Residencia Belgica Cara A")> BelgicaResidenciaCaraA = PResidenciaBelgicaCaraA
    <Description("P.Residencia Belgica Cara B")> BelgicaResidenciaCaraB = PResidenciaBelgicaCaraB
    <Description("P.Residencia Francia Cara A")> FranciaResidenciaCaraA = PResidenciaFranciaCaraA
    <Description("P.Residencia Francia Cara B")> FranciaResidenciaCaraB = PResidenciaFranciaCaraB
    <Description("P. Residencia Italia Cara A")> ItaliaResidenciaCaraA = PermisoResidenciaItaliaCaraA
    <Description("P. Residencia Italia Cara B")> ItaliaResidenciaCaraB = PermisoResidenciaItaliaCaraB
    <Description("P. Residencia Lituania Cara A")> LituaniaResidenciaCaraA = PermisoResidenciaLituaniaCaraA
    <Description("P. Residencia Lituania Cara B")> LituaniaResidenciaCaraB = PermisoResidenciaLituaniaCaraB
    ''' <summary>
    ''' Unlike the other licence aliases, which land in 131 to 150, this pair lands on 235 and 236
    ''' in the newest block.
    ''' </summary>
    <Description("Permiso Conducir Rumania A")> RumaniaPermisoConducirCaraA = PermisoConducirRumaniaA
    <Description("Permiso Conducir Rumania B")> RumaniaPermisoConducirCaraB = PermisoConducirRumaniaB
End Enum
