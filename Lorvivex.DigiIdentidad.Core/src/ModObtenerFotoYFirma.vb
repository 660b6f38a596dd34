' Cuts the holder's photo and the signature out of the scanned front image of an identity document
' and saves each as a JPEG in a FotoFirma folder beside that image. ObtenerFotoDNI and
' ObtenerFirmaDNI each pick a rectangle from the document type, then from the front-side type or
' the passport country code, and turn centimetre values into pixels as cm / 2.54 * dpi. Both
' replace the resolution with glImagenA_DPIOriginales unless that is 300 or 200, measure with it,
' then put the original back. The generic passport signature is placed from rectPasaporte, which
' only the passport photo crop fills, so the photo must be taken first.
Imports Lorvivex.DigiIdentidad.Componentes.Interfaces
Imports Lorvivex.DigiIdentidad.Interfaces
Imports System.Drawing
Imports System.IO
Imports GdPicture9


''' <summary>
''' Holds only constants, the two public functions and rectPasaporte. oGdPictureImaging,
''' glImagenA_DPIOriginales, dAnchoCentimetros and dAltoCentimetros are read from outside the
''' module, so they must be set before either function runs. rectPasaporte is the only mutable field
''' and is shared by every caller.
''' </summary>
Friend Module ModObtenerFotoYFirma

#Region "Foto"

    'DNI
    Private Const x_DNI As Single = 0.63                                'Ancho
    ''' <summary>
    ''' Left, top, width and height of the DNI photo in centimetres from the top-left corner of the
    ''' front image. x_DNI and y_DNI are only fallbacks: the DNI case uses 0.17 and 0.89 cm when
    ''' dAnchoCentimetros or dAltoCentimetros lies in its range. At 300 dpi ancho_DNI becomes
    ''' CInt(2.54 / 2.54 * 300) = 300 pixels and alto_DNI becomes CInt(374.4) = 374.
    ''' </summary>
    Private Const y_DNI As Single = 1.27                                'Alto
    Private Const ancho_DNI As Single = 2.54                            'Ancho
    Private Const alto_DNI As Single = 3.17                             'Alto

    'e-DNI
    Private Const x_eDNI As Single = 5.71               'Centímetros
    ''' <summary>
    ''' The eDNI rectangle starts 5.71 cm from the left and reaches 5.71 + 2.75 = 8.46 cm. At 300
    ''' dpi that is 674 + 325 ≈ 999 pixels, so on a narrower scan the eDNI case clips the width to
    ''' the image edge instead of using ancho_eDNI.
    ''' </summary>
    Private Const y_eDNI As Single = 2.12   'Centímetros
    Private Const ancho_eDNI As Single = 2.75    'Centímetros
    Private Const alto_eDNI As Single = 3.0             'Centímetros

    'e-DNI 3.0
    Private Const x_eDNI30 As Single = 0.1
    ''' <summary>
    ''' Read only by the eDNI30 photo case. At 300 dpi the crop starts at CInt(11.8) = 12 and
    ''' CInt(124.0) = 124 pixels and spans CInt(366.1) = 366 by CInt(419.3) = 419 pixels.
    ''' </summary>
    Private Const y_eDNI30 As Single = 1.05
    Private Const ancho_eDNI30 As Single = 3.1
    Private Const alto_eDNI30 As Single = 3.55

    'Permiso Residencia
    Private Const x_PResidencia As Single = 0.34         'Centímetros
    ''' <summary>
    ''' Shared by the PermisoResidencia photo case and, inside the Extranjero branch, by the Italian
    ''' and Lithuanian residence-permit front types. Changing any value here moves all three crops
    ''' at once.
    ''' </summary>
    Private Const y_PResidencia As Single = 2.12       'Centímetros
    Private Const ancho_PResidencia As Single = 2.33 'Centímetros
    Private Const alto_PResidencia As Single = 2.96   'Centímetros

    'Permiso Residencia 3.0
    Private Const x_ePResidencia As Single = 0.34         'Centímetros
    ''' <summary>
    ''' Also drives the eDNI40 photo, which reuses x, y and width from here but uses a literal 3.65
    ''' cm height. So alto_ePResidencia affects only ePermisoResidencia: at 300 dpi that is
    ''' CInt(460.6) = 461 pixels against 431 for eDNI40.
    ''' </summary>
    Private Const y_ePResidencia As Single = 1.35       'Centímetros
    Private Const ancho_ePResidencia As Single = 2.9 'Centímetros
    Private Const alto_ePResidencia As Single = 3.9   'Centímetros

    'NIE Antiguo
    Private Const x_NieAntiguo As Single = 0.42 'Centímetros
    ''' <summary>
    ''' At 300 dpi this crop is X = CInt(49.6) = 50, Y = CInt(138.2) = 138, width CInt(324.8) = 325
    ''' and height CInt(378.0) = 378 pixels.
    ''' </summary>
    Private Const y_NieAntiguo As Single = 1.17  'Centímetros
    Private Const ancho_NieAntiguo As Single = 2.75  'Centímetros
    Private Const alto_NieAntiguo As Single = 3.2 'Centímetros

    'NIE
    Private Const x_Nie As Single = 0.59 'Centímetros
    ''' <summary>
    ''' The same centimetres give fewer pixels at lower resolution. At 200 dpi: X = CInt(46.5) = 46,
    ''' Y = CInt(94.5) = 94, width CInt(187.4) = 187 and height CInt(244.9) = 245.
    ''' </summary>
    Private Const y_Nie As Single = 1.2  'Centímetros
    Private Const ancho_Nie As Single = 2.38 'Centímetros
    Private Const alto_Nie As Single = 3.11 'Centímetros

    'Permiso Conducir Nacional
    Private Const x_PConducirNacional As Single = 0.24 'Centímetros
    ''' <summary>
    ''' Used for driving licences whose OcrB starts with neither "3." nor "4.". That includes an
    ''' empty OcrB and the "2." prefix that the signature side handles separately.
    ''' </summary>
    Private Const y_PConducirNacional As Single = 1.75 'Centímetros
    Private Const ancho_PConducirNacional As Single = 2.24 'Centímetros
    Private Const alto_PConducirNacional As Single = 2.87 'Centímetros

    'Permiso Conducir Extranjero
    Private Const x_PConducirExtranjero As Single = 0.24 'Centímetros
    ''' <summary>
    ''' Chosen when DocLeido.OcrB starts with "3."; the check is a plain ordinal StartsWith, so a
    ''' leading space makes it fall through to the national rectangle.
    ''' </summary>
    Private Const y_PConducirExtranjero As Single = 1.35 'Centímetros
    Private Const ancho_PConducirExtranjero As Single = 2.4 'Centímetros
    Private Const alto_PConducirExtranjero As Single = 3.6 'Centímetros

    'Permiso Conducir Frances - Extranjero
    Private Const x_PConducirExtranjeroFrances As Single = 0.1 'Centímetros
    ''' <summary>
    ''' Chosen when OcrB starts with "4.". This is the smallest photo in the module: at 300 dpi it
    ''' is CInt(236.2) = 236 by CInt(307.1) = 307 pixels.
    ''' </summary>
    Private Const y_PConducirExtranjeroFrances As Single = 1.17 'Centímetros
    Private Const ancho_PConducirExtranjeroFrances As Single = 2 'Centímetros
    Private Const alto_PConducirExtranjeroFrances As Single = 2.6 'Centímetros

    'DNI Antiguo
    Private Const x_DniAntiguo As Single = 0.72      'Centímetros
    ''' <summary>
    ''' At 300 dpi the old DNI photo is cropped from (85, 100) with size CInt(318.9) = 319 by
    ''' CInt(419.3) = 419 pixels.
    ''' </summary>
    Private Const y_DniAntiguo As Single = 0.85    'Centímetros
    Private Const ancho_DniAntiguo As Single = 2.7       'Centímetros
    Private Const alto_DniAntiguo As Single = 3.55    'Centímetros

    'ID ARR ::Extranjero
    'Identificador Alemania
    Private Const x_IDAlemania As Single = 0.4       'Centímetros
    ''' <summary>
    ''' Each Identificador group from here is used only inside the Extranjero branch of
    ''' ObtenerFotoDNI, selected by the front-side type of matching name. Each gives a fixed
    ''' rectangle from the top-left corner. At 300 dpi this one is (47, 130) with size CInt(369.7) =
    ''' 370 by CInt(474.8) = 475.
    ''' </summary>
    Private Const y_IDAlemania As Single = 1.1    'Centímetros
    Private Const ancho_IDAlemania As Single = 3.13       'Centímetros
    Private Const alto_IDAlemania As Single = 4.02    'Centímetros

    'Identificador Belgica
    Private Const x_IDBelgica As Single = 6.18       'Centímetros
    ''' <summary>
    ''' Used for both IDBelgicaCaraA and IDBelgicaMenoresCaraA. The photo sits on the right side,
    ''' starting 6.18 cm in, so the scan must be at least 8.17 cm wide (965 pixels at 300 dpi) to
    ''' contain it.
    ''' </summary>
    Private Const y_IDBelgica As Single = 2.37    'Centímetros
    Private Const ancho_IDBelgica As Single = 1.99       'Centímetros
    Private Const alto_IDBelgica As Single = 2.79    'Centímetros

    'Identificador Portugal
    Private Const x_IDPortugal As Single = 6.26       'Centímetros
    ''' <summary>
    ''' Right-hand photo like the Belgian one. At 300 dpi it is CInt(235.0) = 235 by exactly 300
    ''' pixels, because 2.54 cm is one inch.
    ''' </summary>
    Private Const y_IDPortugal As Single = 2.54    'Centímetros
    Private Const ancho_IDPortugal As Single = 1.99       'Centímetros
    Private Const alto_IDPortugal As Single = 2.54    'Centímetros

    'Identificador Rumania
    Private Const x_IDRumania As Single = 0.21       'Centímetros
    Private Const y_IDRumania As Single = 0.93    'Centímetros
    Private Const ancho_IDRumania As Single = 2.96       'Centímetros
    Private Const alto_IDRumania As Single = 3.64    'Centímetros

    'Identificador Alemania Antiguo
    Private Const x_IDAlemaniaAntiguo As Single = 0.3     'Centímetros
    ''' <summary>
    ''' One of the largest ID crops: at 300 dpi it is CInt(403.9) = 404 by CInt(539.8) = 540 pixels,
    ''' starting only 0.65 cm from the top.
    ''' </summary>
    Private Const y_IDAlemaniaAntiguo As Single = 0.65  'Centímetros
    Private Const ancho_IDAlemaniaAntiguo As Single = 3.42     'Centímetros
    Private Const alto_IDAlemaniaAntiguo As Single = 4.57  'Centímetros

    'Identificador Austria
    Private Const x_IDAustria As Single = 5.8       'Centímetros
    Private Const y_IDAustria As Single = 1.25    'Centímetros
    Private Const ancho_IDAustria As Single = 2.15       'Centímetros
    Private Const alto_IDAustria As Single = 2.7    'Centímetros

    'Identificador Bulgaria
    Private Const x_IDBulgaria As Single = 0.4       'Centímetros
    Private Const y_IDBulgaria As Single = 1.3    'Centímetros
    Private Const ancho_IDBulgaria As Single = 2.3       'Centímetros
    Private Const alto_IDBulgaria As Single = 2.85    'Centímetros

    'Identificador Bulgaria Antiguo
    Private Const x_IDBulgariaAntiguo As Single = 0.3       'Centímetros
    Private Const y_IDBulgariaAntiguo As Single = 1.72    'Centímetros
    Private Const ancho_IDBulgariaAntiguo As Single = 2.58       'Centímetros
    Private Const alto_IDBulgariaAntiguo As Single = 3.1    'Centímetros

    'Identificador Chequia
    Private Const x_IDChequia As Single = 0.75       'Centímetros
    ''' <summary>
    ''' The Czech values describe a much larger layout than the other cards. At 300 dpi the photo
    ''' runs from Y = 437 to 437 + 844 = 1281 pixels, so the front image must be taller than 10.8 cm
    ''' to hold it.
    ''' </summary>
    Private Const y_IDChequia As Single = 3.7    'Centímetros
    Private Const ancho_IDChequia As Single = 5.4      'Centímetros
    Private Const alto_IDChequia As Single = 7.15    'Centímetros

    'Identificador Eslovaquia
    Private Const x_IDEslovaquia As Single = 0.2       'Centímetros
    Private Const y_IDEslovaquia As Single = 1.07   'Centímetros
    Private Const ancho_IDEslovaquia As Single = 2.6      'Centímetros
    Private Const alto_IDEslovaquia As Single = 3.26    'Centímetros

    'Identificador Eslovenia
    Private Const x_IDEslovenia As Single = 0.53      'Centímetros
    Private Const y_IDEslovenia As Single = 1.9     'Centímetros
    Private Const ancho_IDEslovenia As Single = 2.52       'Centímetros
    Private Const alto_IDEslovenia As Single = 3.12    'Centímetros

    'Identificador Estonia
    Private Const x_IDEstonia As Single = 0.4    'Centímetros
    Private Const y_IDEstonia As Single = 0.87    'Centímetros
    Private Const ancho_IDEstonia As Single = 2.4       'Centímetros
    Private Const alto_IDEstonia As Single = 3.25    'Centímetros

    'Identificador Finlandia
    Private Const x_IDFinlandia As Single = 5.95       'Centímetros
    Private Const y_IDFinlandia As Single = 2.08   'Centímetros
    Private Const ancho_IDFinlandia As Single = 2.42      'Centímetros
    Private Const alto_IDFinlandia As Single = 3.22    'Centímetros

    'Identificador Francia
    Private Const x_IDFrancia As Single = 0.15       'Centímetros
    Private Const y_IDFrancia As Single = 1.45   'Centímetros
    Private Const ancho_IDFrancia As Single = 3.05      'Centímetros
    Private Const alto_IDFrancia As Single = 3.92    'Centímetros

    'Identificador Lituania
    Private Const x_IDLituania As Single = 5.6       'Centímetros
    Private Const y_IDLituania As Single = 1.8   'Centímetros
    Private Const ancho_IDLituania As Single = 2.25      'Centímetros
    Private Const alto_IDLituania As Single = 3.05    'Centímetros

    'Identificador Luxemburgo
    Private Const x_IDLuxemburgo As Single = 0.4      'Centímetros
    ''' <summary>
    ''' At 300 dpi the crop is X = 47, Y = CInt(342.5) = 343, width CInt(442.9) = 443 and height
    ''' CInt(555.1) = 555. IDLuxemburgo2014CaraA has its own, smaller rectangle further down.
    ''' </summary>
    Private Const y_IDLuxemburgo As Single = 2.9    'Centímetros
    Private Const ancho_IDLuxemburgo As Single = 3.75     'Centímetros
    Private Const alto_IDLuxemburgo As Single = 4.7    'Centímetros

    'Identificador Malta
    Private Const x_IDMalta As Single = 1.05      'Centímetros
    ''' <summary>
    ''' Second-largest layout after the Czech one: the photo starts 1.05 cm right and 2.35 cm down
    ''' and is 4.1 by 5.2 cm.
    ''' </summary>
    Private Const y_IDMalta As Single = 2.35    'Centímetros
    Private Const ancho_IDMalta As Single = 4.1     'Centímetros
    Private Const alto_IDMalta As Single = 5.2    'Centímetros

    'Identificador Países Bajos
    Private Const x_IDPaisesBajos As Single = 0.55      'Centímetros
    Private Const y_IDPaisesBajos As Single = 0.9       'Centímetros
    Private Const ancho_IDPaisesBajos As Single = 2.3     'Centímetros
    Private Const alto_IDPaisesBajos As Single = 3.18    'Centímetros

    'Identificador Países Bajos Modelo_011
    Private Const x_IDPaisesBajosModelo011 As Single = 0.3       'Centímetros
    ''' <summary>
    ''' Differs from IDPaisesBajos only in the left offset, 0.3 instead of 0.55 cm. That is about 30
    ''' pixels at 300 dpi; the height and width are identical.
    ''' </summary>
    Private Const y_IDPaisesBajosModelo011 As Single = 0.9    'Centímetros
    Private Const ancho_IDPaisesBajosModelo011 As Single = 2.3       'Centímetros
    Private Const alto_IDPaisesBajosModelo011 As Single = 3.18    'Centímetros

    'Identificador Países Bajos Antiguo
    Private Const x_IDPaisesBajosAntiguo As Single = 5.75      'Centímetros
    Private Const y_IDPaisesBajosAntiguo As Single = 1.22       'Centímetros
    Private Const ancho_IDPaisesBajosAntiguo As Single = 2.05     'Centímetros
    Private Const alto_IDPaisesBajosAntiguo As Single = 2.75    'Centímetros

    'Identificador Polonia
    Private Const x_IDPolonia As Single = 0.42      'Centímetros
    Private Const y_IDPolonia As Single = 1.28     'Centímetros
    Private Const ancho_IDPolonia As Single = 2.5     'Centímetros
    Private Const alto_IDPolonia As Single = 3.2    'Centímetros

    'Identificador Suecia
    Private Const x_IDSuecia As Single = 5.4        'Centímetros
    Private Const y_IDSuecia As Single = 0.76     'Centímetros
    Private Const ancho_IDSuecia As Single = 2.65     'Centímetros
    Private Const alto_IDSuecia As Single = 3.2    'Centímetros

    'Identificador Colombia
    Private Const x_IDColombia As Single = 5        'Centímetros
    ''' <summary>
    ''' Right-hand photo starting 5 cm from the left: CInt(590.6) = 591 pixels at 300 dpi, with a
    ''' 3.15 cm width reaching 8.15 cm.
    ''' </summary>
    Private Const y_IDColombia As Single = 0.95     'Centímetros
    Private Const ancho_IDColombia As Single = 3.15     'Centímetros
    Private Const alto_IDColombia As Single = 3.5    'Centímetros

    'Identificador Suiza
    Private Const x_IDSuiza As Single = 0.6         'Centímetros
    Private Const y_IDSuiza As Single = 1.82    'Centímetros
    Private Const ancho_IDSuiza As Single = 2.44     'Centímetros
    Private Const alto_IDSuiza As Single = 3    'Centímetros

    'Pasaporte Estado Unidos (PSCSA4 PASAPORTE, PSCS2 PASAPORTE)
    Private Const x_PasaporteUSA As Single = 0.45       'Centímetros
    ''' <summary>
    ''' For passports, each y_restante value is subtracted from the image height in centimetres, so
    ''' the photo top is measured up from the bottom edge of the scan. The crop therefore follows
    ''' the lower page whatever blank space lies above it. X, width and height are fixed from the
    ''' left.
    ''' </summary>
    Private Const y_restantePasaporteUSA As Single = 7        'Centímetros (a partir de la última línea del MRZ)
    Private Const ancho_PasaporteUSA As Single = 3.45     'Centímetros
    Private Const alto_PasaporteUSA As Single = 4.7    'Centímetros

    'Firma Pasaporte Estados Unidos
    Private Const y_restanteFirmaPasaporteUSA As Single = 10.45        'Centímetros (a partir de la última línea del MRZ)
    ''' <summary>
    ''' ObtenerFirmaDNI checks two heights. Below y_min (10 cm, 1181 pixels at 300 dpi) it writes a
    ''' blank signature. From 10 cm to 10.45 cm the top is 10 cm up from the bottom edge. At 10.45
    ''' cm (1234 pixels) or more it is 10.45 cm up.
    ''' </summary>
    Private Const y_min_FirmaPasaporteUSA As Single = 10.0         'Centímetros
    Private Const x_FirmaPasaporteUSA As Single = 1.95              'Centímetros
    Private Const ancho_FirmaPasaporteUSA As Single = 8.55         'Centímetros
    Private Const alto_FirmaPasaporteUSA As Single = 0.95          'Centímetros

    'Pasaporte Alemania (PSDEUAPASAPORTE)
    Private Const x_PasaporteDEU As Single = 0.35    'Centímetros
    ''' <summary>
    ''' The German photo branch is the only passport branch that clamps: when the scan is shorter
    ''' than 8.6 cm (1015.7 pixels at 300 dpi), Y becomes 0 instead of a negative value.
    ''' </summary>
    Private Const y_restantePasaporteDEU As Single = 8.6        'Centímetros (a partir de la última línea del MRZ)
    Private Const ancho_PasaporteDEU As Single = 3.55   'Centímetros
    Private Const alto_PasaporteDEU As Single = 4.5   'Centímetros

    'Firma Pasaporte Alemania
    Private Const y_restanteFirmaPasaporteDEU As Single = 3.9        'Centímetros (a partir de la última línea del MRZ)
    ''' <summary>
    ''' At 300 dpi the German signature box is CInt(803.1) = 803 by CInt(153.5) = 154 pixels, with
    ''' its top 3.9 cm (460.6 pixels) above the bottom edge.
    ''' </summary>
    Private Const x_FirmaPasaporteDEU As Single = 4.1              'Centímetros
    Private Const ancho_FirmaPasaporteDEU As Single = 6.8         'Centímetros
    Private Const alto_FirmaPasaporteDEU As Single = 1.3          'Centímetros

    'Pasaporte Internacional (PSESPAPASAPORTE)
    Private Const x_Pasaporte As Single = 0.35       'Centímetros
    ''' <summary>
    ''' Used for any passport whose country code is not listed and which is not the old Spanish
    ''' type. It leaves 7.2 - 4.75 = 2.45 cm below the photo, which steers the generic signature
    ''' into its first branch.
    ''' </summary>
    Private Const y_restantePasaporte As Single = 7.2        'Centímetros (a partir de la última línea del MRZ)
    Private Const ancho_Pasaporte As Single = 3.3        'Centímetros
    Private Const alto_Pasaporte As Single = 4.75    'Centímetros

    'Pasaporte Español (PSESPANTIGUOPASAPORTE)
    Private Const x_PasaporteESPAntiguo As Single = 0.8          'Centímetros
    ''' <summary>
    ''' Chosen by front-side type, not country code, and only after the listed codes fail. It leaves
    ''' 7.9 - 3.4 = 4.5 cm below the photo, more than the 3.8 cm test in the generic signature
    ''' branch, so that branch places the signature below the photo.
    ''' </summary>
    Private Const y_restantePasaporteESPAntiguo As Single = 7.9        'Centímetros (a partir de la última línea del MRZ)
    Private Const ancho_PasaporteESPAntiguo As Single = 2.9     'Centímetros
    Private Const alto_PasaporteESPAntiguo As Single = 3.4    'Centímetros

    'Pasaporte Ecuatoriano (PSECUPASAPORTE)
    Private Const x_PasaporteECU As Single = 0.3     'Centímetros
    ''' <summary>
    ''' At 300 dpi on a 1500-pixel-high scan, the Ecuadorian photo top is CInt((12.7 - 7.85) / 2.54
    ''' * 300) = CInt(572.8) = 573 pixels.
    ''' </summary>
    Private Const y_restantePasaporteECU As Single = 7.85           'Centímetros (a partir de la última línea del MRZ)
    Private Const ancho_PasaporteECU As Single = 3.25        'Centímetros
    Private Const alto_PasaporteECU As Single = 4.05    'Centímetros

    'Firma Pasaporte Ecuatoriano
    Private Const y_restanteFirmaPasaporteECU As Single = 3.8        'Centímetros (a partir de la última línea del MRZ)
    ''' <summary>
    ''' Signature starting almost at the left edge (0.1 cm, 12 pixels at 300 dpi), 3.8 cm above the
    ''' bottom edge and 3.4 by 1.15 cm in size.
    ''' </summary>
    Private Const x_FirmaPasaporteECU As Single = 0.1              'Centímetros
    Private Const ancho_FirmaPasaporteECU As Single = 3.4         'Centímetros
    Private Const alto_FirmaPasaporteECU As Single = 1.15          'Centímetros

    'Pasaporte Peruano (PSPERPASAPORTE)
    Private Const x_PasaportePER As Single = 0.95           'Centímetros
    ''' <summary>
    ''' The Peruvian photo is the furthest right of the passport photos (0.95 cm) and has the
    ''' smallest bottom gap (6.8 cm).
    ''' </summary>
    Private Const y_restantePasaportePER As Single = 6.8        'Centímetros (a partir de la última línea del MRZ)
    Private Const ancho_PasaportePER As Single = 3.3        'Centímetros
    Private Const alto_PasaportePER As Single = 4.75    'Centímetros

    'Firma Pasaporte Peruano
    Private Const y_restanteFirmaPasaportePER As Single = 3.55             'Centímetros (a partir de la última línea del MRZ)
    ''' <summary>
    ''' The Peruvian signature sits on the right: it starts at 5.3 cm and is 5 cm wide, ending 10.3
    ''' cm from the left edge.
    ''' </summary>
    Private Const x_FirmaPasaportePER As Single = 5.3              'Centímetros
    Private Const ancho_FirmaPasaportePER As Single = 5             'Centímetros
    Private Const alto_FirmaPasaportePER As Single = 1.32          'Centímetros

    'Pasaporte Neerlandes (PSNLDPASAPORTE)
    Private Const x_PasaporteNLD As Single = 0.3         'Centímetros
    ''' <summary>
    ''' At 300 dpi on a 1500-pixel scan, Y = CInt((12.7 - 7.75) / 2.54 * 300) = CInt(584.6) = 585,
    ''' and the height is CInt(531.5) = 531.
    ''' </summary>
    Private Const y_restantePasaporteNLD As Single = 7.75        'Centímetros (a partir de la última línea del MRZ)
    Private Const ancho_PasaporteNLD As Single = 3.3        'Centímetros
    Private Const alto_PasaporteNLD As Single = 4.5    'Centímetros

    'Firma Pasaporte Neerlandes
    Private Const y_restanteFirmaPasaporteNLD As Single = 3.84        'Centímetros (a partir de la última línea del MRZ)
    ''' <summary>
    ''' At 300 dpi the Dutch signature box is CInt(815.0) = 815 by CInt(177.2) = 177 pixels,
    ''' starting 0.9 cm from the left.
    ''' </summary>
    Private Const x_FirmaPasaporteNLD As Single = 0.9              'Centímetros
    Private Const ancho_FirmaPasaporteNLD As Single = 6.9         'Centímetros (*Antes Alto) - Correccion 29.11.2011
    Private Const alto_FirmaPasaporteNLD As Single = 1.5          'Centímetros (*Antes Ancho) - Correccion 29.11.2011

    'Pasaporte Turko (PSTURPASAPORTE)
    Private Const x_PasaporteTUR As Single = 0.3         'Centímetros
    ''' <summary>
    ''' Same width as the German photo (3.55 cm) but measured 7.77 cm up from the bottom edge
    ''' instead of 8.6.
    ''' </summary>
    Private Const y_restantePasaporteTUR As Single = 7.77       'Centímetros (a partir de la última línea del MRZ)
    Private Const ancho_PasaporteTUR As Single = 3.55        'Centímetros
    Private Const alto_PasaporteTUR As Single = 4.5    'Centímetros

    'Firma Pasaporte Turko
    Private Const y_restanteFirmaPasaporteTUR As Single = 4.25        'Centímetros (a partir de la última línea del MRZ)
    ''' <summary>
    ''' Starts 8 cm in (CInt(944.9) = 945 pixels at 300 dpi) and ends at 11.45 cm (about 1352
    ''' pixels), so the scan must be at least that wide.
    ''' </summary>
    Private Const x_FirmaPasaporteTUR As Single = 8              'Centímetros
    Private Const ancho_FirmaPasaporteTUR As Single = 3.45         'Centímetros
    Private Const alto_FirmaPasaporteTUR As Single = 1          'Centímetros


    'Pasaporte Chileno (PSCHLPAPASAPORTE) ::Correccion 06.07.2012
    Private Const x_PasaporteCHL As Single = 0.6         'Centímetros
    ''' <summary>
    ''' At 300 dpi the Chilean photo is CInt(342.5) = 343 by CInt(460.6) = 461 pixels, starting 0.6
    ''' cm from the left.
    ''' </summary>
    Private Const y_restantePasaporteCHL As Single = 7.65       'Centímetros (a partir de la última línea del MRZ)
    Private Const ancho_PasaporteCHL As Single = 2.9         'Centímetros
    Private Const alto_PasaporteCHL As Single = 3.9    'Centímetros

    'Firma Pasaporte Chileno
    Private Const y_restanteFirmaPasaporteCHL As Single = 3.85         'Centímetros (a partir de la última línea del MRZ)
    ''' <summary>
    ''' The Chilean signature starts 0.7 cm from the left, 3.85 cm above the bottom edge, and is 4.3
    ''' by 1.37 cm.
    ''' </summary>
    Private Const x_FirmaPasaporteCHL As Single = 0.7              'Centímetros
    Private Const ancho_FirmaPasaporteCHL As Single = 4.3         'Centímetros (*Antes Alto) - Correccion 29.11.2011
    Private Const alto_FirmaPasaporteCHL As Single = 1.37          'Centímetros (*Antes Ancho) - Correccion 29.11.2011

    'Pasaporte Argentino (PSARGPASAPORTE2010)
    Private Const x_PasaporteARG As Single = 0.8         'Centímetros
    ''' <summary>
    ''' The Argentinian photo starts 0.8 cm in and 6.9 cm above the bottom edge, and is 3.35 by 4.3
    ''' cm.
    ''' </summary>
    Private Const y_restantePasaporteARG As Single = 6.9       'Centímetros (a partir de la última línea del MRZ)
    Private Const ancho_PasaporteARG As Single = 3.35         'Centímetros
    Private Const alto_PasaporteARG As Single = 4.3    'Centímetros

    'Firma Pasaporte Argentino
    Private Const y_restanteFirmaPasaporteARG As Single = 4.1        'Centímetros (a partir de la última línea del MRZ)
    ''' <summary>
    ''' A narrow, tall signature on the right: 2.5 cm wide from 7.7 cm, and 1.53 cm high starting
    ''' 4.1 cm above the bottom edge.
    ''' </summary>
    Private Const x_FirmaPasaporteARG As Single = 7.7               'Centímetros
    Private Const ancho_FirmaPasaporteARG As Single = 2.5        'Centímetros (*Antes Alto) - Correccion 29.11.2011
    Private Const alto_FirmaPasaporteARG As Single = 1.53       'Centímetros (*Antes Ancho) - Correccion 29.11.2011

    'Firma Pasaporte Sueco
    Private Const y_restanteFirmaPasaporteSWE As Single = 3.65        'Centímetros (a partir de la última línea del MRZ)
    ''' <summary>
    ''' Only signature values exist for SWE. The Swedish photo is cut with the generic Pasaporte
    ''' rectangle, while the signature uses this box of 4.55 by 1.2 cm.
    ''' </summary>
    Private Const x_FirmaPasaporteSWE As Single = 6.9               'Centímetros
    Private Const ancho_FirmaPasaporteSWE As Single = 4.55         'Centímetros
    Private Const alto_FirmaPasaporteSWE As Single = 1.2           'Centímetros

#End Region


#Region "ID"

    ''' <summary>
    ''' Like the newer Lithuanian card, the old one has its photo on the right (5.5 cm in); the
    ''' rectangle is 2.4 by 3.2 cm.
    ''' </summary>
    Private Const x_IDLituaniaAntiguo As Single = 5.5      'Centímetros
    Private Const y_IDLituaniaAntiguo As Single = 1.5       'Centímetros
    Private Const ancho_IDLituaniaAntiguo As Single = 2.4     'Centímetros
    Private Const alto_IDLituaniaAntiguo As Single = 3.2    'Centímetros

    ''' <summary>
    ''' Only the photo uses this rectangle; for IDPolonia2015CaraA the signature function writes a
    ''' blank white image instead of cropping.
    ''' </summary>
    Private Const x_IDPolonia2015 As Single = 0.15
    Private Const y_IDPolonia2015 As Single = 1.6
    Private Const ancho_IDPolonia2015 As Single = 2.7
    Private Const alto_IDPolonia2015 As Single = 3.5

    ''' <summary>
    ''' At 300 dpi the Latvian crop is (30, 118) with size CInt(383.9) = 384 by CInt(460.6) = 461
    ''' pixels.
    ''' </summary>
    Private Const x_IDLetonia As Single = 0.25
    Private Const y_IDLetonia As Single = 1
    Private Const ancho_IDLetonia As Single = 3.25
    Private Const alto_IDLetonia As Single = 3.9

    ''' <summary>
    ''' Only the photo is cut for this type; ObtenerFirmaDNI returns early for IDItaliaCaraA without
    ''' writing a signature file.
    ''' </summary>
    Private Const x_IDItalia As Single = 0.14
    Private Const y_IDItalia As Single = 0.65
    Private Const ancho_IDItalia As Single = 2.4
    Private Const alto_IDItalia As Single = 2.88

    ''' <summary>
    ''' The narrowest ID photo: 1.77 cm, which is CInt(209.1) = 209 pixels at 300 dpi.
    ''' </summary>
    Private Const x_IDPeru As Single = 0.4
    Private Const y_IDPeru As Single = 0.8
    Private Const ancho_IDPeru As Single = 1.77
    Private Const alto_IDPeru As Single = 2.5

    ''' <summary>
    ''' At 300 dpi the Pakistani crop is (56, 124) with size CInt(250.4) = 250 by CInt(313.0) = 313
    ''' pixels.
    ''' </summary>
    Private Const x_IDPakistan As Single = 0.47
    Private Const y_IDPakistan As Single = 1.05
    Private Const ancho_IDPakistan As Single = 2.12
    Private Const alto_IDPakistan As Single = 2.65

    Private Const x_IDHungria As Single = 0.52
    Private Const y_IDHungria As Single = 1.91
    Private Const ancho_IDHungria As Single = 2.5
    Private Const alto_IDHungria As Single = 3.19

    Private Const x_IDMoldovia As Single = 1.1
    Private Const y_IDMoldovia As Single = 1.75
    Private Const ancho_IDMoldovia As Single = 2.82
    Private Const alto_IDMoldovia As Single = 3.5

    ''' <summary>
    ''' Values given to three decimals; at 300 dpi X = CInt(73.0) = 73 and Y = CInt(146.0) = 146.
    ''' </summary>
    Private Const x_IDArgentina As Single = 0.618
    Private Const y_IDArgentina As Single = 1.236
    Private Const ancho_IDArgentina As Single = 2.43
    Private Const alto_IDArgentina As Single = 2.98

    ''' <summary>
    ''' Close to the Argentine card (about 0.03 to 0.08 cm apart per value) but kept separate
    ''' because IDArgentinaExtranjeroCaraA has its own case.
    ''' </summary>
    Private Const x_IDArgentinaExtranjero As Single = 0.584
    Private Const y_IDArgentinaExtranjero As Single = 1.278
    Private Const ancho_IDArgentinaExtranjero As Single = 2.421
    Private Const alto_IDArgentinaExtranjero As Single = 2.904

    Private Const x_IDChile As Single = 0.296
    Private Const y_IDChile As Single = 1.355
    Private Const ancho_IDChile As Single = 2.345
    Private Const alto_IDChile As Single = 3.141

    Private Const x_IDCuba As Single = 0.855
    Private Const y_IDCuba As Single = 0.754
    Private Const ancho_IDCuba As Single = 2.743
    Private Const alto_IDCuba As Single = 2.98

    Private Const x_IDEcuador As Single = 0.491
    Private Const y_IDEcuador As Single = 1.312
    Private Const ancho_IDEcuador As Single = 2.176
    Private Const alto_IDEcuador As Single = 2.879

    ''' <summary>
    ''' Right-hand photo starting 5.309 cm in (627 pixels at 300 dpi); the newer IDEcuadorCaraA
    ''' photo is on the left.
    ''' </summary>
    Private Const x_IDEcuadorAntiguo As Single = 5.309
    Private Const y_IDEcuadorAntiguo As Single = 2.438
    Private Const ancho_IDEcuadorAntiguo As Single = 2.565
    Private Const alto_IDEcuadorAntiguo As Single = 3.175

    ''' <summary>
    ''' Right-hand photo starting 5.961 cm in and reaching 8.239 cm.
    ''' </summary>
    Private Const x_IDGuatemala As Single = 5.961
    Private Const y_IDGuatemala As Single = 1.82
    Private Const ancho_IDGuatemala As Single = 2.278
    Private Const alto_IDGuatemala As Single = 3.023

    ''' <summary>
    ''' Used only by the photo crop; the Honduran signature case creates a blank image.
    ''' </summary>
    Private Const x_IDHonduras As Single = 0.466
    Private Const y_IDHonduras As Single = 1.888
    Private Const ancho_IDHonduras As Single = 1.795
    Private Const alto_IDHonduras As Single = 2.32

    Private Const x_IDItalia2016 As Single = 0.466
    Private Const y_IDItalia2016 As Single = 1.516
    Private Const ancho_IDItalia2016 As Single = 2.396
    Private Const alto_IDItalia2016 As Single = 3.15

    Private Const x_IDLuxemburgo2014 As Single = 0.237
    Private Const y_IDLuxemburgo2014 As Single = 1.236
    Private Const ancho_IDLuxemburgo2014 As Single = 2.388
    Private Const alto_IDLuxemburgo2014 As Single = 3.056

    Private Const x_IDPaisesBajos2001 As Single = 5.647
    Private Const y_IDPaisesBajos2001 As Single = 1.101
    Private Const ancho_IDPaisesBajos2001 As Single = 2.159
    Private Const alto_IDPaisesBajos2001 As Single = 2.955

    Private Const x_IDParaguay As Single = 0.22
    Private Const y_IDParaguay As Single = 1.431
    Private Const ancho_IDParaguay As Single = 2.523
    Private Const alto_IDParaguay As Single = 3.31

    ''' <summary>
    ''' Starts 7.434 cm in and reaches 10.812 cm (about 1277 pixels at 300 dpi), so it needs a wide
    ''' scan.
    ''' </summary>
    Private Const x_IDPortugalAntiguo As Single = 7.434
    Private Const y_IDPortugalAntiguo As Single = 2.21
    Private Const ancho_IDPortugalAntiguo As Single = 3.378
    Private Const alto_IDPortugalAntiguo As Single = 3.344

    ''' <summary>
    ''' Width and height are both 2.608 cm, so this is the only square crop.
    ''' </summary>
    Private Const x_IDRepublicaDominicanaAntiguo As Single = 0.711
    Private Const y_IDRepublicaDominicanaAntiguo As Single = 0.381
    Private Const ancho_IDRepublicaDominicanaAntiguo As Single = 2.608
    Private Const alto_IDRepublicaDominicanaAntiguo As Single = 2.608

    ''' <summary>
    ''' Right-hand photo: at 300 dpi X = CInt(645.0) = 645, width CInt(354.0) = 354 and height
    ''' CInt(405.0) = 405 pixels.
    ''' </summary>
    Private Const x_IDVenezuela As Single = 5.461
    Private Const y_IDVenezuela As Single = 2.523
    Private Const ancho_IDVenezuela As Single = 2.997
    Private Const alto_IDVenezuela As Single = 3.429

#End Region

#Region "Permises"

    ''' <summary>
    ''' The furthest-out rectangle in the module: it ends 14.546 cm from the left and 9.5 cm from
    ''' the top (about 1718 by 1122 pixels at 300 dpi).
    ''' </summary>
    Private Const x_LicenciaConducir As Single = 12.057
    Private Const y_LicenciaConducir As Single = 5.842
    Private Const ancho_LicenciaConducir As Single = 2.489
    Private Const alto_LicenciaConducir As Single = 3.658

    ''' <summary>
    ''' From here the driving-licence groups are used only by the Extranjero branch, each by its
    ''' PConducir front type; they all start within 0.56 cm of the left edge.
    ''' </summary>
    Private Const x_PConducirAlemania As Single = 0.237
    Private Const y_PConducirAlemania As Single = 1.253
    Private Const ancho_PConducirAlemania As Single = 2.066
    Private Const alto_PConducirAlemania As Single = 2.743

    Private Const x_PConducirArmenia As Single = 0.254
    Private Const y_PConducirArmenia As Single = 1.389
    Private Const ancho_PConducirArmenia As Single = 2.151
    Private Const alto_PConducirArmenia As Single = 2.845

    ''' <summary>
    ''' Near the Paris licence values but a separate case: at 300 dpi this is CInt(228.0) = 228 by
    ''' CInt(288.0) = 288 pixels.
    ''' </summary>
    Private Const x_PConducirCapFrancia As Single = 0.237
    Private Const y_PConducirCapFrancia As Single = 1.431
    Private Const ancho_PConducirCapFrancia As Single = 1.93
    Private Const alto_PConducirCapFrancia As Single = 2.438

    Private Const x_PConducirFrancia As Single = 0.22
    Private Const y_PConducirFrancia As Single = 1.16
    Private Const ancho_PConducirFrancia As Single = 1.947
    Private Const alto_PConducirFrancia As Single = 2.515

    ''' <summary>
    ''' The Italian licence photo is almost square: 1.998 by 2.1 cm, 236 by 248 pixels at 300 dpi.
    ''' </summary>
    Private Const x_PConducirItalia As Single = 0.279
    Private Const y_PConducirItalia As Single = 1.609
    Private Const ancho_PConducirItalia As Single = 1.998
    Private Const alto_PConducirItalia As Single = 2.1

    Private Const x_PConducirPaisesBajos As Single = 0.559
    Private Const y_PConducirPaisesBajos As Single = 1.304
    Private Const ancho_PConducirPaisesBajos As Single = 1.998
    Private Const alto_PConducirPaisesBajos As Single = 2.726

    Private Const x_PConducirReinoUnido As Single = 0.483
    Private Const y_PConducirReinoUnido As Single = 1.253
    Private Const ancho_PConducirReinoUnido As Single = 1.863
    Private Const alto_PConducirReinoUnido As Single = 2.523

    Private Const x_PConducirSuecia As Single = 0.432
    Private Const y_PConducirSuecia As Single = 1.321
    Private Const ancho_PConducirSuecia As Single = 1.88
    Private Const alto_PConducirSuecia As Single = 2.608

    ''' <summary>
    ''' The largest licence photo: 2.515 by 3.2 cm, starting 1.151 cm from the top.
    ''' </summary>
    Private Const x_PConducirSuiza As Single = 0.288
    Private Const y_PConducirSuiza As Single = 1.151
    Private Const ancho_PConducirSuiza As Single = 2.515
    Private Const alto_PConducirSuiza As Single = 3.2

#End Region

#Region "Permisos de Residencia"

    ''' <summary>
    ''' At 300 dpi the Belgian residence-permit crop is (38, 236) with size 295 by 375 pixels.
    ''' </summary>
    Private Const x_PResidenciaBelgica As Single = 0.322
    Private Const y_PResidenciaBelgica As Single = 1.998
    Private Const ancho_PResidenciaBelgica As Single = 2.498
    Private Const alto_PResidenciaBelgica As Single = 3.175

    ''' <summary>
    ''' At 300 dpi the French residence-permit crop is (16, 234) with size CInt(261.0) = 261 by
    ''' CInt(323.0) = 323 pixels.
    ''' </summary>
    Private Const x_PResidenciaFrancia As Single = 0.135
    Private Const y_PResidenciaFrancia As Single = 1.981
    Private Const ancho_PResidenciaFrancia As Single = 2.21
    Private Const alto_PResidenciaFrancia As Single = 2.735

#End Region

    ''' <summary>
    ''' Used for the card-format Irish passport, which goes through the Extranjero branch like an ID
    ''' card rather than the Pasaporte branch, so no bottom-edge offset applies.
    ''' </summary>
    Private Const x_PasaporteIrlandaTarjeta As Single = 0.339
    Private Const y_PasaporteIrlandaTarjeta As Single = 1.041
    Private Const ancho_PasaporteIrlandaTarjeta As Single = 2.405
    Private Const alto_PasaporteIrlandaTarjeta As Single = 3.158


    ''' <summary>
    ''' At 300 dpi X = CInt(47.0) = 47, Y = CInt(154.0) = 154, width CInt(242.9) = 243 and height
    ''' CInt(324.0) = 324 pixels.
    ''' </summary>
    Private Const x_PConducirPaisesBajosAntiguo As Single = 0.398
    Private Const y_PConducirPaisesBajosAntiguo As Single = 1.304
    Private Const ancho_PConducirPaisesBajosAntiguo As Single = 2.057
    Private Const alto_PConducirPaisesBajosAntiguo As Single = 2.743

#Region "Variables y Constantes Módulo"

    'Carpeta donde se almacenaran las Fotos y las Firmas obtenidas
    Friend Const sCarpetaFotoFirmas As String = "FotoFirma\"

    ''' <summary>
    ''' Last passport photo rectangle in pixels, written only by the Pasaporte case of
    ''' ObtenerFotoDNI and read by the generic passport signature case. It is never reset: before
    ''' any passport photo it is all zeros, and afterwards it holds the previous passport's values.
    ''' </summary>
    Private rectPasaporte As New Rectangle

#End Region

#Region "Foto"

    ''' <summary>
    ''' Clones the front image, fixes the resolution, crops one rectangle chosen by document type,
    ''' restores the clone's resolution and saves it as a JPEG. On success it writes the path to
    ''' DocLeido.RutaImagenFoto and returns Correcto. On any exception it returns General with the
    ''' message, releases the clone and leaves the path unchanged. ImageIDCaraA itself is never
    ''' modified.
    ''' </summary>
    Public Function ObtenerFotoDNI(ByRef DocLeido As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer) As Resultado
        ' Starts as Correcto; only the Catch block changes the code, so every type without a crop
        ' case still reports success.
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto

        ' Stays 0 until the clone exists; the Catch block relies on that to know whether there is
        ' an image to release.
        Dim imageID As Integer
        Dim sRutaFoto As String = ""

        Try
            'Se Obtiene la Ruta de la Carpeta del Almacen 
            If (String.IsNullOrEmpty(DocLeido.RutaImagenAnverso)) Then
                ' With no front-image path the folder is the configured temporary one. The file
                ' name part is then empty, so the photo is saved as _FOTO.jpg and every such call
                ' reuses that name.
                sRutaFoto = Configuracion.Configuracion.RutaCarpetaTemporal() & sCarpetaFotoFirmas

            Else
                ' Places FotoFirma beside the scanned front image; the trailing backslash in
                ' sCarpetaFotoFirmas lets the file name be appended directly.
                sRutaFoto = Path.GetDirectoryName(DocLeido.RutaImagenAnverso) & "\" & sCarpetaFotoFirmas

            End If

            'Si no existe se crea
            If Not (FileIO.FileSystem.DirectoryExists(sRutaFoto)) Then
                FileIO.FileSystem.CreateDirectory(sRutaFoto)

            End If

            'Se Agrega el Nombre de la Imagen
            sRutaFoto &= IO.Path.GetFileNameWithoutExtension(DocLeido.RutaImagenAnverso) & "_FOTO.jpg"

            ' All resolution changes and crops below act on this clone, so the caller's
            ' ImageIDCaraA stays intact for the signature step that follows.
            imageID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)

            'Se Resetea el ROI
            oGdPictureImaging.ResetROI()

            ' Only the DNI case assigns these; every other case reads its constants directly.
            Dim dX As Single
            Dim dY As Single

            'Correccion de distorsion DPIs
            Dim ImagenA_DPI_Horizontal_OCR As Single = oGdPictureImaging.GetHorizontalResolution(imageID)
            ' The resolution as loaded, kept so it can be written back to the clone before saving.
            Dim ImagenA_DPI_Vertical_OCR As Single = oGdPictureImaging.GetVerticalResolution(imageID)

            ' When glImagenA_DPIOriginales is neither 300 nor 200, each axis whose resolution
            ' differs is overwritten with it. Example: a scan reporting 96 dpi with
            ' glImagenA_DPIOriginales = 150 becomes 150, so x_DNI = 0.63 cm maps to CInt(37.2) =
            ' 37 pixels instead of 24.
            If (glImagenA_DPIOriginales <> 300 AndAlso glImagenA_DPIOriginales <> 200) Then

                If (ImagenA_DPI_Horizontal_OCR <> glImagenA_DPIOriginales) Then
                    oGdPictureImaging.SetHorizontalResolution(imageID, glImagenA_DPIOriginales)

                End If

                If (ImagenA_DPI_Vertical_OCR <> glImagenA_DPIOriginales) Then
                    oGdPictureImaging.SetVerticalResolution(imageID, glImagenA_DPIOriginales)

                End If

            End If

            ' The resolution after any override; every centimetre-to-pixel conversion below uses
            ' these two values.
            Dim ImagenA_DPI_Horizontal_DataMatrix As Single = oGdPictureImaging.GetHorizontalResolution(imageID)
            Dim ImagenA_DPI_Vertical_Datamatrix As Single = oGdPictureImaging.GetVerticalResolution(imageID)

            ' There is no Case Else: a type not listed here skips cropping and the whole clone is
            ' saved as the photo.
            Select Case DocLeido.TipoDeDocumento
                ' With dAnchoCentimetros = 8.0 and dAltoCentimetros = 5.0 at 300 dpi, the crop
                ' starts at CInt(20.1) = 20 and CInt(105.1) = 105 pixels. Outside the strict
                ' ranges 7.2–8.3 and 4.2–5.19 it starts at CInt(74.4) = 74 and 150.
                Case ntnTipoDocumento.DNI

                    'Obtener la foto del DNI
                    If (dAnchoCentimetros > 7.2F AndAlso dAnchoCentimetros < 8.3) Then
                        dX = 0.17
                    Else
                        dX = x_DNI
                    End If

                    If (dAltoCentimetros > 4.2F AndAlso dAltoCentimetros < 5.19) Then
                        dY = 0.89
                    Else
                        dY = y_DNI
                    End If

                    ' Pixel = cm / 2.54 * dpi, rounded by CInt. CInt rounds to the nearest integer
                    ' and sends exact halves to the even one, so 374.5 would become 374.
                    oGdPictureImaging.Crop(imageID, CInt(dX / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(dY / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                    CInt(ancho_DNI / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_DNI / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                ' Example at 300 dpi: the left edge is 674.4 pixels and the rectangle would end at
                ' 999.2. On a 980-pixel-wide image the width becomes CInt(980 - 674.4 - 3) =
                ' CInt(302.6) = 303, leaving a 3-pixel margin to the edge.
                Case ntnTipoDocumento.eDNI

                    'Obtener la foto del e-DNI
                    If ((x_eDNI / 2.54 * oGdPictureImaging.GetHorizontalResolution(imageID)) + ancho_eDNI / 2.54 * oGdPictureImaging.GetHorizontalResolution(imageID)) > oGdPictureImaging.GetWidth(imageID) Then

                        oGdPictureImaging.Crop(imageID, CInt(x_eDNI / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_eDNI / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                        CInt(oGdPictureImaging.GetWidth(imageID) - (x_eDNI / 2.54 * ImagenA_DPI_Horizontal_DataMatrix) - 3), CInt(alto_eDNI / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                    Else

                        oGdPictureImaging.Crop(imageID, CInt(x_eDNI / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_eDNI / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                        CInt(ancho_eDNI / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_eDNI / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                    End If

                ' Rectangle from x_PResidencia group; the same constants serve two Extranjero
                ' front types further down.
                Case ntnTipoDocumento.PermisoResidencia
                    'Obtener la foto del Permiso de Residencia
                    oGdPictureImaging.Crop(imageID, CInt(x_PResidencia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PResidencia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                        CInt(ancho_PResidencia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PResidencia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                Case ntnTipoDocumento.NIEAntiguo
                    oGdPictureImaging.Crop(imageID, CInt(x_NieAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_NieAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                           CInt(ancho_NieAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_NieAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                Case ntnTipoDocumento.NIE
                    'Obtener la foto del NIE
                    oGdPictureImaging.Crop(imageID, CInt(x_Nie / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_Nie / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                        CInt(ancho_Nie / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_Nie / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                ' StartsWith is called on OcrB directly, so a Nothing OcrB throws and the method
                ' returns EResultado.General with no photo saved.
                Case ntnTipoDocumento.PermisoConducir
                    'Obtener la foto de los diferentes tipos de Permisos de Conducir
                    If (DocLeido.OcrB.StartsWith("3.")) Then
                        'Obtener foto Permiso de Conducir Extranjero
                        oGdPictureImaging.Crop(imageID, CInt(x_PConducirExtranjero / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirExtranjero / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                            CInt(ancho_PConducirExtranjero / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirExtranjero / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                    ElseIf (DocLeido.OcrB.StartsWith("4.")) Then
                        'Obtener foto Permiso de Conducir Extranjero Frances
                        oGdPictureImaging.Crop(imageID, CInt(x_PConducirExtranjeroFrances / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirExtranjeroFrances / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                           CInt(ancho_PConducirExtranjeroFrances / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirExtranjeroFrances / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                    Else
                        oGdPictureImaging.Crop(imageID, CInt(x_PConducirNacional / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirNacional / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                    CInt(ancho_PConducirNacional / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirNacional / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                    End If

                Case ntnTipoDocumento.DNIAntiguo

                    'Obtener la foto del DNI
                    oGdPictureImaging.Crop(imageID, CInt(x_DniAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_DniAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                            CInt(ancho_DniAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_DniAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                Case ntnTipoDocumento.eDNI30
                    oGdPictureImaging.Crop(imageID, CInt(x_eDNI30 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_eDNI30 / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                            CInt(ancho_eDNI30 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_eDNI30 / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                ' Uses the full ePResidencia rectangle, including its 3.9 cm height.
                Case ntnTipoDocumento.ePermisoResidencia
                    oGdPictureImaging.Crop(imageID, CInt(x_ePResidencia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_ePResidencia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                            CInt(ancho_ePResidencia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_ePResidencia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                ' Same left, top and width as ePermisoResidencia; only the height is a fixed 3.65
                ' cm.
                Case ntnTipoDocumento.eDNI40
                    oGdPictureImaging.Crop(imageID, CInt(x_ePResidencia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_ePResidencia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                            CInt(ancho_ePResidencia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(3.65 / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                ' Chooses by the front-side type. This inner Select also has no Case Else, so an
                ' unlisted front type saves the uncropped image.
                Case ntnTipoDocumento.Extranjero
                    'Obtener la foto del Documento de Identidad Extranjero
                    Select Case DocLeido.TipoDeDocumentoAnverso
                        Case ntnTipoCarasDocumento.IDAlemaniaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDAlemania / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDAlemania / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                   CInt(ancho_IDAlemania / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDAlemania / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDBelgicaCaraA, ntnTipoCarasDocumento.IDBelgicaMenoresCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDBelgica / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDBelgica / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                   CInt(ancho_IDBelgica / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDBelgica / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDPortugalCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDPortugal / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDPortugal / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                  CInt(ancho_IDPortugal / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDPortugal / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDRumaniaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDRumania / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDRumania / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDRumania / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDRumania / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDAlemaniaAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDAlemaniaAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                  CInt(ancho_IDAlemaniaAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDAlemaniaAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDAustriaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDAustria / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDAustria / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDAustria / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDAustria / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDBulgariaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDBulgaria / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDBulgaria / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                   CInt(ancho_IDBulgaria / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDBulgaria / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDBulgariaAntiguoCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDBulgariaAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDBulgariaAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDBulgariaAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDBulgariaAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDChequiaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDChequia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDChequia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDChequia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDChequia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDEslovaquiaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDEslovaquia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDEslovaquia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                  CInt(ancho_IDEslovaquia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDEslovaquia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDEsloveniaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDEslovenia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDEslovenia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDEslovenia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDEslovenia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDEstoniaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDEstonia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDEstonia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDEstonia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDEstonia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDFinlandiaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDFinlandia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDFinlandia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDFinlandia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDFinlandia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDFranciaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDFrancia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDFrancia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDFrancia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDFrancia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDLituaniaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDLituania / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDLituania / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDLituania / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDLituania / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDLuxemburgoCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDLuxemburgo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDLuxemburgo / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                  CInt(ancho_IDLuxemburgo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDLuxemburgo / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDMaltaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDMalta / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDMalta / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDMalta / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDMalta / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDPaisesBajosCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDPaisesBajos / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDPaisesBajos / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDPaisesBajos / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDPaisesBajos / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDPaisesBajosModelo011CaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDPaisesBajosModelo011 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDPaisesBajosModelo011 / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDPaisesBajosModelo011 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDPaisesBajosModelo011 / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDPaisesBajosAntiguoCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDPaisesBajosAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDPaisesBajosAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDPaisesBajosAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDPaisesBajosAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDPoloniaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDPolonia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDPolonia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDPolonia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDPolonia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDSueciaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDSuecia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDSuecia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                  CInt(ancho_IDSuecia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDSuecia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDSuizaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDSuiza / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDSuiza / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDSuiza / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDSuiza / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDColombiaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDColombia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDColombia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDColombia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDColombia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        ' Both residence-permit front types reuse the national PermisoResidencia
                        ' rectangle rather than their own.
                        Case ntnTipoCarasDocumento.PermisoResidenciaItaliaCaraA, ntnTipoCarasDocumento.PermisoResidenciaLituaniaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PResidencia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PResidencia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                   CInt(ancho_PResidencia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PResidencia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDLituaniaAntiguoCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDLituaniaAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDLituaniaAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDLituaniaAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDLituaniaAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDPolonia2015CaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDPolonia2015 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDPolonia2015 / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDPolonia2015 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDPolonia2015 / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDLetoniaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDLetonia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDLetonia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDLetonia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDLetonia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDItaliaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDItalia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDItalia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDItalia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDItalia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDPeruCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDPeru / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDPeru / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                   CInt(ancho_IDPeru / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDPeru / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDPakistanCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDPakistan / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDPakistan / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                   CInt(ancho_IDPakistan / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDPakistan / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDHungriaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDHungria / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDHungria / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDHungria / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDHungria / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDMoldoviaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDMoldovia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDMoldovia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDMoldovia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDMoldovia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDArgentinaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDArgentina / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDArgentina / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDArgentina / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDArgentina / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDArgentinaExtranjeroCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDArgentinaExtranjero / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDArgentinaExtranjero / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDArgentinaExtranjero / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDArgentinaExtranjero / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDChileCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDChile / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDChile / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDChile / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDChile / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDCubaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDCuba / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDCuba / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                   CInt(ancho_IDCuba / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDCuba / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDEcuadorCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDEcuador / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDEcuador / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                  CInt(ancho_IDEcuador / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDEcuador / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDEcuadorAntiguoCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDEcuadorAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDEcuadorAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDEcuadorAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDEcuadorAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDGuatemalaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDGuatemala / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDGuatemala / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                 CInt(ancho_IDGuatemala / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDGuatemala / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDHondurasCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDHonduras / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDHonduras / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                  CInt(ancho_IDHonduras / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDHonduras / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDItalia2016CaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDItalia2016 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDItalia2016 / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_IDItalia2016 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDItalia2016 / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDLuxemburgo2014CaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDLuxemburgo2014 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDLuxemburgo2014 / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_IDLuxemburgo2014 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDLuxemburgo2014 / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDPaisesBajos2001CaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDPaisesBajos2001 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDPaisesBajos2001 / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_IDPaisesBajos2001 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDPaisesBajos2001 / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDParaguayCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDParaguay / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDParaguay / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_IDParaguay / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDParaguay / 2.54 * ImagenA_DPI_Vertical_Datamatrix))


                        Case ntnTipoCarasDocumento.IDPortugalAntiguoCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDPortugalAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDPortugalAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_IDPortugalAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDPortugalAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDRepublicaDominicanaAntiguoCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDRepublicaDominicanaAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDRepublicaDominicanaAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_IDRepublicaDominicanaAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDRepublicaDominicanaAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.IDVenezuelaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_IDVenezuela / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_IDVenezuela / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_IDVenezuela / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_IDVenezuela / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.LicenciaConducirCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_LicenciaConducir / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_LicenciaConducir / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                CInt(ancho_LicenciaConducir / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_LicenciaConducir / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.PConducirAlemaniaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PConducirAlemania / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirAlemania / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_PConducirAlemania / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirAlemania / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.PConducirArmeniaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PConducirArmenia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirArmenia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_PConducirArmenia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirArmenia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))


                        Case ntnTipoCarasDocumento.PConducirCapFranciaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PConducirCapFrancia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirCapFrancia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_PConducirCapFrancia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirCapFrancia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.PConducirFranciaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PConducirFrancia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirFrancia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_PConducirFrancia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirFrancia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.PConducirItaliaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PConducirItalia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirItalia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_PConducirItalia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirItalia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.PConducirPaisesBajosCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PConducirPaisesBajos / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirPaisesBajos / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_PConducirPaisesBajos / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirPaisesBajos / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.PConducirPaisesBajosAntiguoCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PConducirPaisesBajosAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirPaisesBajosAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                               CInt(ancho_PConducirPaisesBajosAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirPaisesBajosAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.PConducirReinoUnidoCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PConducirReinoUnido / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirReinoUnido / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_PConducirReinoUnido / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirReinoUnido / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.PConducirSueciaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PConducirSuecia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirSuecia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_PConducirSuecia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirSuecia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.PConducirSuizaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PConducirSuiza / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PConducirSuiza / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_PConducirSuiza / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PConducirSuiza / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.PResidenciaBelgicaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PResidenciaBelgica / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PResidenciaBelgica / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_PResidenciaBelgica / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PResidenciaBelgica / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.PResidenciaFranciaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PResidenciaFrancia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PResidenciaFrancia / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                                CInt(ancho_PResidenciaFrancia / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PResidenciaFrancia / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        Case ntnTipoCarasDocumento.PasaporteIrlandaTarjetaCaraA
                            oGdPictureImaging.Crop(imageID, CInt(x_PasaporteIrlandaTarjeta / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(y_PasaporteIrlandaTarjeta / 2.54 * ImagenA_DPI_Vertical_Datamatrix), _
                                                   CInt(ancho_PasaporteIrlandaTarjeta / 2.54 * ImagenA_DPI_Horizontal_DataMatrix), CInt(alto_PasaporteIrlandaTarjeta / 2.54 * ImagenA_DPI_Vertical_Datamatrix))

                        ' For the unrecognised foreign type,
                        ' ModObtenerFotoFaceDetection.ObtenerRectanguloImagen is given a bitmap of
                        ' the clone, and the crop uses the rectangle it returns instead of fixed
                        ' constants.
                        Case ntnTipoCarasDocumento.ExtranjeroA
                            'Obtener la Mejor Foto en Face-Detection
                            Dim rectFoto As Rectangle = ModObtenerFotoFaceDetection.ObtenerRectanguloImagen(oGdPictureImaging.GetBitmapFromGdPictureImage(imageID), False)
                            'Se Recorta
                            oGdPictureImaging.Crop(imageID, rectFoto.X, rectFoto.Y, rectFoto.Width, rectFoto.Height)

                    End Select

                ' Country codes are compared as exact, case-sensitive strings in this order; the
                ' old Spanish check by front type runs only after every listed code fails. Each
                ' branch also stores its rectangle in rectPasaporte for the signature step.
                Case ntnTipoDocumento.Pasaporte

                    'Obtener la foto del Pasaporte
                    If (DocLeido.CodigoPais = "USA") Then

                        rectPasaporte.X = CInt((x_PasaporteUSA / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        ' Y = height in cm minus 7 cm, converted back to pixels; this equals
                        ' height - 7 / 2.54 * dpi. At 300 dpi with a 1500-pixel scan: 12.7 - 7 =
                        ' 5.7 cm, giving Y = CInt(673.2) = 673; X = 53, width 407, height 555.
                        rectPasaporte.Y = CInt(((oGdPictureImaging.GetHeight(imageID) / ImagenA_DPI_Vertical_Datamatrix * 2.54) - 7) / 2.54 * ImagenA_DPI_Vertical_Datamatrix)
                        rectPasaporte.Width = CInt((ancho_PasaporteUSA / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Height = CInt((alto_PasaporteUSA / 2.54) * ImagenA_DPI_Vertical_Datamatrix)

                        oGdPictureImaging.Crop(imageID, rectPasaporte.X, rectPasaporte.Y, rectPasaporte.Width, rectPasaporte.Height)

                    ElseIf (DocLeido.CodigoPais = "DEU") Then

                        rectPasaporte.X = CInt((x_PasaporteDEU / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)

                        ' 8.6 cm is 1015.7 pixels at 300 dpi. A 1000-pixel-high scan gets Y = 0; a
                        ' 1200-pixel one gets CInt(1200 - 1015.7) = 184.
                        If (oGdPictureImaging.GetHeight(imageID) >= y_restantePasaporteDEU / 2.54 * ImagenA_DPI_Vertical_Datamatrix) Then

                            rectPasaporte.Y = (CInt(((oGdPictureImaging.GetHeight(imageID) / ImagenA_DPI_Vertical_Datamatrix * 2.54) - y_restantePasaporteDEU) / 2.54 * ImagenA_DPI_Vertical_Datamatrix))
                        Else
                            rectPasaporte.Y = 0
                        End If

                        rectPasaporte.Width = (CInt((ancho_PasaporteDEU / 2.54) * ImagenA_DPI_Horizontal_DataMatrix))
                        rectPasaporte.Height = (CInt((alto_PasaporteDEU / 2.54) * ImagenA_DPI_Vertical_Datamatrix))

                        oGdPictureImaging.Crop(imageID, rectPasaporte.X, rectPasaporte.Y, rectPasaporte.Width, rectPasaporte.Height)

                    ElseIf (DocLeido.CodigoPais = "ECU") Then
                        rectPasaporte.X = CInt((x_PasaporteECU / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Y = CInt(((oGdPictureImaging.GetHeight(imageID) / ImagenA_DPI_Vertical_Datamatrix * 2.54) - y_restantePasaporteECU) / 2.54 * ImagenA_DPI_Vertical_Datamatrix)
                        rectPasaporte.Width = CInt((ancho_PasaporteECU / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Height = CInt((alto_PasaporteECU / 2.54) * ImagenA_DPI_Vertical_Datamatrix)

                        oGdPictureImaging.Crop(imageID, rectPasaporte.X, rectPasaporte.Y, rectPasaporte.Width, rectPasaporte.Height)

                    ElseIf (DocLeido.CodigoPais = "PER") Then
                        rectPasaporte.X = CInt((x_PasaportePER / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Y = CInt(((oGdPictureImaging.GetHeight(imageID) / ImagenA_DPI_Vertical_Datamatrix * 2.54) - y_restantePasaportePER) / 2.54 * ImagenA_DPI_Vertical_Datamatrix)
                        rectPasaporte.Width = CInt((ancho_PasaportePER / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Height = CInt((alto_PasaportePER / 2.54) * ImagenA_DPI_Vertical_Datamatrix)

                        oGdPictureImaging.Crop(imageID, rectPasaporte.X, rectPasaporte.Y, rectPasaporte.Width, rectPasaporte.Height)

                    ElseIf (DocLeido.CodigoPais = "NLD") Then

                        rectPasaporte.X = CInt((x_PasaporteNLD / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Y = CInt(((oGdPictureImaging.GetHeight(imageID) / ImagenA_DPI_Vertical_Datamatrix * 2.54) - y_restantePasaporteNLD) / 2.54 * ImagenA_DPI_Vertical_Datamatrix)
                        rectPasaporte.Width = CInt((ancho_PasaporteNLD / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Height = CInt((alto_PasaporteNLD / 2.54) * ImagenA_DPI_Vertical_Datamatrix)

                        oGdPictureImaging.Crop(imageID, rectPasaporte.X, rectPasaporte.Y, rectPasaporte.Width, rectPasaporte.Height)

                    ElseIf (DocLeido.CodigoPais = "TUR") Then
                        rectPasaporte.X = CInt((x_PasaporteTUR / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Y = CInt(((oGdPictureImaging.GetHeight(imageID) / ImagenA_DPI_Vertical_Datamatrix * 2.54) - y_restantePasaporteTUR) / 2.54 * ImagenA_DPI_Vertical_Datamatrix)
                        rectPasaporte.Width = CInt((ancho_PasaporteTUR / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Height = CInt((alto_PasaporteTUR / 2.54) * ImagenA_DPI_Vertical_Datamatrix)

                        oGdPictureImaging.Crop(imageID, rectPasaporte.X, rectPasaporte.Y, rectPasaporte.Width, rectPasaporte.Height)

                    ElseIf (DocLeido.CodigoPais = "CHL") Then
                        rectPasaporte.X = CInt((x_PasaporteCHL / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Y = CInt(((oGdPictureImaging.GetHeight(imageID) / ImagenA_DPI_Vertical_Datamatrix * 2.54) - y_restantePasaporteCHL) / 2.54 * ImagenA_DPI_Vertical_Datamatrix)
                        rectPasaporte.Width = CInt((ancho_PasaporteCHL / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Height = CInt((alto_PasaporteCHL / 2.54) * ImagenA_DPI_Vertical_Datamatrix)

                        oGdPictureImaging.Crop(imageID, rectPasaporte.X, rectPasaporte.Y, rectPasaporte.Width, rectPasaporte.Height)

                    ElseIf (DocLeido.CodigoPais = "ARG") Then
                        rectPasaporte.X = CInt((x_PasaporteARG / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Y = CInt(((oGdPictureImaging.GetHeight(imageID) / ImagenA_DPI_Vertical_Datamatrix * 2.54) - y_restantePasaporteARG) / 2.54 * ImagenA_DPI_Vertical_Datamatrix)
                        rectPasaporte.Width = CInt((ancho_PasaporteARG / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Height = CInt((alto_PasaporteARG / 2.54) * ImagenA_DPI_Vertical_Datamatrix)

                        oGdPictureImaging.Crop(imageID, rectPasaporte.X, rectPasaporte.Y, rectPasaporte.Width, rectPasaporte.Height)

                    ElseIf (DocLeido.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.PasaporteEspanolAntiguo) Then

                        ' Also fills rectPasaporte. Its 4.5 cm gap below the photo sends the
                        ' generic signature to its below-the-photo branch.
                        rectPasaporte.X = CInt(x_PasaporteESPAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Y = CInt(((oGdPictureImaging.GetHeight(imageID) / ImagenA_DPI_Vertical_Datamatrix * 2.54) - y_restantePasaporteESPAntiguo) / 2.54 * ImagenA_DPI_Vertical_Datamatrix)
                        rectPasaporte.Width = CInt(ancho_PasaporteESPAntiguo / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Height = CInt(alto_PasaporteESPAntiguo / 2.54 * ImagenA_DPI_Vertical_Datamatrix)

                        oGdPictureImaging.Crop(imageID, rectPasaporte.X, rectPasaporte.Y, rectPasaporte.Width, rectPasaporte.Height)

                    Else

                        ' Fallback for every other passport. At 300 dpi on a 1500-pixel scan, Y =
                        ' CInt(649.6) = 650, the height is 561 and rectPasaporte.Bottom is 1211.
                        rectPasaporte.X = CInt((x_Pasaporte / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)

                        rectPasaporte.Y = CInt(((oGdPictureImaging.GetHeight(imageID) / ImagenA_DPI_Vertical_Datamatrix * 2.54) - y_restantePasaporte) / 2.54 * ImagenA_DPI_Vertical_Datamatrix)

                        rectPasaporte.Width = CInt((ancho_Pasaporte / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        rectPasaporte.Height = CInt((alto_Pasaporte / 2.54) * ImagenA_DPI_Vertical_Datamatrix)

                        oGdPictureImaging.Crop(imageID, rectPasaporte.X, rectPasaporte.Y, rectPasaporte.Width, rectPasaporte.Height)

                    End If
                ' As with ExtranjeroA, the crop comes entirely from face detection on the clone.
                Case ntnTipoDocumento.Desconocido

                    'Obtener la Mejor Foto en Face-Detection
                    Dim rectFoto As Rectangle = ModObtenerFotoFaceDetection.ObtenerRectanguloImagen(oGdPictureImaging.GetBitmapFromGdPictureImage(imageID), False)

                    'Se Recorta
                    oGdPictureImaging.Crop(imageID, rectFoto.X, rectFoto.Y, rectFoto.Width, rectFoto.Height)

            End Select

            ' Writes back the loaded resolution only when the override changed it, so the saved
            ' JPEG carries the original values.
            If (ImagenA_DPI_Horizontal_DataMatrix <> ImagenA_DPI_Horizontal_OCR) Then
                oGdPictureImaging.SetHorizontalResolution(imageID, ImagenA_DPI_Horizontal_OCR)
            End If

            If (ImagenA_DPI_Vertical_Datamatrix <> ImagenA_DPI_Vertical_OCR) Then
                oGdPictureImaging.SetVerticalResolution(imageID, ImagenA_DPI_Vertical_OCR)
            End If

            'Se Guarda la Imagen
            oGdPictureImaging.SaveAsJPEG(imageID, sRutaFoto, 75)
            ' After releasing the clone, imageID is zeroed so the Catch block cannot release the
            ' same image a second time if a later line throws.
            oGdPictureImaging.ReleaseGdPictureImage(imageID)
            imageID = 0
            ' Set only after a successful save, so a failed call leaves any earlier photo path in
            ' place.
            DocLeido.RutaImagenFoto = sRutaFoto

        Catch ex As Exception
            ' Any failure (folder, cloning, cropping, face detection or saving) is reported as
            ' General with the exception message; nothing is rethrown.
            oResultado.Codigo = EResultado.General
            oResultado.Texto = ex.Message

            ' Releases the clone only if it was created and not yet released.
            If (imageID <> 0) Then
                oGdPictureImaging.ReleaseGdPictureImage(imageID)
            End If

        End Try

        ' The caller must check Codigo, since errors are never thrown.
        Return oResultado
    End Function

#End Region

#Region "Firma"

    ''' <summary>
    ''' Works out a rectangle on the caller's ImageIDCaraA, then clones it, improves contrast, turns
    ''' it black and white and crops the clone. Unlike the photo, the resolution override is applied
    ''' to ImageIDCaraA itself and undone in Finally. Some types return Correcto early with an
    ''' explanatory Texto and no file; others get a blank white image. On success the path goes to
    ''' DocLeido.RutaImagenFirma.
    ''' </summary>
    Public Function ObtenerFirmaDNI(ByRef DocLeido As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer) As Resultado
        Dim oResultado As New Resultado
        oResultado.Codigo = EResultado.Correcto

        Dim imageID As Integer
        Dim sRutaFirma As String = ""

        ' Raw pixel defaults, not centimetres. They are used as is when no case assigns them (an
        ' unlisted document or front type), and the blank-image cases subtract them when sizing
        ' the white image.
        Dim xInicialDNI As Integer = 380
        Dim yInicialDNI As Integer = 275
        Dim widthDNI As Integer = 535
        Dim heigthDNI As Integer = 185
        ' True when the white image created in a case replaces the crop, so the clone and filter
        ' steps are skipped.
        Dim bFirmaNoEncontrada As Boolean = False
        ' Zero until read, which lets Finally tell whether there is a resolution to restore.
        Dim ImagenA_DPI_Horizontal_OCR As Single
        Dim ImagenA_DPI_Vertical_OCR As Single

        Try
            'Se Obtiene la Ruta de la Carpeta del Almacen 
            If (String.IsNullOrEmpty(DocLeido.RutaImagenAnverso)) Then
                ' As in the photo function, an empty front path leads to the temporary folder and
                ' the fixed file name _FIRMA.jpg.
                sRutaFirma = Configuracion.Configuracion.RutaCarpetaTemporal() & sCarpetaFotoFirmas

            Else
                sRutaFirma = Path.GetDirectoryName(DocLeido.RutaImagenAnverso) & "\" & sCarpetaFotoFirmas

            End If

            'Correccion de distorsion DPIs
            ImagenA_DPI_Horizontal_OCR = oGdPictureImaging.GetHorizontalResolution(ImageIDCaraA)
            ' Read from the caller's image itself, because the override below changes it in place.
            ImagenA_DPI_Vertical_OCR = oGdPictureImaging.GetVerticalResolution(ImageIDCaraA)

            ' Same override rule as the photo, but it changes ImageIDCaraA; it is undone after
            ' cloning and again in Finally, which also covers the early returns.
            If (glImagenA_DPIOriginales <> 300 AndAlso glImagenA_DPIOriginales <> 200) Then

                If (ImagenA_DPI_Horizontal_OCR <> glImagenA_DPIOriginales) Then
                    oGdPictureImaging.SetHorizontalResolution(ImageIDCaraA, glImagenA_DPIOriginales)

                End If

                If (ImagenA_DPI_Vertical_OCR <> glImagenA_DPIOriginales) Then
                    oGdPictureImaging.SetVerticalResolution(ImageIDCaraA, glImagenA_DPIOriginales)

                End If

            End If

            ' Resolution used for every conversion in the cases below.
            Dim ImagenA_DPI_Horizontal_DataMatrix As Single = oGdPictureImaging.GetHorizontalResolution(ImageIDCaraA)
            Dim ImagenA_DPI_Vertical_DataMatrix As Single = oGdPictureImaging.GetVerticalResolution(ImageIDCaraA)

            ' No Case Else: an unlisted document type keeps the pixel defaults 380, 275, 535 and
            ' 185.
            Select Case DocLeido.TipoDeDocumento
                ' At 300 dpi with both size values in range: X = CInt(349.6) = 350, Y =
                ' CInt(230.3) = 230. Otherwise X = CInt(389.8) = 390, Y = 275. The width is
                ' CInt(550.4) = 550 and the height CInt(185.4) = 185 either way.
                Case ntnTipoDocumento.DNI

                    If (dAnchoCentimetros > 7.2F AndAlso dAnchoCentimetros < 8.3) Then
                        xInicialDNI = CInt(2.96 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                    Else
                        xInicialDNI = CInt(3.3 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                    End If

                    If (dAltoCentimetros > 4.2F AndAlso dAltoCentimetros < 5.19) Then
                        yInicialDNI = CInt(1.95 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                    Else
                        yInicialDNI = CInt(2.33 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                    End If

                    widthDNI = CInt(4.66 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                    heigthDNI = CInt(1.57 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)

                ' The box reaches down to 0.04 cm above the bottom edge. At 300 dpi on a
                ' 640-pixel-high image: Y = CInt(434.6) = 435, height = CInt(640 - 4.7 - 435) =
                ' 200, width 415.
                Case ntnTipoDocumento.eDNI

                    xInicialDNI = CInt(2.45 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                    yInicialDNI = CInt(3.68 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                    widthDNI = CInt(3.51 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                    heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - (0.04 / 2.54 * ImagenA_DPI_Vertical_DataMatrix) - yInicialDNI)

                ' Both width and height are measured to margins from the right and bottom edges.
                ' With a 1012 × 638 scan at 300 dpi: X = 384, Y = 472, width = CInt(1012 - 242.1 -
                ' 384) = 386, height = CInt(638 - 11.8 - 472) = 154.
                Case ntnTipoDocumento.eDNI30

                    xInicialDNI = CInt(3.25 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                    yInicialDNI = CInt(4.0 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                    widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - (2.05 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix) - xInicialDNI)
                    heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - (0.1 / 2.54 * ImagenA_DPI_Vertical_DataMatrix) - yInicialDNI)

                ' Same start as ePermisoResidencia; the two differ only in the right margin, 2.05
                ' cm here against 3.05 cm there.
                Case ntnTipoDocumento.eDNI40
                    xInicialDNI = CInt(3.35 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                    yInicialDNI = CInt(4.2 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                    widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - (2.05 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix) - xInicialDNI)
                    heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - (0.5 / 2.54 * ImagenA_DPI_Vertical_DataMatrix) - yInicialDNI)

                Case ntnTipoDocumento.ePermisoResidencia

                    xInicialDNI = CInt(3.35 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                    yInicialDNI = CInt(4.2 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                    widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - (3.05 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix) - xInicialDNI)
                    heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - (0.5 / 2.54 * ImagenA_DPI_Vertical_DataMatrix) - yInicialDNI)

                Case ntnTipoDocumento.PermisoResidencia

                    ' The IR front type uses a lower, shorter box (1.02 cm high from 4.2 cm) than
                    ' other residence permits (1.5 cm from 3.3 cm); both stop 0.04 cm short of the
                    ' right edge.
                    If (DocLeido.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.PermisoResidenciaIRCaraA) Then
                        'Obtener la firma del Permiso de Residencia
                        xInicialDNI = CInt(5 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                        yInicialDNI = CInt(4.2 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                        widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - (0.04 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix) - xInicialDNI)
                        heigthDNI = CInt(1.02 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)

                    Else

                        'Obtener la firma del Permiso de Residencia
                        xInicialDNI = CInt(4.66 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                        yInicialDNI = CInt(3.3 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                        widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - (0.04 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix) - xInicialDNI)
                        heigthDNI = CInt(1.5 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)

                    End If

                ' The box runs from its start point to within 0.3 cm of the right and bottom
                ' edges, so it grows with larger scans.
                Case ntnTipoDocumento.NIEAntiguo

                    'Obtener la firma del NIE
                    xInicialDNI = CInt(3.26 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                    yInicialDNI = CInt(3.3 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                    widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.3 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                    heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.3 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                ' Same 0.3 cm margins as NIEAntiguo, with a start 0.07 cm further left and 0.51 cm
                ' lower.
                Case ntnTipoDocumento.NIE

                    'Obtener la firma del NIE
                    xInicialDNI = CInt(3.19 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                    yInicialDNI = CInt(3.81 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                    widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.3 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                    heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.3 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                ' Here "2.", "3." and "4." each have their own box and anything else gets the last
                ' one. The photo side distinguishes only "3." and "4.", so a "2." licence uses the
                ' default photo crop but its own signature box. A Nothing OcrB throws and returns
                ' General.
                Case ntnTipoDocumento.PermisoConducir

                    'Obtener los recortes obtenidos en los diferentes tipos de Permisos de Conducir
                    If (DocLeido.OcrB.StartsWith("2.")) Then

                        'Obtener firma del Permiso de Conducir Nacional Español
                        xInicialDNI = CInt(2.83 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                        yInicialDNI = CInt(3.24 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                        widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 4.05 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                        heigthDNI = CInt(1.05 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)

                    ElseIf (DocLeido.OcrB.StartsWith("3.")) Then

                        'Obtener firma del Permiso de Conducir Frances
                        xInicialDNI = CInt(2.75 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                        yInicialDNI = CInt(2.75 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                        widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 2.1 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                        heigthDNI = CInt(1.25 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)

                    ElseIf (DocLeido.OcrB.StartsWith("4.")) Then

                        'Obtener firma del Nuevo Permiso de Conducir Extranjero de Países Bajos
                        xInicialDNI = CInt(2.4 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                        yInicialDNI = CInt(3.18 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                        widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 4.25 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                        heigthDNI = CInt(0.7 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)

                    Else

                        'Obtener firma del Permiso de Conducir Europeo
                        xInicialDNI = CInt(3.7 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                        yInicialDNI = CInt(2.9 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                        widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.8 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                        heigthDNI = CInt(1.87 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)

                    End If

                ' Measured to margins of 0.42 cm from the right and 0.59 cm from the bottom edge.
                Case ntnTipoDocumento.DNIAntiguo

                    'Obtener la firma del DNI
                    xInicialDNI = CInt(4.19 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                    yInicialDNI = CInt(4.36 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                    widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.42 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                    heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.59 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                ' In most cases the start is fixed from the top-left, while width and height run
                ' to fixed margins from the right and bottom edges. No Case Else: an unlisted
                ' front type uses the pixel defaults.
                Case ntnTipoDocumento.Extranjero

                    Select Case DocLeido.TipoDeDocumentoAnverso

                        ' Example at 300 dpi with a 1020 × 650 scan: X = CInt(444.1) = 444, Y =
                        ' CInt(519.7) = 520, width = CInt(1020 - 23.6 - 444) = 552, height =
                        ' CInt(650 - 16.5 - 520) = 113.
                        Case ntnTipoCarasDocumento.IDAlemaniaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(3.76 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.4 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.2 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.14 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDBelgicaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(0.21 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.32 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 4.15 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.13 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDPortugalCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(2.37 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.36 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 2.75 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.3 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        ' Reported as Correcto with an explanatory Texto and no file;
                        ' RutaImagenFirma keeps its previous value, and Finally still restores the
                        ' resolution.
                        Case ntnTipoCarasDocumento.IDRumaniaCaraA, ntnTipoCarasDocumento.IDItaliaCaraA

                            'No existe firma
                            oResultado.Codigo = EResultado.Correcto
                            oResultado.Texto = "El Documento de Identidad no tiene Firma"
                            Return oResultado

                        Case ntnTipoCarasDocumento.IDAlemaniaAntiguoCaraA
                            'Obtener la firma del Documento de Identidad
                            xInicialDNI = CInt(3.98 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.2 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.42 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.9 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDAustriaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(2.48 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.56 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 2.75 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.05 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDBulgariaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(5.83 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.4 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.15 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.15 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDBulgariaAntiguoCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(4.55 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.57 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.8 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.03 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        ' Matches the large Czech photo layout: the signature starts 10.95 cm
                        ' right and 8.45 cm down, so the scan must be larger than both.
                        Case ntnTipoCarasDocumento.IDChequiaCaraA

                            xInicialDNI = CInt(10.95 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(8.45 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.3 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.4 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)


                        Case ntnTipoCarasDocumento.IDEslovaquiaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(4.1 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.2 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.75 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.06 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDEsloveniaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(5.65 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.02 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.3 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.25 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDEstoniaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(4.85 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.0 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 1.2 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.5 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDFinlandiaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(0.25 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.47 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.4 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.01 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDFranciaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(4.7 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.15 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.7 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.85 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDLituaniaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(2.25 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.75 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.15 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.6 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        ' Starts 9.4 cm right and 6.9 cm down and stops 2.3 cm above the bottom
                        ' edge.
                        Case ntnTipoCarasDocumento.IDLuxemburgoCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(9.4 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(6.9 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 1.0 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 2.3 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDMaltaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(0.95 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(8.1 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 9.42 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.55 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        ' Both Dutch front types share one box, although their photos use
                        ' different left offsets.
                        Case ntnTipoCarasDocumento.IDPaisesBajosCaraA, ntnTipoCarasDocumento.IDPaisesBajosModelo011CaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(0.35 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.22 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 5.37 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.15 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDPaisesBajosAntiguoCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(5.92 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.15 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.4 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.45 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDPoloniaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(3.15 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.82 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 1.8 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.6 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDSueciaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(4.48 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.96 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.2 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.52 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDSuizaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(4.65 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.6 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.1 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.3 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDColombiaCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(0.3 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.9 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.95 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.95 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        ' Takes a strip 0.7 cm high at the very bottom of the image. At 300 dpi on
                        ' a 650-pixel-high scan: Y = CInt(650 - 82.7) = 567, height = CInt(82.7) =
                        ' 83, leaving no bottom margin.
                        Case ntnTipoCarasDocumento.PermisoResidenciaItaliaCaraA
                            'Obtener la firma del Permiso de Residencia
                            xInicialDNI = CInt(4.66 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - (0.7 / 2.54) * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.04 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt((0.7 / 2.54) * ImagenA_DPI_Vertical_DataMatrix)

                        ' Unlike most foreign cases, the height is a fixed 1.4 cm rather than a
                        ' margin from the bottom edge.
                        Case ntnTipoCarasDocumento.PermisoResidenciaLituaniaCaraA
                            'Obtener la firma del Permiso de Residencia
                            xInicialDNI = CInt(4.66 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.4 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 1.81 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(1.4 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)

                        ' The size comes from the Belgian margins minus the pixel defaults 380 and
                        ' 275. With a 1011 × 650 scan at 300 dpi: width = CInt(1011 - 490.2 - 380)
                        ' = 141, height = CInt(650 - 15.4 - 275) = 360.
                        Case ntnTipoCarasDocumento.IDBelgicaMenoresCaraA
                            'No se localiza la firma: se crea una imagen en blanco
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 4.15 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.13 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)
                            imageID = oGdPictureImaging.CreateNewGdPictureImage(widthDNI, heigthDNI, System.Drawing.Imaging.PixelFormat.Format24bppRgb, oGdPictureImaging.ARGB(255, 255, 255, 255))
                            bFirmaNoEncontrada = True

                        Case ntnTipoCarasDocumento.IDLituaniaAntiguoCaraA
                            'Obtener la firma del DNI
                            xInicialDNI = CInt(3.2 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.25 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 2.87 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.08 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        ' Same blank-image sizing as the Belgian minors' card: white, 24 bits per
                        ' pixel, saved instead of a crop.
                        Case ntnTipoCarasDocumento.IDPolonia2015CaraA
                            'No se localiza la firma: se crea una imagen en blanco
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 4.15 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.13 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)
                            imageID = oGdPictureImaging.CreateNewGdPictureImage(widthDNI, heigthDNI, System.Drawing.Imaging.PixelFormat.Format24bppRgb, oGdPictureImaging.ARGB(255, 255, 255, 255))
                            bFirmaNoEncontrada = True

                        Case ntnTipoCarasDocumento.IDLetoniaCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(5.15 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.2 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 1.8 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.15 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDPeruCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(5.3 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(2.6 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 1.42 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.78 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDPakistanCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(0.3 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.68 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 5.94 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.74 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDHungriaCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(3 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.3 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.3 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.08 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDMoldoviaCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(1 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(5.8 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 6.55 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.24 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDArgentinaCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(5.87 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(2.81 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.26 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.41 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDArgentinaExtranjeroCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(5.88 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(2.81 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.38 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.45 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDChileCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(2.85 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.88 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 4.08 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.22 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDCubaCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(3.71 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.97 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.36 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.9 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDEcuadorAntiguoCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(0.36 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.08 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.01 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.44 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDGuatemalaCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(1.97 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.24 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.94 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.36 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDItalia2016CaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(2.88 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.28 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.84 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.65 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDLuxemburgo2014CaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(0.15 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.21 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 5.58 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.57 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDPaisesBajos2001CaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(5.749 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.22 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.75 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.53 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDParaguayCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(5.02 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.11 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.51 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.41 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDPortugalAntiguoCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(0.93 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(6.08 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 4.29 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.15 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDRepublicaDominicanaAntiguoCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(0.703 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(2.51 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 5.28 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.87 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.IDVenezuelaCaraA
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(0.37 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(2.59 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.72 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 2.88 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.LicenciaConducirCaraA
                            ' Obtener la firma de la Licencia de Conducir
                            xInicialDNI = CInt(8.04 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(8.56 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.48 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.1 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.PResidenciaBelgicaCaraA
                            ' Obtener la firma del Permiso de Residencia
                            xInicialDNI = CInt(6.06 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.59 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.18 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.88 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.PResidenciaFranciaCaraA
                            ' Obtener la firma del Permiso de Residencia
                            xInicialDNI = CInt(5.34 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.48 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.36 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.65 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.PasaporteIrlandaTarjetaCaraA
                            ' Obtener la firma de la Tarjeta Pasaporte
                            xInicialDNI = CInt(2.89 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.28 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 0.27 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.27 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        ' Third blank-image case, sized the same way from the pixel defaults.
                        Case ntnTipoCarasDocumento.IDHondurasCaraA
                            'No se localiza la firma: se crea una imagen en blanco
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 4.15 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.13 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)
                            imageID = oGdPictureImaging.CreateNewGdPictureImage(widthDNI, heigthDNI, System.Drawing.Imaging.PixelFormat.Format24bppRgb, oGdPictureImaging.ARGB(255, 255, 255, 255))
                            bFirmaNoEncontrada = True

                        ' A back-side type is listed here too, so the same box applies whichever
                        ' face was recorded as the front.
                        Case ntnTipoCarasDocumento.IDEcuadorCaraA, ntnTipoCarasDocumento.IDEcuadorCaraB
                            ' Obtener la firma del DNI
                            xInicialDNI = CInt(2.91 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.69 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 2.51 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.64 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.PConducirAlemaniaCaraA
                            ' Obtener la firma del Permiso de Conducir
                            xInicialDNI = CInt(2.59 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.16 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 1.33 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.45 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.PConducirArmeniaCaraA
                            ' Obtener la firma del Permiso de Conducir
                            xInicialDNI = CInt(3.3 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(4.19 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 2.54 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.2 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.PConducirCapFranciaCaraA
                            ' Obtener la firma del Permiso de Conducir
                            xInicialDNI = CInt(2.72 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.7 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.37 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.13 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.PConducirFranciaCaraA
                            ' Obtener la firma del Permiso de Conducir
                            xInicialDNI = CInt(2.6 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.2 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.64 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.32 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.PConducirItaliaCaraA
                            ' Obtener la firma del Permiso de Conducir
                            xInicialDNI = CInt(2.84 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(2.99 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 2.85 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.62 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.PConducirPaisesBajosCaraA
                            ' Obtener la firma del Permiso de Conducir
                            xInicialDNI = CInt(3.04 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.44 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.71 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.32 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        ' The largest margins in the module: the box stops 7.87 cm from the right
                        ' and 4.46 cm from the bottom edge.
                        Case ntnTipoCarasDocumento.PConducirReinoUnidoCaraA
                            ' Obtener la firma del Permiso de Conducir
                            xInicialDNI = CInt(3.01 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(2.85 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 7.87 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 4.46 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.PConducirSueciaCaraA
                            ' Obtener la firma del Permiso de Conducir
                            xInicialDNI = CInt(2.75 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(2.9 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 2.91 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.43 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.PConducirSuizaCaraA
                            ' Obtener la firma del Permiso de Conducir
                            xInicialDNI = CInt(3.33 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.51 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 2.7 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 0.91 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        Case ntnTipoCarasDocumento.PConducirPaisesBajosAntiguoCaraA
                            ' Obtener la firma del Permiso de Conducir
                            xInicialDNI = CInt(2.752 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)
                            yInicialDNI = CInt(3.395 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - 3.962 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix - xInicialDNI)
                            heigthDNI = CInt(oGdPictureImaging.GetHeight(ImageIDCaraA) - 1.278 / 2.54 * ImagenA_DPI_Vertical_DataMatrix - yInicialDNI)

                        ' The unrecognised foreign type gets no signature: Correcto, an
                        ' explanatory Texto and no file.
                        Case ntnTipoCarasDocumento.ExtranjeroA
                            'No es posible hallar la firma
                            oResultado.Codigo = EResultado.Correcto
                            oResultado.Texto = "Este Documento de Identidad es Desconocido, no se puede localizar la Firma"
                            Return oResultado
                    End Select

                ' Each listed country uses a fixed-size box with its top measured up from the
                ' bottom edge and its left fixed; unlisted countries fall to the generic branch
                ' that uses rectPasaporte.
                Case ntnTipoDocumento.Pasaporte

                    'Obtener la firma del Pasaporte
                    If (DocLeido.CodigoPais = "USA") Then

                        ' Size is set first so the blank image in the short-scan case has the same
                        ' dimensions as a real crop.
                        widthDNI = CInt((ancho_FirmaPasaporteUSA / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        heigthDNI = CInt((alto_FirmaPasaporteUSA / 2.54) * ImagenA_DPI_Vertical_DataMatrix)

                        ' Se Ajusta el Segmento de la Firma de Pasaporte USA 
                        If (oGdPictureImaging.GetHeight(ImageIDCaraA) >= y_min_FirmaPasaporteUSA / 2.54 * ImagenA_DPI_Vertical_DataMatrix) Then

                            ' Se calcula antes de fijar el ancho
                            Dim restanteM As Single

                            ' At 300 dpi, a 1200-pixel scan is at least 10 cm (1181.1) but below
                            ' 10.45 cm (1234.3), so restanteM = 10. Then Y = CInt((10.16 - 10) /
                            ' 2.54 * 300) = 19 and X = CInt(230.3) = 230.
                            If (oGdPictureImaging.GetHeight(ImageIDCaraA) >= y_restanteFirmaPasaporteUSA / 2.54 * ImagenA_DPI_Vertical_DataMatrix) Then
                                restanteM = y_restanteFirmaPasaporteUSA

                            Else
                                restanteM = y_min_FirmaPasaporteUSA

                            End If

                            yInicialDNI = CInt((((oGdPictureImaging.GetHeight(ImageIDCaraA) / ImagenA_DPI_Vertical_DataMatrix * 2.54) - restanteM) / 2.54 * ImagenA_DPI_Vertical_DataMatrix))

                            xInicialDNI = CInt((x_FirmaPasaporteUSA / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)

                        Else

                            ' Scans shorter than 10 cm get a white image of the signature size
                            ' instead of a crop.
                            imageID = oGdPictureImaging.CreateNewGdPictureImage(widthDNI, heigthDNI, System.Drawing.Imaging.PixelFormat.Format24bppRgb, oGdPictureImaging.ARGB(255, 255, 255, 255))
                            bFirmaNoEncontrada = True

                        End If

                    ElseIf (DocLeido.CodigoPais = "DEU") Then

                        ' Unlike the German photo, there is no clamp here: on a scan shorter than
                        ' 3.9 cm the top would come out negative.
                        widthDNI = CInt((ancho_FirmaPasaporteDEU / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        heigthDNI = CInt((alto_FirmaPasaporteDEU / 2.54) * ImagenA_DPI_Vertical_DataMatrix)

                        ' Se calcula antes de fijar el ancho
                        yInicialDNI = CInt((((oGdPictureImaging.GetHeight(ImageIDCaraA) / ImagenA_DPI_Vertical_DataMatrix * 2.54) - y_restanteFirmaPasaporteDEU) / 2.54 * ImagenA_DPI_Vertical_DataMatrix))

                        xInicialDNI = (CInt((x_FirmaPasaporteDEU / 2.54) * ImagenA_DPI_Horizontal_DataMatrix))

                    ElseIf (DocLeido.CodigoPais = "ECU") Then

                        widthDNI = CInt((ancho_FirmaPasaporteECU / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        heigthDNI = CInt((alto_FirmaPasaporteECU / 2.54) * ImagenA_DPI_Vertical_DataMatrix)

                        ' Se calcula antes de fijar el ancho
                        yInicialDNI = CInt((((oGdPictureImaging.GetHeight(ImageIDCaraA) / ImagenA_DPI_Vertical_DataMatrix * 2.54) - y_restanteFirmaPasaporteECU) / 2.54 * ImagenA_DPI_Vertical_DataMatrix))

                        ' Se corre el margen inicial
                        xInicialDNI = CInt((x_FirmaPasaporteECU / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)

                    ElseIf (DocLeido.CodigoPais = "PER") Then

                        widthDNI = CInt((ancho_FirmaPasaportePER / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        heigthDNI = CInt((alto_FirmaPasaportePER / 2.54) * ImagenA_DPI_Vertical_DataMatrix)

                        ' Se calcula antes de fijar el ancho
                        yInicialDNI = CInt((((oGdPictureImaging.GetHeight(ImageIDCaraA) / ImagenA_DPI_Vertical_DataMatrix * 2.54) - y_restanteFirmaPasaportePER) / 2.54 * ImagenA_DPI_Vertical_DataMatrix))

                        ' Se corre el margen inicial
                        xInicialDNI = CInt((x_FirmaPasaportePER / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)

                    ElseIf (DocLeido.CodigoPais = "SWE") Then

                        widthDNI = CInt((ancho_FirmaPasaporteSWE / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        heigthDNI = CInt((alto_FirmaPasaporteSWE / 2.54) * ImagenA_DPI_Vertical_DataMatrix)

                        ' Se calcula antes de fijar el ancho
                        yInicialDNI = CInt((((oGdPictureImaging.GetHeight(ImageIDCaraA) / ImagenA_DPI_Vertical_DataMatrix * 2.54) - y_restanteFirmaPasaporteSWE) / 2.54 * ImagenA_DPI_Vertical_DataMatrix))

                        ' Se corre el margen inicial
                        xInicialDNI = CInt((x_FirmaPasaporteSWE / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)

                    ElseIf (DocLeido.CodigoPais = "NLD") Then

                        widthDNI = CInt((ancho_FirmaPasaporteNLD / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        heigthDNI = CInt((alto_FirmaPasaporteNLD / 2.54) * ImagenA_DPI_Vertical_DataMatrix)

                        ' Se calcula antes de fijar el ancho
                        yInicialDNI = CInt((((oGdPictureImaging.GetHeight(ImageIDCaraA) / ImagenA_DPI_Vertical_DataMatrix * 2.54) - y_restanteFirmaPasaporteNLD) / 2.54 * ImagenA_DPI_Vertical_DataMatrix))

                        ' Se corre el margen inicial
                        xInicialDNI = CInt((x_FirmaPasaporteNLD / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)

                    ElseIf (DocLeido.CodigoPais = "TUR") Then

                        widthDNI = CInt((ancho_FirmaPasaporteTUR / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        heigthDNI = CInt((alto_FirmaPasaporteTUR / 2.54) * ImagenA_DPI_Vertical_DataMatrix)

                        ' Se calcula antes de fijar el ancho
                        yInicialDNI = CInt((((oGdPictureImaging.GetHeight(ImageIDCaraA) / ImagenA_DPI_Vertical_DataMatrix * 2.54) - y_restanteFirmaPasaporteTUR) / 2.54 * ImagenA_DPI_Vertical_DataMatrix))

                        ' Se corre el margen inicial
                        xInicialDNI = CInt((x_FirmaPasaporteTUR / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)

                    ElseIf (DocLeido.CodigoPais = "CHL") Then
                        widthDNI = CInt((ancho_FirmaPasaporteCHL / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        heigthDNI = CInt((alto_FirmaPasaporteCHL / 2.54) * ImagenA_DPI_Vertical_DataMatrix)

                        ' Se calcula antes de fijar el ancho
                        yInicialDNI = CInt((((oGdPictureImaging.GetHeight(ImageIDCaraA) / ImagenA_DPI_Vertical_DataMatrix * 2.54) - y_restanteFirmaPasaporteCHL) / 2.54 * ImagenA_DPI_Vertical_DataMatrix))

                        ' Se corre el margen inicial
                        xInicialDNI = CInt((x_FirmaPasaporteCHL / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)

                    ElseIf (DocLeido.CodigoPais = "ARG") Then

                        widthDNI = CInt((ancho_FirmaPasaporteARG / 2.54) * ImagenA_DPI_Horizontal_DataMatrix)
                        heigthDNI = CInt((alto_FirmaPasaporteARG / 2.54) * ImagenA_DPI_Vertical_DataMatrix)

                        ' Se calcula antes de fijar el ancho
                        yInicialDNI = CInt((((oGdPictureImaging.GetHeight(ImageIDCaraA) / ImagenA_DPI_Vertical_DataMatrix * 2.54) - y_restanteFirmaPasaporteARG) / 2.54 * ImagenA_DPI_Vertical_DataMatrix))

                        ' Se corre el margen inicial
                        xInicialDNI = CInt((x_FirmaPasaporteARG / 2.54 * ImagenA_DPI_Horizontal_DataMatrix))

                    Else

                        ' Uses the gap between the photo bottom and the image bottom. The generic
                        ' photo leaves about 2.45 cm, at most 3.8, so the signature goes to the
                        ' right of the photo. The old Spanish photo leaves 4.5 cm, so it goes
                        ' below. With rectPasaporte still all zeros, any scan taller than 3.8 cm
                        ' takes the second branch.
                        If ((oGdPictureImaging.GetHeight(ImageIDCaraA) - rectPasaporte.Bottom) <= 3.8 / 2.54 * ImagenA_DPI_Vertical_DataMatrix) Then

                            ' No se iguala el tamaño para firmas mas estrechas 
                            xInicialDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - (4.9 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix))

                            'Correccion 06.03.2012 (Pasaporte)
                            yInicialDNI = CInt(rectPasaporte.Bottom - (0.8 / 2.54 * ImagenA_DPI_Vertical_DataMatrix))

                            ' The box spans from 4.9 cm to 0.68 cm short of the right edge, about
                            ' 4.22 cm. With a 2000-pixel-wide scan at 300 dpi: X = CInt(1421.3) =
                            ' 1421, width = CInt(498.7) = 499.
                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - (0.68 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix) - xInicialDNI)
                            heigthDNI = CInt((1.6 / 2.54) * ImagenA_DPI_Vertical_DataMatrix)

                            ' Si hay margen inferior no sobrepasa 1.9 cm
                            Dim margenInferior As Single = CSng((oGdPictureImaging.GetHeight(ImageIDCaraA) - (yInicialDNI + heigthDNI)) / ImagenA_DPI_Vertical_DataMatrix * 2.54)

                            ' Example at 300 dpi, 1500-pixel scan, Bottom = 1211: Y = CInt(1116.5)
                            ' = 1117, height = 189, margin = (1500 - 1306) / 300 * 2.54 = 1.64 cm.
                            ' Below 1.9, Y moves up 0.26 cm to CInt(1086.6) = 1087, leaving 1.9 cm
                            ' below.
                            If (margenInferior < 1.9) Then

                                ' Shifts the box up by exactly the missing margin, converted to
                                ' pixels, so the bottom margin ends at 1.9 cm.
                                yInicialDNI = CInt(yInicialDNI - (1.9 - margenInferior) / 2.54 * ImagenA_DPI_Vertical_DataMatrix)

                            End If

                        Else

                            ' Se iguala el tamaño para firmas mas anchas
                            yInicialDNI = CInt(rectPasaporte.Bottom + 0.6 / 2.54 * ImagenA_DPI_Vertical_DataMatrix)

                            ' Example after the old Spanish photo at 300 dpi, 1500-pixel scan:
                            ' Bottom = 567 + 402 = 969. Y = CInt(969 + 70.9) = 1040, X = 41, and
                            ' with a 2000-pixel width the width is CInt(2000 - 767.7 - 41) = 1191.
                            xInicialDNI = CInt(0.35 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix)


                            widthDNI = CInt(oGdPictureImaging.GetWidth(ImageIDCaraA) - (6.5 / 2.54 * ImagenA_DPI_Horizontal_DataMatrix) - xInicialDNI)
                            heigthDNI = CInt((1.6 / 2.54) * ImagenA_DPI_Vertical_DataMatrix)

                        End If
                    End If
                ' Unknown documents get no signature; this reports Correcto with an explanatory
                ' Texto and writes no file.
                Case ntnTipoDocumento.Desconocido

                    'No es posible hallar la firma
                    oResultado.Codigo = EResultado.Correcto
                    oResultado.Texto = "Este Documento de Identidad es Desconocido, no se puede localizar la Firma"
                    Return oResultado

            End Select

            'Se Agrega el Nombre de la Imagen
            If (Not FileIO.FileSystem.DirectoryExists(sRutaFirma)) Then
                ' The folder is created only after the early returns, so documents without a
                ' signature leave no FotoFirma folder behind.
                FileIO.FileSystem.CreateDirectory(sRutaFirma)

            End If

            ' Same naming as the photo, with a _FIRMA suffix, so both files sit side by side.
            sRutaFirma &= IO.Path.GetFileNameWithoutExtension(DocLeido.RutaImagenAnverso) & "_FIRMA.jpg"

            ' The blank-image cases already hold their white image in imageID and go straight to
            ' saving.
            If Not (bFirmaNoEncontrada) Then

                'Se Clona la Imagen
                imageID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)


                ' Only the caller's image gets its resolution back here; the measuring is
                ' finished, and the clone is what gets filtered and cropped.
                If (ImagenA_DPI_Horizontal_DataMatrix <> ImagenA_DPI_Horizontal_OCR) Then
                    oGdPictureImaging.SetHorizontalResolution(ImageIDCaraA, ImagenA_DPI_Horizontal_OCR)
                End If

                If (ImagenA_DPI_Vertical_DataMatrix <> ImagenA_DPI_Vertical_OCR) Then
                    oGdPictureImaging.SetVerticalResolution(ImageIDCaraA, ImagenA_DPI_Vertical_OCR)
                End If

                'Se Resetea el ROI
                oGdPictureImaging.ResetROI()

                'Se mejora el Contraste de la Imagen
                Select Case DocLeido.TipoDeDocumento

                    ' Only these two types get an extra contrast step before the stretch applied
                    ' to all.
                    Case ntnTipoDocumento.ePermisoResidencia, ntnTipoDocumento.eDNI40
                        oGdPictureImaging.SetContrast(imageID, 120)

                End Select

                ' Every filter runs on the whole cloned page before the crop, so the result
                ' depends on the full image, not just the signature box.
                oGdPictureImaging.FxStretchContrast(imageID)

                ' Reduces the image to black and white by halftoning before cropping.
                oGdPictureImaging.FxBlackNWhite(imageID, GdPicture9.BitonalReduction.reductionHalfTone)

                'Se Recorta
                oGdPictureImaging.Crop(imageID, xInicialDNI, yInicialDNI, widthDNI, heigthDNI)

            End If

            'Se Guarda la Imagen
            oGdPictureImaging.SaveAsJPEG(imageID, sRutaFirma, 100)
            ' Zeroed after release so the Catch block does not release it again.
            oGdPictureImaging.ReleaseGdPictureImage(imageID)
            imageID = 0
            ' Set only after a successful save; early returns and failures leave the previous
            ' value.
            DocLeido.RutaImagenFirma = sRutaFirma

        Catch ex As Exception
            ' Any exception becomes General with its message; the source resolution is still
            ' restored by Finally.
            oResultado.Codigo = EResultado.General
            oResultado.Texto = ex.Message

            If (imageID <> 0) Then
                oGdPictureImaging.ReleaseGdPictureImage(imageID)
            End If

        Finally
            ' Runs on every exit, including the early returns before the restore after cloning and
            ' the blank-image path that skips it. It restores only values that were actually read,
            ' and only if the image still differs.
            If (ImagenA_DPI_Horizontal_OCR <> 0 AndAlso oGdPictureImaging.GetHorizontalResolution(ImageIDCaraA) <> ImagenA_DPI_Horizontal_OCR) Then
                oGdPictureImaging.SetHorizontalResolution(ImageIDCaraA, ImagenA_DPI_Horizontal_OCR)
            End If

            If (ImagenA_DPI_Vertical_OCR <> 0 AndAlso oGdPictureImaging.GetVerticalResolution(ImageIDCaraA) <> ImagenA_DPI_Vertical_OCR) Then
                oGdPictureImaging.SetVerticalResolution(ImageIDCaraA, ImagenA_DPI_Vertical_OCR)
            End If

        End Try

        ' Like the photo function, errors come back only through Codigo and Texto, never as
        ' exceptions.
        Return oResultado
    End Function

#End Region

End Module
