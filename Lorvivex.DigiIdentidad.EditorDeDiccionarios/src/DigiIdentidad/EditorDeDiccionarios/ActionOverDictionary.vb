' ActionOverDictionary describes one pending change to a dictionary: the target dictionary, the
' key, an optional correction text, the kind of change, and an optional link to another action
' that must happen first. Calling execute applies the change by dispatching on ActionType to the
' dictionary's key-creation or correction-adding method. CStringItem wraps a single string so that
' items can be sorted by their Name.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios

Namespace DigiIdentidad.EditorDeDiccionarios

''' <summary>
''' Clase que representa una acción de modificación sobre un diccionario
''' </summary>
Public Class ActionOverDictionary

#Region " Variables "

    Private _Dictionary As IDiccionarioGenerico
    Private _Key As String
    Private _Correction As String
    Private _ActionType As EnumDictionaryActionType
    ''' <summary>
    ''' When a correction targets a key that does not exist yet, this points to the AddKey action
    ''' that creates the key; otherwise it is Nothing.
    ''' </summary>
    Private _PrerequisiteAction As ActionOverDictionary

#End Region

#Region " Propiedades "

    Public Property Dictionary() As IDiccionarioGenerico
        Get
            Return _Dictionary
        End Get
        Set(value As IDiccionarioGenerico)
            _Dictionary = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return _Key
        End Get
        Set(value As String)
            _Key = value
        End Set
    End Property

    Public Property Correction() As String
        Get
            Return _Correction
        End Get
        Set(value As String)
            _Correction = value
        End Set
    End Property

    Public Property ActionType() As EnumDictionaryActionType
        Get
            Return _ActionType
        End Get
        Set(value As EnumDictionaryActionType)
            _ActionType = value
        End Set
    End Property

    Public Property PrerequisiteAction() As ActionOverDictionary
        Get
            Return _PrerequisiteAction
        End Get
        Set(value As ActionOverDictionary)
            _PrerequisiteAction = value
        End Set
    End Property


#End Region

#Region " Metodos "

    ''' <summary>
    ''' Dictionary and Key are both checked before the dispatch, so an incomplete action throws
    ''' before the dictionary is touched; the exception messages are localized strings looked up
    ''' through the editor's resource keys.
    ''' </summary>
    Public Sub execute()
        If IsNothing(Dictionary) Then
            Throw New NoNullAllowedException(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.ActionOverDictionary_NoNullAllowedException_ElDiccionarioNoPuedeSerNulo))
        End If

        If IsNothing(Key) Then
            Throw New KeyNotFoundException(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.ActionOverDictionary_KeyNotFoundException_ElObjetoactionOverDictionary))
        End If

        Select Case ActionType
            ' None does nothing on purpose, and any ActionType value not listed here also passes
            ' through without effect.
            Case EnumDictionaryActionType.None

            Case EnumDictionaryActionType.AddKey
                Dictionary.CrearNuevaClave(Key)

            ' Correction is read only in this branch; AddKey ignores it.
            Case EnumDictionaryActionType.addCorrectionToKey
                Dictionary.AnadirNuevaCorreccion(Key, Correction)
        End Select
    End Sub


#End Region

End Class

''' <summary>
''' Clase que representa un elemento para ser incluido en una combox
''' </summary>
Public Class CStringItem
    Implements IComparable

    Private _str As String
    Public Sub New(ByVal str As String)
        _str = str
    End Sub

    Public Property Name() As String
        Get
            Return _str
        End Get
        Set(value As String)
            _str = value
        End Set
    End Property

    ''' <summary>
    ''' Items are ordered by Name using String.Compare, so a Nothing Name sorts before any non-null
    ''' name. Passing something that is not a CStringItem makes the cast throw.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Return System.String.Compare(Me.Name, CType(obj, CStringItem).Name)
    End Function
End Class

End Namespace
