''' <summary>
''' Writes objects to a CSV file: a header with the names of T's public properties of plain types
''' (text, numbers, dates, booleans, enumerations) and one line an object, fields separated by ";".
''' </summary>
Friend Class CSVExporter(Of T)

    Private Const Separador As String = ";"
    Private ReadOnly _Elementos As IEnumerable(Of T)

    Public Sub New(ByVal Elementos As IEnumerable(Of T))
        _Elementos = Elementos
    End Sub

    ''' <summary>
    ''' Replaces the file. A field holding the separator, a quote or a line break is quoted, with
    ''' its quotes doubled.
    ''' </summary>
    Public Sub ExportToFile(ByVal Ruta As String)
        Dim propiedades = (From p In GetType(T).GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                           Where p.CanRead AndAlso p.GetIndexParameters().Length = 0 AndAlso EsSimple(p.PropertyType)
                           Select p).ToList()

        Using escritor As New IO.StreamWriter(Ruta, False, Text.Encoding.UTF8)
            escritor.WriteLine(String.Join(Separador, propiedades.Select(Function(p) Campo(p.Name))))
            For Each elemento As T In _Elementos
                escritor.WriteLine(String.Join(Separador, propiedades.Select(Function(p) Campo(Convert.ToString(p.GetValue(elemento, Nothing))))))
            Next
        End Using
    End Sub

    Private Shared Function EsSimple(ByVal Tipo As Type) As Boolean
        Dim t As Type = If(Nullable.GetUnderlyingType(Tipo), Tipo)
        Return t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse t Is GetType(Date) OrElse t Is GetType(Decimal)
    End Function

    Private Shared Function Campo(ByVal Valor As String) As String
        If Valor Is Nothing Then Return String.Empty
        If Valor.IndexOfAny({";"c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & Valor.Replace("""", """""") & """"
        End If
        Return Valor
    End Function

End Class
