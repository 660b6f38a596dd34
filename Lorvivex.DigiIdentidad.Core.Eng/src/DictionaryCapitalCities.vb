''' <summary>
''' Exposes an inner IDiccionarioCiudadesPaises under English member names. Every method forwards
''' one call to InnerDic and returns its result unchanged, with no checks, caching or conversion
''' here. InnerDic is the only state. It is set either from a load path or from an existing
''' dictionary passed to the Friend constructor.
''' </summary>
<Global.System.Runtime.InteropServices.Guid("833FF320-DFE9-48D8-9A45-7E7F752002C1")> _
Public Class DictionaryCapitalCities
    Implements IDictionaryCapitalCities

    Private Property InnerDic As Global.Lorvivex.DigiIdentidad.Core.IDiccionarioCiudadesPaises
    ''' <summary>
    ''' Builds and keeps its own DiccionarioCiudadesPaises from LoadPath.
    ''' </summary>
    Sub New(LoadPath As String)
        Me.InnerDic = New Global.Lorvivex.DigiIdentidad.Core.DiccionarioCiudadesPaises(LoadPath)
    End Sub
    ''' <summary>
    ''' Stores the caller's instance itself, not a copy, so this wrapper and the caller act on one
    ''' dictionary.
    ''' </summary>
    Friend Sub New(Inner As Global.Lorvivex.DigiIdentidad.Core.IDiccionarioCiudadesPaises)
        Me.InnerDic = Inner
    End Sub
    Public Sub CreateNewCity(City As String, Nation As String) Implements IDictionaryCapitalCities.CreateNewCity
        Me.InnerDic.CrearNuevaCiudad(City, Nation)
    End Sub

    Public Sub DeleteKey(Key As String) Implements IDictionaryCapitalCities.DeleteKey
        Me.InnerDic.EliminarClave(Key)
    End Sub

    Public Function ExistCity(City As String) As Boolean Implements IDictionaryCapitalCities.ExistCity
        Return Me.InnerDic.ExisteCiudad(City)
    End Function

    Public Sub ForceLoad() Implements IDictionaryCapitalCities.ForceLoad
        Me.InnerDic.ForzarCarga()
    End Sub

    Public Function ObtainCityList() As System.Collections.Generic.ICollection(Of String) Implements IDictionaryCapitalCities.ObtainCityList
        Return Me.InnerDic.ObtenerListaDeCiudades
    End Function

    Public Function ObtainCityListArray() As String() Implements IDictionaryCapitalCities.ObtainCityListArray
        Return Me.InnerDic.ObtenerArrayDeCiudades()
    End Function

    Public Function ObtainNation(City As String) As String Implements IDictionaryCapitalCities.ObtainNation
        Return Me.InnerDic.ObtenerPais(City)
    End Function

    Public Sub Save() Implements IDictionaryCapitalCities.Save
        Me.InnerDic.Guardar()
    End Sub

    Public Sub SaveAs(Path As String) Implements IDictionaryCapitalCities.SaveAs
        Me.InnerDic.GuardarComo(Path)
    End Sub
    ''' <summary>
    ''' Sets nothing, so InnerDic stays Nothing; only the other two constructors give the forwarding
    ''' methods a dictionary to call.
    ''' </summary>
    Sub New()
    End Sub
End Class
