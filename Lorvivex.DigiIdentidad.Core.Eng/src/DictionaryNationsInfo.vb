''' <summary>
''' Gives English access to an IDiccionarioInformacionPaises. Every method but two forwards one call
''' to InnerDic unchanged. GetNationsArray and GetNationsList instead copy each entry's Nombre,
''' Nacionalidad and Trigrama into a new Nation. Because Nation holds only auto-properties, editing
''' a returned Nation does not change InnerDic. InnerDic comes from a LoadPath or from an instance
''' passed to the Friend constructor.
''' </summary>
<Global.System.Runtime.InteropServices.Guid("D0A8E83B-CB22-4C5C-9833-4ED640EF2451")> _
Public Class DictionaryNationsInfo
    Implements IDictionaryNationsInfo

    Private Property InnerDic As Global.Lorvivex.DigiIdentidad.Core.IDiccionarioInformacionPaises
    Sub New(LoadPath As String)
        Me.InnerDic = New Global.Lorvivex.DigiIdentidad.Core.DiccionarioInformacionPaises(LoadPath)
    End Sub
    ''' <summary>
    ''' Keeps the given instance, not a copy, so the caller and this wrapper share one dictionary.
    ''' </summary>
    Friend Sub New(Inner As Global.Lorvivex.DigiIdentidad.Core.IDiccionarioInformacionPaises)
        Me.InnerDic = Inner
    End Sub
    ''' <summary>
    ''' Arguments pass through in the same order: Nation, Trigram, nationality.
    ''' </summary>
    Public Sub CreateNation(Nation As String, Trigram As String, nationality As String) Implements IDictionaryNationsInfo.CreateNation
        Me.InnerDic.CrearNuevoPais(Nation, Trigram, nationality)
    End Sub
    Public Sub ForceLoad() Implements IDictionaryNationsInfo.ForceLoad
        Me.InnerDic.ForzarCarga()
    End Sub

    Public Function GetNationality(Nation As String) As String Implements IDictionaryNationsInfo.GetNationality
        Return Me.InnerDic.ObtenerNacionalidad(Nation)
    End Function

    Public Function GetNationalityFromTrigram(Trigram As String) As String Implements IDictionaryNationsInfo.GetNationalityFromTrigram
        Return Me.InnerDic.ObtenerNacionalidadDesdeTrigrama(Trigram)
    End Function
    Public Function GetNationName(Trigram As String) As String Implements IDictionaryNationsInfo.GetNationName
        Return Me.InnerDic.ObtenerNombrePais(Trigram)
    End Function
    Public Function GetNationsArray() As Eng.INation() Implements IDictionaryNationsInfo.GetNationsArray
        Dim NationList As List(Of Nation)
        Dim Array As Global.Lorvivex.DigiIdentidad.Core.IPais()

        ' The result keeps this array's order, and an empty array gives an empty result; if the
        ' call returns Nothing, ToList throws ArgumentNullException.
        Array = Me.InnerDic.ObtenerArrayPaises()

        NationList = New List(Of Nation)
        Dim list = Array.ToList
        ' For example, an entry with Nombre A, Nacionalidad B and Trigrama C becomes a Nation with
        ' Name A, Nationality B and Trigram C.
        list.ForEach(Sub(X) NationList.Add(New Nation() With {.Name = X.Nombre, .Nationality = X.Nacionalidad, .Trigram = X.Trigrama}))

        Return NationList.ToArray()
    End Function

    Public Function GetNationsList() As System.Collections.Generic.List(Of Eng.Nation) Implements IDictionaryNationsInfo.GetNationsList
        Dim NationList As List(Of Nation)
        Dim list As Global.System.Collections.Generic.List(Of Global.Lorvivex.DigiIdentidad.Core.Pais)
        ' The inner result is already a List(Of Pais), so List.ForEach runs on it directly without
        ' a ToList copy; a Nothing result would throw NullReferenceException.
        list = Me.InnerDic.ObtenerListaPaises()

        NationList = New List(Of Nation)
        list.ForEach(Sub(X) NationList.Add(New Nation() With {.Name = X.Nombre, .Nationality = X.Nacionalidad, .Trigram = X.Trigrama}))

        Return NationList
    End Function

    Public Function GetTrigram(Nation As String) As String Implements IDictionaryNationsInfo.GetTrigram
        Return Me.InnerDic.ObtenerTrigrama(Nation)
    End Function

    Public Sub Save() Implements IDictionaryNationsInfo.Save
        Me.InnerDic.Guardar()
    End Sub

    Public Sub SaveAs(Path As String) Implements IDictionaryNationsInfo.SaveAs
        Me.InnerDic.GuardarComo(Path)
    End Sub


End Class
