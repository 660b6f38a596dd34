''' <summary>
''' Searchable switch in which Disable is 0 and Enable is 1.
''' </summary>
Public Enum EnumSearchable
 Disable
 Enable
End Enum
