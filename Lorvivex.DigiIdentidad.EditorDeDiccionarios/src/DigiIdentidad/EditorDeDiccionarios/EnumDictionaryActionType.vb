Namespace DigiIdentidad.EditorDeDiccionarios
''' <summary>
''' What an ActionOverDictionary does to its dictionary when executed.
''' </summary>
Public Enum EnumDictionaryActionType
    None
    AddKey
    addCorrectionToKey
End Enum
End Namespace
