' Declares the configuration settings that COM clients reach through one interface. A settable
' main configuration file path comes with a SaveChanges operation. Path getters cover the
' dictionaries and a temporary folder. Scanner, localization and wait-form settings use separate
' Get and Set methods, so a value is changed through its Set method and read back through the
' matching Get method. Free-form values are addressed by a Section and Key string pair, and each
' level can be tested with ExistsCustomSection or ExistsCustomKey.
Imports System.Runtime.InteropServices

''' <summary>
''' The Guid attribute fixes the COM interface identifier, and COM clients bound to this identifier
''' depend on it staying the same.
''' </summary>
<Guid("27FC145D-FB88-4A47-87A3-3874E19D239A")>
Public Interface IconfigurationCOM

#Region "SavingChanges"
    Property MainConfigurationFilePath() As String
    Sub SaveChanges()

#End Region

#Region "Dictionaries"

    Function PathSurnamesDictionary() As String
    Function PathStatesDictionary() As String
    Function PathCapitalCitiesDictionary() As String
    Function PathCapitalsStatesDictionary() As String
    Function PathNamesDictionary() As String

    Function PathTownsDictionary() As String
    Function PathNacionalitiesDictionary() As String
    Function PathNationsDictionary() As String
    Function PathNationsInfoDictionary() As String

    Function PathTrigramsDictionary() As String

    Function PathBigCitiesDictionary() As String
    Function PathRoadTypesDictionary() As String

#End Region

    Function PathTempFolder() As String

    Function PathWaitScanReverseManualFlatBedScannerFile() As String
    Sub SetPathWaitScanReverseManualFlatBedScannerFile(ByVal Path As String)


#Region "ConfigScanner"

    Function GetScannerName() As String
    Sub SetScannerName(ByVal Name As String)

    Function GetScannerLamp() As Integer
    Sub SetScannerLamp(ByVal IntValue As Integer)

#End Region

#Region "Custom Config"
    Function ReadCustomKey(ByVal Section As String, ByVal Key As String) As String
    Sub ChangeCustomKey(ByVal Section As String, ByVal Key As String, ByVal NewValue As String)
    Function ExistsCustomSection(ByVal Section As String) As Boolean
    Function ExistsCustomKey(ByVal Section As String, ByVal Key As String) As Boolean

#End Region

#Region "Localization"
    Sub SetEnglishLocalization()
    Sub SetSpanishLocalization()
    Function GetLocalization() As String
#End Region

    Function GetWaitScanReverseFlatBedScannerFormWithImageMessageText() As String
    Sub SetWaitScanReverseFlatBedScannerFormWithImageMessageText(ByVal message As String)

    Function GetWaitScanReverseFlatBedScannerFormWithImageButtonText() As String
    Sub SetWaitScanReverseFlatBedScannerFormWithImageButtonText(ByVal buttonText As String)

    Function GetWaitScanReverseFlatBedScannerFormWithImageImagePath() As String
    Sub SetWaitScanReverseFlatBedScannerFormWithImageImagePath(ByVal path As String)

End Interface
