''' <summary>
''' Groups one update entry's file, version, hash, date and description as strings, plus a Boolean
''' wait flag.
''' </summary>
Friend Structure E_Actualizacion
    Dim Fichero As String
    Dim Version As String
    Dim Hash As String
    Dim Fecha As String
    Dim Descripcion As String
    Dim EsperarTerminar As Boolean
End Structure
