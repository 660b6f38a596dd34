''' <summary>
''' Presents a DiccionarioGenerico to English-named callers. Every method forwards exactly one call
''' to InnerGenericDictionary and returns its result unchanged; no validation or caching lives here.
''' Several methods are pairs over one inner query family that differ only in return shape: a List,
''' an array, or a single first match. The wrapped instance is the only state, so every read and
''' write, Sensibilidad included, acts on it.
''' </summary>
<Global.System.Runtime.InteropServices.Guid("65001431-B9C2-4583-9FAA-2A7206F63189")> _
Public Class GenericDictionary
    Implements IGenericDictionary

    ''' <summary>
    ''' Typed as the concrete DiccionarioGenerico rather than its interface; SetSensibility writes
    ''' its Sensibilidad property.
    ''' </summary>
    Private Property InnerGenericDictionary As Global.Lorvivex.DigiIdentidad.Core.DiccionarioGenerico
    ''' <summary>
    ''' Creates and keeps a new DiccionarioGenerico built from LoadPath.
    ''' </summary>
    Sub New(ByVal LoadPath As String)
        InnerGenericDictionary = New Global.Lorvivex.DigiIdentidad.Core.DiccionarioGenerico(LoadPath)
    End Sub
    ''' <summary>
    ''' Wraps a dictionary the engine already holds (Dictionaries over Diccionarios).
    ''' </summary>
    Friend Sub New(ByVal Inner As Global.Lorvivex.DigiIdentidad.Core.IDiccionarioGenerico)
        ' DirectCast requires Inner to actually be a DiccionarioGenerico. Any other
        ' IDiccionarioGenerico implementation throws InvalidCastException, and Nothing passes
        ' through as Nothing. The reference is kept, so changes made here are seen by the caller.
        InnerGenericDictionary = DirectCast(Inner, Global.Lorvivex.DigiIdentidad.Core.DiccionarioGenerico)
    End Sub
    Public Sub AddNewCorrection(Right As String, NotRight As String) Implements IGenericDictionary.AddNewCorrection
        ' Passes Right first and NotRight second to AnadirNuevaCorreccion, keeping that order.
        Me.InnerGenericDictionary.AnadirNuevaCorreccion(Right, NotRight)
    End Sub

    Public Sub CreateNewKey(Key As String) Implements IGenericDictionary.CreateNewKey
        Me.InnerGenericDictionary.CrearNuevaClave(Key)
    End Sub

    Public Sub DeleteCorrection(Key As String, Correction As String) Implements IGenericDictionary.DeleteCorrection
        ' Needs both the key and the correction, whereas DeleteKey forwards only the key and so
        ' acts on the whole key.
        Me.InnerGenericDictionary.EliminarCorreccion(Key, Correction)
    End Sub

    Public Sub DeleteKey(Key As String) Implements IGenericDictionary.DeleteKey
        Me.InnerGenericDictionary.EliminarClave(Key)
    End Sub

    Public Function ExisteCorrection(Key As String, Correction As String) As Boolean Implements IGenericDictionary.ExisteCorrection
        Return Me.InnerGenericDictionary.ExisteCorreccion(Key, Correction)
    End Function

    Public Function ExistsKey(Key As String) As Boolean Implements IGenericDictionary.ExistsKey
        Return Me.InnerGenericDictionary.ExisteClave(Key)
    End Function

    Public Sub ForceLoad() Implements IGenericDictionary.ForceLoad
        Me.InnerGenericDictionary.ForzarCarga()
    End Sub

    Public Function GetCorrection(Word As String) As String Implements IGenericDictionary.GetCorrection
        ' Takes a word rather than a key; the lookup itself is done by ObtenerCorreccion.
        Return Me.InnerGenericDictionary.ObtenerCorreccion(Word)
    End Function

    Public Function GetCorrectionsArray(Clave As String) As String() Implements IGenericDictionary.GetCorrectionsArray
        Return Me.InnerGenericDictionary.ObtenerArrayDeCorrecciones(Clave)
    End Function

    Public Function GetFirstPosibleCorrectionsWithSameEnds(Word As String) As String Implements IGenericDictionary.GetFirstPosibleCorrectionsWithSameEnds
        ' Returns a single string from PrimeraCorreccionProbableConMismoFinal.
        ' GetPosibleCorrectionsWithSameEnds and GetPosibleCorrectionsWithSameEndArray return the
        ' List and array from the matching inner calls.
        Return Me.InnerGenericDictionary.PrimeraCorreccionProbableConMismoFinal(Word)
    End Function

    Public Function GetFirstPosibleCorrectionsWithSameStarts(Word As String) As String Implements IGenericDictionary.GetFirstPosibleCorrectionsWithSameStarts
        ' Start-side counterpart of the method above, backed by
        ' PrimeraCorreccionProbableConMismoPrincipio.
        Return Me.InnerGenericDictionary.PrimeraCorreccionProbableConMismoPrincipio(Word)
    End Function

    Public Function GetKeysArray() As String() Implements IGenericDictionary.GetKeysArray
        ' Array form of GetListOfKeys; the two call different inner methods, so each shape comes
        ' straight from the inner dictionary.
        Return Me.InnerGenericDictionary.ObtenerArrayDeClaves
    End Function

    Public Function GetListOfCorrections(Key As String) As System.Collections.Generic.List(Of String) Implements IGenericDictionary.GetListOfCorrections
        Return Me.InnerGenericDictionary.ObtenerListaDeCorrecciones(Key)
    End Function

    Public Function GetListOfKeys() As System.Collections.Generic.ICollection(Of String) Implements IGenericDictionary.GetListOfKeys
        ' Returns the inner ICollection as given, without copying it here.
        Return Me.InnerGenericDictionary.ObtenerListaDeClaves()
    End Function

    Public Function GetNearestKey(Word As String) As String Implements IGenericDictionary.GetNearestKey
        Return Me.InnerGenericDictionary.ObtenerClaveMasCercana(Word)
    End Function

    ''' <summary>
    ''' The array form of GetPosibleListOfKeys: the probable keys for a word that need not be a key.
    ''' </summary>
    Public Function GetPosibleCorrectionsArray(Word As String) As String() Implements IGenericDictionary.GetPosibleCorrectionsArray
        Return Me.InnerGenericDictionary.ObtenerArrayClavesProbables(Word)
    End Function

    Public Function GetPosibleCorrectionsWithSameEndArray(Word As String) As String() Implements IGenericDictionary.GetPosibleCorrectionsWithSameEndArray
        Return Me.InnerGenericDictionary.ArrayCorreccionesProbablesConMismoFinal(Word)
    End Function

    Public Function GetPosibleCorrectionsWithSameStartsArray(Word As String) As String() Implements IGenericDictionary.GetPosibleCorrectionsWithSameStartsArray
        Return Me.InnerGenericDictionary.ArrayCorreccionesProbablesConMismoPrincipio(Word)
    End Function

    Public Function GetPosibleCorrectionsWithSameEnds(Word As String) As System.Collections.Generic.List(Of String) Implements IGenericDictionary.GetPosibleCorrectionsWithSameEnds
        Return Me.InnerGenericDictionary.CorreccionesProbablesConMismoFinal(Word)
    End Function

    Public Function GetPosibleCorrectionsWithSameStarts(Word As String) As System.Collections.Generic.List(Of String) Implements IGenericDictionary.GetPosibleCorrectionsWithSameStarts
        Return Me.InnerGenericDictionary.CorreccionesProbablesConMismoPrincipio(Word)
    End Function

    Public Function GetPosibleListOfKeys(Word As String) As System.Collections.Generic.List(Of String) Implements IGenericDictionary.GetPosibleListOfKeys
        ' List form matching GetPosibleCorrectionsArray; both go to the ClavesProbables calls, not
        ' to the correction-ending or correction-start ones.
        Return Me.InnerGenericDictionary.ObtenerListaClavesProbables(Word)
    End Function

    Public Sub Save() Implements IGenericDictionary.Save
        Me.InnerGenericDictionary.Guardar()
    End Sub

    Public Sub SaveAs(Path As String) Implements IGenericDictionary.SaveAs
        ' Forwards Path unchanged, whereas Save passes no path at all.
        Me.InnerGenericDictionary.GuardarComo(Path)
    End Sub

    Public Sub SetSensibility(Sens As Integer) Implements IGenericDictionary.SetSensibility
        ' No range check is made here; Sens is written as given to the inner Sensibilidad
        ' property.
        Me.InnerGenericDictionary.Sensibilidad = Sens
    End Sub
End Class
