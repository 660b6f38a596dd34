' Models one row of a left and a right box and builds the row's label from them; Text comparison
' makes the label equality test in GetEtiqueta case-insensitive.
Option Compare Text
Namespace DigiIdentidad.OMR.Acuses
''' <summary>
''' Las filas encuadran casillas: una casilla izquierda y una casilla derecha.
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class Fila

    Public Property NumeroFila As Object = 0

    Public Property Separador As String = " | "

    Public Property CasillaIzqda As New Casilla

    Public Property CasillaDcha As New Casilla

    ''' <summary>
    ''' Parameterless constructor needed by serialization and by CloneUtility's
    ''' Activator.CreateInstance; it leaves both boxes as new default Casilla objects.
    ''' </summary>
    Sub New()
    End Sub


    ''' <summary>
    ''' Each box gets its type and the description the parent model returns for that type, so
    ''' modeloPadre must not be Nothing.
    ''' </summary>
    Sub New(ByVal numeroFila As Int32, ByVal tipoCasillaIzqda As CasillaTypeEnum, ByVal tipoCasillaDcha As CasillaTypeEnum, ByVal modeloPadre As AcuseRecibo)

        Me.NumeroFila = numeroFila
        Me.CasillaIzqda = New Casilla(tipoCasillaIzqda, modeloPadre.GetCasillaTypeDescription(tipoCasillaIzqda))
        Me.CasillaDcha = New Casilla(tipoCasillaDcha, modeloPadre.GetCasillaTypeDescription(tipoCasillaDcha))

    End Sub

    ''' <summary>
    ''' Returns the label of whichever box has a defined type; when both are defined, matching
    ''' labels give one copy and different ones are joined by Separador. Example: "Sí" and "No" give
    ''' "Sí | No", and two No_definida boxes give an empty string.
    ''' </summary>
    Public Function GetEtiqueta() As String
        Dim resultado As String = String.Empty

        If CasillaIzqda.TipoCasilla = CasillaTypeEnum.No_definida And CasillaDcha.TipoCasilla = CasillaTypeEnum.No_definida Then
            resultado = String.Empty
        ElseIf CasillaIzqda.TipoCasilla <> CasillaTypeEnum.No_definida And CasillaDcha.TipoCasilla = CasillaTypeEnum.No_definida Then
            resultado = CasillaIzqda.Etiqueta
        ElseIf CasillaIzqda.TipoCasilla = CasillaTypeEnum.No_definida And CasillaDcha.TipoCasilla <> CasillaTypeEnum.No_definida Then
            resultado = CasillaDcha.Etiqueta
        ElseIf CasillaIzqda.Etiqueta = CasillaDcha.Etiqueta Then
            resultado = CasillaIzqda.Etiqueta
        Else
            resultado = CasillaIzqda.Etiqueta & Separador & CasillaDcha.Etiqueta
        End If

        Return resultado
    End Function
End Class
End Namespace
