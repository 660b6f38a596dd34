' The calculator works out which changes would merge DCombine's keys and corrections into Dbase,
' and returns them as a list of ActionOverDictionary objects that all target Dbase. It reads both
' dictionaries but changes neither, and both properties must be set before CalculateDiffs is
' called. Keys come in DCombine's key order. Each new key's AddKey action comes right before its
' corrections, so executing the list in order creates the key first.
Imports Lorvivex.DigiIdentidad.Core


Namespace DigiIdentidad.EditorDeDiccionarios

''' <summary>
''' Clase utilizada para calcular las diferencias entre dos diccionarios
''' </summary>
Public Class DiffCalculator

#Region "Variables"

    Private _Dbase As IDiccionarioGenerico
    Private _DCombine As IDiccionarioGenerico

#End Region

#Region "Propiedades"

    Public Property Dbase() As IDiccionarioGenerico
        Get
            Return _Dbase
        End Get
        Set(value As IDiccionarioGenerico)
            _Dbase = value
        End Set
    End Property

    Public Property DCombine() As IDiccionarioGenerico
        Get
            Return _DCombine
        End Get
        Set(value As IDiccionarioGenerico)
            _DCombine = value
        End Set
    End Property

#End Region

#Region "Metodos públicos"

    ''' <summary>
    ''' Función que calcula la diferencia entre dos diccionarios
    ''' </summary>
    Public Function CalculateDiffs() As List(Of ActionOverDictionary)

        Dim myDictActions As List(Of ActionOverDictionary) = New List(Of ActionOverDictionary)

        Dim clavesDcombine As String() = DCombine.ObtenerArrayDeClaves()

        For Each clave As String In clavesDcombine

            Dim isNewKey As Boolean = False

            Dim newKeyAction As ActionOverDictionary = Nothing

            ' A key that Dbase lacks gets an AddKey action, and it goes into the list before any
            ' of that key's corrections.
            If Not Dbase.ExisteClave(clave) Then
                newKeyAction = New ActionOverDictionary() With {.ActionType = EnumDictionaryActionType.AddKey, .Correction = String.Empty, .Dictionary = Me.Dbase, .Key = clave, .PrerequisiteAction = Nothing}

                isNewKey = True

                myDictActions.Add(newKeyAction)
            End If

            Dim correcciones As String() = DCombine.ObtenerArrayDeCorrecciones(clave)

            For Each correccion As String In correcciones

                ' Only the space character is removed here, so "ca sa" becomes "casa". Other
                ' whitespace at the ends is dealt with by the Trim calls below.
                correccion = correccion.Replace(" ", String.Empty)

                ' A correction that matches its own key is skipped. For example, key " casa" and
                ' correction "ca sa" both compare as "casa".
                If correccion.Trim() <> clave.Trim() Then

                    Dim xAction As ActionOverDictionary


                    ' A new key has no corrections in Dbase, so every correction is emitted and
                    ' linked to the AddKey action through PrerequisiteAction.
                    If isNewKey Then

                        xAction = New ActionOverDictionary() With {.ActionType = EnumDictionaryActionType.addCorrectionToKey, .Correction = correccion, .Dictionary = Me.Dbase, .Key = clave, .PrerequisiteAction = newKeyAction}

                        myDictActions.Add(xAction)
                    Else
                        ' For an existing key, a correction is emitted only if Dbase does not
                        ' already have it. Dbase is never updated during the loop, so a correction
                        ' repeated in DCombine produces one action each time it appears.
                        Dim tmpCorrection = Me.Dbase.ObtenerListaDeCorrecciones(clave)

                        If Not tmpCorrection.Contains(correccion) Then
                            xAction = New ActionOverDictionary() With {.ActionType = EnumDictionaryActionType.addCorrectionToKey, .Correction = correccion, .Dictionary = Me.Dbase, .Key = clave, .PrerequisiteAction = Nothing}

                            myDictActions.Add(xAction)
                        End If
                    End If

                End If
            Next

        Next

        ' The list only describes changes; calling execute on each action in order applies them to
        ' Dbase.
        Return myDictActions
    End Function

#End Region

End Class

End Namespace
