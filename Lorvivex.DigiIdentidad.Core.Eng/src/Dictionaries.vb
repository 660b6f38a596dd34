''' <summary>
''' The engine's dictionaries (Diccionarios) under English names. Each wrapper is built once, over
''' the same object the engine reads, so a change made here is seen by the processing and saved by
''' SaveDictionaries. As in Diccionarios, the first access needs the dictionary paths of Config.xml
''' to point at existing files.
''' </summary>
Public Module Dictionaries

    Public Property States As IGenericDictionary
    Public Property CapitalCities As IDictionaryCapitalCities
    Public Property CapitalStates As IDictionaryCaptitalStates
    Public Property Names As IGenericDictionary
    Public Property Towns As IGenericDictionary
    Public Property Nations As IGenericDictionary
    Public Property BigCities As IGenericDictionary
    Public Property NationsInfo As IDictionaryNationsInfo
    Public Property Nationalities As IGenericDictionary
    Public Property Trigrams As IGenericDictionary
    Public Property Surnames As IGenericDictionary
    Public Property RoadTypes As IGenericDictionary

    ''' <summary>
    ''' Reloads every dictionary from its file, in the engine's order; unsaved changes are lost.
    ''' </summary>
    Public Sub ReloadDictionaries()
        States.ForceLoad()
        CapitalCities.ForceLoad()
        CapitalStates.ForceLoad()
        BigCities.ForceLoad()
        Names.ForceLoad()
        Towns.ForceLoad()
        Nations.ForceLoad()
        NationsInfo.ForceLoad()
        Nationalities.ForceLoad()
        Trigrams.ForceLoad()
        Surnames.ForceLoad()
        RoadTypes.ForceLoad()
    End Sub

    ''' <summary>
    ''' Saves every dictionary to its file, in the same order as the reload.
    ''' </summary>
    Public Sub SaveDictionaries()
        States.Save()
        CapitalCities.Save()
        CapitalStates.Save()
        BigCities.Save()
        Names.Save()
        Towns.Save()
        Nations.Save()
        NationsInfo.Save()
        Nationalities.Save()
        Trigrams.Save()
        Surnames.Save()
        RoadTypes.Save()
    End Sub

    Sub New()
        States = New GenericDictionary(Diccionarios.Provincias)
        CapitalCities = New DictionaryCapitalCities(Diccionarios.CiudadesPaises)
        CapitalStates = New DictionaryCaptitalStates(Diccionarios.CiudadesProvincias)
        Names = New GenericDictionary(Diccionarios.NombresPropios)
        Towns = New GenericDictionary(Diccionarios.Localidades)
        Nations = New GenericDictionary(Diccionarios.Paises)
        BigCities = New GenericDictionary(Diccionarios.GrandesCiudades)
        NationsInfo = New DictionaryNationsInfo(Diccionarios.PaisesInformacion)
        Nationalities = New GenericDictionary(Diccionarios.Nacionalidades)
        Trigrams = New GenericDictionary(Diccionarios.Trigramas)
        Surnames = New GenericDictionary(Diccionarios.Apellidos)
        RoadTypes = New GenericDictionary(Diccionarios.Vias)
    End Sub

End Module
