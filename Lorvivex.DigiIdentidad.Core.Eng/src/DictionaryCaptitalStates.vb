' Wraps an IDiccionarioCiudadesProvincias for English callers. Most methods forward one call to
' innerDic, while the two GetCapitalStates methods read its entries and copy each into a new
' CapitalState, mapping Nombre to Name and Provincia to State. innerDic, set by the LoadPath or
' Friend constructor, is the working state. The public CaptitalStates list is separate from it and
' is not filled by any method here.
Imports Lorvivex.DigiIdentidad.Core

<Global.System.Runtime.InteropServices.Guid("2C048820-9B01-4B40-9464-AD5844645298")> _
Public Class DictionaryCaptitalStates
    Implements IDictionaryCaptitalStates

    ''' <summary>
    ''' Plain auto-property; GetCapitalStatesArray and GetCapitalStatesList build fresh lists and
    ''' never read or update it.
    ''' </summary>
    Public Property CaptitalStates As List(Of CapitalState) Implements IDictionaryCaptitalStates.CaptitalStates

    Private Property innerDic As IDiccionarioCiudadesProvincias
    ''' <summary>
    ''' Leaves innerDic unset; the forwarding methods need one of the other two constructors.
    ''' </summary>
    Sub New()

    End Sub
    Sub New(LoadPath As String)
        innerDic = New DiccionarioCiudadesProvincias(LoadPath)
    End Sub
    ''' <summary>
    ''' Keeps the given instance rather than a copy, so both sides share one dictionary.
    ''' </summary>
    Friend Sub New(Inner As IDiccionarioCiudadesProvincias)
        innerDic = Inner
    End Sub
    Public Sub CreateCaptitalState(City As String, State As String) Implements IDictionaryCaptitalStates.CreateCaptitalState
        innerDic.CrearNuevaCiudadProvincia(City, State)
    End Sub
    Public Function ExistCity(City As String) As Boolean Implements IDictionaryCaptitalStates.ExistCity
        Return innerDic.ExisteCiudad(City)
    End Function
    Public Sub ForceLoad() Implements IDictionaryCaptitalStates.ForceLoad
        innerDic.ForzarCarga()
    End Sub
    Public Function GetCapitalStatesArray() As Eng.ICapitalState() Implements IDictionaryCaptitalStates.GetCapitalStatesArray

        Dim stateList As Global.System.Collections.Generic.List(Of CapitalState)
        Dim array As Global.System.Collections.Generic.IEnumerable(Of Global.Lorvivex.DigiIdentidad.Core.ICiudadProvincia)
        Dim ciudadesProvincias As ICiudadProvincia()

        ' The result keeps this array's order; an empty array gives an empty result.
        ciudadesProvincias = Me.innerDic.ObtenerArrayCiudadesProvincias()

        array = ciudadesProvincias

        stateList = New List(Of CapitalState)
        ' ToList copies the entries; if the inner call returned Nothing, ToList throws
        ' ArgumentNullException here.
        Dim list = array.ToList
        ' One new CapitalState per entry. For example, an entry with Nombre A and Provincia B
        ' yields Name A and State B.
        list.ForEach(Sub(X) stateList.Add(New CapitalState() With {.Name = X.Nombre, .State = X.Provincia}))
        Return stateList.ToArray
    End Function

    Public Function GetCapitalStatesList() As System.Collections.Generic.IEnumerable(Of Eng.ICapitalState) Implements IDictionaryCaptitalStates.GetCapitalStatesList

        Dim stateList As Global.System.Collections.Generic.List(Of CapitalState)
        Dim list As Global.System.Collections.Generic.IEnumerable(Of Global.Lorvivex.DigiIdentidad.Core.ICiudadProvincia)

        list = Me.innerDic.ObtenerListaCiudadesProvincias
        stateList = New List(Of CapitalState)
        ' Same mapping as GetCapitalStatesArray but over ObtenerListaCiudadesProvincias; the List
        ' is handed back typed only as IEnumerable.
        list.ToList.ForEach(Sub(X) stateList.Add(New CapitalState() With {.Name = X.Nombre, .State = X.Provincia}))

        Return stateList
    End Function
    Public Function GetCities(StateName As String) As System.Collections.Generic.List(Of String) Implements IDictionaryCaptitalStates.GetCities
        ' Returns the inner method's List as given, with no copy made here.
        Return Me.innerDic.ObtenerCiudades(StateName)
    End Function

    Public Function GetState(CityName As String) As String Implements IDictionaryCaptitalStates.GetState
        Return Me.innerDic.ObtenerProvincia(CityName)
    End Function

    Public Sub Save() Implements IDictionaryCaptitalStates.Save
        Me.innerDic.Guardar()
    End Sub

    Public Sub SaveAs(Path As String) Implements IDictionaryCaptitalStates.SaveAs
        Me.innerDic.GuardarComo(Path)
    End Sub
End Class
