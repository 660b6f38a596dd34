''' <summary>
''' Holds no state: every member forwards to Dictionaries by type name, so all instances share one
''' set of dictionaries.
''' </summary>
<Global.System.Runtime.InteropServices.Guid("1D07D2A9-7ADD-4856-9ED9-32896BD2E0ED")> _
Public Class DictionariesCOM
    Implements IDictionariesCOM

    ''' <summary>
    ''' COM activation needs a public parameterless constructor. The Obsolete tag only warns .NET
    ''' callers to use Dictionaries directly.
    ''' </summary>
    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Sub New()
    End Sub

    ''' <summary>
    ''' The Obsolete tag only raises a compile-time warning for .NET code that calls the member; COM
    ''' clients bind through IDictionariesCOM, never see it, and get the same forwarding at run
    ''' time.
    ''' </summary>
    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Property BigCities As IGenericDictionary Implements IDictionariesCOM.BigCities
        Get
            ' Nothing is cached in this instance, so a read made after another instance's setter
            ' call already returns the replacement.
            Return Dictionaries.BigCities
        End Get
        Set(value As IGenericDictionary)
            ' A setter replaces the dictionary for every user of Dictionaries, not just this
            ' instance; the same holds for each property below.
            Dictionaries.BigCities = value
        End Set
    End Property

    ''' <summary>
    ''' This is typed IDictionaryCapitalCities, so only an object of that interface fits here.
    ''' CapitalStates and NationsInfo are specialised the same way, while the other nine properties
    ''' all take IGenericDictionary and cannot be swapped with these three.
    ''' </summary>
    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Property CapitalCities As IDictionaryCapitalCities Implements IDictionariesCOM.CapitalCities
        Get
            Return Dictionaries.CapitalCities
        End Get
        Set(value As IDictionaryCapitalCities)
            ' The value reaches Dictionaries unchecked, Nothing included, so what later getters
            ' return depends only on how Dictionaries handles it.
            Dictionaries.CapitalCities = value
        End Set
    End Property

    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Property CapitalStates As IDictionaryCaptitalStates Implements IDictionariesCOM.CapitalStates
        Get
            Return Dictionaries.CapitalStates
        End Get
        Set(value As IDictionaryCaptitalStates)
            ' DictionaryCaptitalStates built with its parameterless constructor has no inner
            ' dictionary. Assigning one here makes every later call through the shared
            ' CapitalStates, such as GetState or Save, throw NullReferenceException for all users.
            Dictionaries.CapitalStates = value
        End Set
    End Property
    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Property Names As IGenericDictionary Implements IDictionariesCOM.Names
        Get
            Return Dictionaries.Names
        End Get
        Set(value As IGenericDictionary)
            ' A .NET caller may assign any IGenericDictionary, for example a GenericDictionary
            ' created with its LoadPath constructor. That path is then the one its Save writes to.
            Dictionaries.Names = value
        End Set
    End Property
    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Property Nationalities As IGenericDictionary Implements IDictionariesCOM.Nationalities
        Get
            Return Dictionaries.Nationalities
        End Get
        Set(value As IGenericDictionary)
            Dictionaries.Nationalities = value
        End Set
    End Property
    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Property Nations As IGenericDictionary Implements IDictionariesCOM.Nations
        Get
            Return Dictionaries.Nations
        End Get
        Set(value As IGenericDictionary)
            Dictionaries.Nations = value
        End Set
    End Property
    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Property NationsInfo As IDictionaryNationsInfo Implements IDictionariesCOM.NationsInfo
        Get
            Return Dictionaries.NationsInfo
        End Get
        Set(value As IDictionaryNationsInfo)
            ' DictionaryNationsInfo publicly offers only a LoadPath constructor, so a replacement
            ' built from .NET brings its own file rather than sharing the current one.
            Dictionaries.NationsInfo = value
        End Set
    End Property


    ''' <summary>
    ''' As a Sub it returns no status, so a failure inside Dictionaries can only reach a COM client
    ''' as an exception, which interop turns into an error HRESULT.
    ''' </summary>
    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Sub ReloadDictionaries() Implements IDictionariesCOM.ReloadDictionaries
        ' Acts on the shared dictionaries, whichever instance calls it.
        Dictionaries.ReloadDictionaries()
    End Sub

    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Property RoadTypes As IGenericDictionary Implements IDictionariesCOM.RoadTypes
        Get
            Return Dictionaries.RoadTypes
        End Get
        Set(value As IGenericDictionary)
            ' Like every setter here, this touches only its own member of Dictionaries; the other
            ' eleven dictionaries keep their objects.
            Dictionaries.RoadTypes = value
        End Set
    End Property

    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Sub SaveDictionaries() Implements IDictionariesCOM.SaveDictionaries
        ' Like ReloadDictionaries, this covers every dictionary at once, including any replaced
        ' through the setters above.
        Dictionaries.SaveDictionaries()
    End Sub

    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Property States As IGenericDictionary Implements IDictionariesCOM.States
        Get
            Return Dictionaries.States
        End Get
        Set(value As IGenericDictionary)
            Dictionaries.States = value
        End Set
    End Property

    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Property Surnames As IGenericDictionary Implements IDictionariesCOM.Surnames
        Get
            Return Dictionaries.Surnames
        End Get
        Set(value As IGenericDictionary)
            Dictionaries.Surnames = value
        End Set
    End Property

    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Property Towns As IGenericDictionary Implements IDictionariesCOM.Towns
        Get
            Return Dictionaries.Towns
        End Get
        Set(value As IGenericDictionary)
            Dictionaries.Towns = value
        End Set
    End Property

    <Obsolete("Just for COM integrations. Access to the dictionaries funcionality using the Dictionaries Class")> _
    Public Property Trigrams As IGenericDictionary Implements IDictionariesCOM.Trigrams
        Get
            Return Dictionaries.Trigrams
        End Get
        Set(value As IGenericDictionary)
            ' Replacing Trigrams assigns only Dictionaries.Trigrams; NationsInfo, which has its
            ' own trigram lookups, is changed only through its own property.
            Dictionaries.Trigrams = value
        End Set
    End Property
End Class
