Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces
Imports System.Runtime.InteropServices
Imports Lorvivex.LicenseManagementSystem.Misc
Imports System.Runtime.Remoting
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Practices.Unity

Namespace Main
<Guid("1A425ACB-1D90-4E91-BB8B-02CCF4477641")>
Public Class Agent : Implements Interfaces.IAgent
    ''' <summary>
    ''' Resolved once in the constructor and then reused by every InvokeFunction call on this
    ''' instance.
    ''' </summary>
    Private ReadOnly _ImplementedFunctions As IImplementedFunctions

    Public Sub New()
        ' The dependency is resolved before any other setup, so if AgentIoC cannot resolve it the
        ' constructor throws and no Agent is created.
        _ImplementedFunctions = AgentIoC.Container.Resolve(Of IImplementedFunctions)
        InitializeSystem()
    End Sub

    Private Sub InitializeSystem()
        ' Windows Forms applies visual styles only to controls created after this call, so it runs
        ' at construction time, before any licensing dialog can be shown.
        Application.EnableVisualStyles()
    End Sub


    ''' <summary>
    ''' Every argument arrives as a string and each case reads it by position. Integer.Parse throws
    ''' FormatException on non-numeric text, and a short array throws IndexOutOfRangeException.
    ''' Neither is caught here, so both reach the caller instead of becoming a response.
    ''' </summary>
    Public Function InvokeFunction(ByVal FunctionName As String, ByRef params() As String) As Interfaces.IResponse Implements Interfaces.IAgent.InvokeFunction


        'Operaciones basicas al invocar cualquier función
        Dim uc As New CultureDetector
        ' The UI culture is set on each call before logging and dispatch, so texts built by the
        ' called function use that culture.
        uc.SetUICulture()

        LogModule.LogToFile("----------------------------")
        LogModule.LogToFile("Función Invoke: Llamando " & FunctionName)

        Select Case FunctionName
            Case "CanIRun"
                ' With three arguments the caller omits the leading name, which is then fixed to
                ' "DigiIdentidad" and the integers shift down by one; {"5","2","1"} becomes
                ' CanIRun("DigiIdentidad", 5, 2, 1).
                If params.Count = 4 Then
                    Return _ImplementedFunctions.CanIRun(params(0).ToString, Integer.Parse(params(1)), Integer.Parse(params(2)), Integer.Parse(params(3)))
                ElseIf params.Count = 3 Then
                    Return _ImplementedFunctions.CanIRun("DigiIdentidad", Integer.Parse(params(0)), Integer.Parse(params(1)), Integer.Parse(params(2)))
                Else
                    Throw New Exception("Número de parámetros incorrecto para la función CanIRun, Debe suministrar 4 parámetros")
                End If

            Case "CanIUpdate"
                Return _ImplementedFunctions.CanIUpdate(params(0).ToString, Integer.Parse(params(1)), Integer.Parse(params(2)))

            Case "GiveMeMyIdComputer"
                Return _ImplementedFunctions.GiveMeMyIdComputer

            Case "HaveIRight"
                Return _ImplementedFunctions.HaveIRight(params(0).ToString, Integer.Parse(params(1)))

            Case "CanIRunBackwardCompatibility"
                ' The fifth argument is passed through as a string without parsing.
                Return _ImplementedFunctions.CanIRunBackwardCompatibility(params(0).ToString, Integer.Parse(params(1)), Integer.Parse(params(2)), Integer.Parse(params(3)), params(4))

            Case "CanIRunWithoutUI"
                Return _ImplementedFunctions.CanIRunWithoutUI(params(0).ToString, Integer.Parse(params(1)), Integer.Parse(params(2)), Integer.Parse(params(3)), params(4).ToString, params(5).ToString)

            Case "GetServerInformation"
                Return _ImplementedFunctions.GetServerInformation

            ' A name matched by none of the cases produces a response carrying that name, not an
            ' exception.
            Case Else
                Return ResponseStore.CreateIResponse(EnumResponseCode.NoExisteFuncion, FunctionName)
        End Select


    End Function

    Public Function ImplementedFunctions() As String() Implements Interfaces.IAgent.ImplementedFunctions
        ' The names are read by reflection from the interface, not from the Select Case above. A
        ' method added to IImplementedFunctions is listed here but still answered as unknown until
        ' a case for it exists.
        Return (From method As MethodInfo In GetType(IImplementedFunctions).GetMethods Select method.Name).ToArray
    End Function

End Class
End Namespace
