' Groups the dictionaries behind one COM interface. Nine of the twelve properties are typed as
' IGenericDictionary, and capital cities, capital states and nations info have their own
' interfaces. ReloadDictionaries and SaveDictionaries act on the set as a whole.
Imports System.Runtime.InteropServices

#Region "Dictionaries"
<Guid("FA028EA3-270B-48E6-9FE4-F55F71FEF5FE")> _
Public Interface IDictionariesCOM

    Property States() As Eng.IGenericDictionary
    Property CapitalCities() As IDictionaryCapitalCities
    Property CapitalStates() As IDictionaryCaptitalStates
    Property Names() As Eng.IGenericDictionary
    Property Towns() As Eng.IGenericDictionary
    Property Nations() As Eng.IGenericDictionary
    Property NationsInfo() As IDictionaryNationsInfo
    Property Nationalities() As Eng.IGenericDictionary
    Property Trigrams() As Eng.IGenericDictionary
    Property Surnames() As Eng.IGenericDictionary
    Property BigCities() As Eng.IGenericDictionary
    Property RoadTypes() As Eng.IGenericDictionary

    Sub ReloadDictionaries()
    Sub SaveDictionaries()
End Interface

#End Region
