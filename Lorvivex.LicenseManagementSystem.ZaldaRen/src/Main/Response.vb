Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces
Imports System.Runtime.InteropServices
Imports Lorvivex.LicenseManagementSystem.Misc

Namespace Main
<Guid("4868490A-1280-4881-AEC0-8D3CCF94FFCA")>
Public Class Response : Implements Interfaces.IResponse
    Public Property Response As Boolean Implements Interfaces.IResponse.Response
    Public Property Code As Interfaces.EnumResponseCode Implements Interfaces.IResponse.Code
    Public Property Reason As String Implements Interfaces.IResponse.Reason
    Public Property Message As String Implements Interfaces.IResponse.Message
    Public Property AdditionalData As String Implements Interfaces.IResponse.AdditionalData
    Public Property ExpireDate As String Implements Interfaces.IResponse.ExpireDate
    Public Property LicenseType As Interfaces.EnumlicenseType Implements Interfaces.IResponse.LicenseType
    Public Property ProductMode As Interfaces.EnumProductMode Implements Interfaces.IResponse.ProductMode

    ''' <summary>
    ''' Key and Value are reached only through the interface members. They are Nothing until the
    ''' first AddDataValue call and are kept the same length by it.
    ''' </summary>
    Private Property Key As String() Implements Interfaces.IResponse.Data
    Private Property Value As String() Implements Interfaces.IResponse.Value

    <ComVisible(False)>
    Public Sub AddDataValue(NewKey As String, NewValue As String) Implements Interfaces.IResponse.AddDataValue
        ' Grows both arrays by one and writes at the old count. With two pairs stored, cont is 2,
        ' ReDim Preserve Key(2) gives length 3, and the new pair lands at index 2. On the first
        ' call cont is 0 and ReDim creates one-element arrays from Nothing.
        Dim cont As Integer = 0
        cont = DataValuesCount

        ReDim Preserve Key(cont)
        ReDim Preserve Value(cont)

        Me.Key(cont) = NewKey
        Me.Value(cont) = NewValue
    End Sub

    ''' <summary>
    ''' Returns a two-element array {key, value}. An index above the upper bound raises
    ''' IndexOutOfRangeException explicitly, and a negative index fails at the array access.
    ''' </summary>
    Public Function GetDataValue(index As Integer) As String() Implements Interfaces.IResponse.GetDataValue
        If index > UBound(Key) Then
            Throw New IndexOutOfRangeException
        End If
        Return New String() {Me.Key(index), Me.Value(index)}
    End Function

    ''' <summary>
    ''' Builds a multi-line text with one labelled line per status field, followed by the stored
    ''' pairs as "key-&gt;value" in insertion order.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim r As String = "Respuesta:"
        If Me.Response Then
            r &= "SI" & Environment.NewLine
        Else
            r &= "NO" & Environment.NewLine
        End If
        r &= "Codigo:" & Me.Code.ToString & Environment.NewLine
        r &= "Razón:" & Me.Reason & Environment.NewLine
        r &= "Mensaje:" & Me.Message & Environment.NewLine
        r &= "Caducidad:" & Me.ExpireDate & Environment.NewLine
        r &= "Tipo de Licencia:" & Me.LicenseType.ToString & Environment.NewLine
        r &= "Modalidad del producto:" & Me.ProductMode.ToString & Environment.NewLine
        r &= "Otros Datos:" & Me.AdditionalData & Environment.NewLine

        For i As Integer = 0 To Me.DataValuesCount - 1
            Dim info() As String = GetDataValue(i)
            r &= info(0) & "->" & info(1) & Environment.NewLine
        Next
        Return r
    End Function

    Public ReadOnly Property DataValuesCount As Integer Implements Interfaces.IResponse.DataValuesCount
        Get
            ' Before any pair is added, Key is Nothing. The resulting exception is caught and 0
            ' returned, which is what lets AddDataValue start at index 0.
            Try
                Return Me.Key.Length
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

End Class
End Namespace
