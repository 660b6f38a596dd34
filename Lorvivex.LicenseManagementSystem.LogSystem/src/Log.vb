Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Reflection


Namespace Main

    Public Class Chronometer
        Private ReadOnly _Chronos As Stopwatch

        Public Sub New()
            _Chronos = New Stopwatch
        End Sub


        Public Sub StartChrono()
            ' Reset before Start so each timing begins at zero; Start alone would add to the time
            ' already counted.
            _Chronos.Reset()
            _Chronos.Start()
        End Sub

        Public Function StopChrono() As Long
            _Chronos.Stop()
            ' These are Stopwatch ticks, not TimeSpan ticks; divide by Stopwatch.Frequency for
            ' seconds, e.g. 25,000,000 ticks at a frequency of 10,000,000 is 2.5 s.
            Return _Chronos.ElapsedTicks
        End Function


        ''' <summary>
        ''' Reads the count without stopping, so while running each call returns a larger value.
        ''' </summary>
        Public Function ElapsedTime() As Long
            Return _Chronos.ElapsedTicks
        End Function
    End Class

    Public Module Log

        ''' <summary>
        ''' Log the message as information
        ''' </summary>
        ''' <param name="msg"></param>
        ''' <remarks></remarks>
        Public Sub LogInformation(ByVal msg As String)
            System.Diagnostics.Trace.TraceInformation(msg)
        End Sub

        ''' <summary>
        ''' Log the message as error
        ''' </summary>
        ''' <param name="msg"></param>
        ''' <remarks></remarks>
        Public Sub LogError(ByVal msg As String)
            System.Diagnostics.Trace.TraceError(msg)
        End Sub

        ''' <summary>
        ''' To log to console application
        ''' </summary>
        ''' <param name="msg"></param>
        ''' <remarks></remarks>
        <System.Diagnostics.Conditional("DEBUG")> _
        Public Sub LogDebugToConsole(ByVal msg As String)
        End Sub

        ''' <summary>
        ''' Log the waiting request form a client by WCF service
        ''' </summary>
        ''' <param name="operationContext">The incomming request</param>
        ''' <remarks></remarks>
        Public Sub LogWCFRequest(ByVal operationContext As OperationContext)
            'get the name of the call method
            Dim methodName As String = New StackTrace().GetFrame(1).GetMethod().Name
            ' Get the client ip address (the request caller)
            Dim clientIP As RemoteEndpointMessageProperty = DirectCast(operationContext.IncomingMessageProperties(RemoteEndpointMessageProperty.Name), RemoteEndpointMessageProperty)
        End Sub


        ''' <summary>
        ''' The caller passes its own method name here instead of having it read from the stack
        ''' trace.
        ''' </summary>
        Public Sub LogWCFRequest(ByVal operationContext As OperationContext, ByVal WCFMethodName As String)
            Dim clientIP As RemoteEndpointMessageProperty = DirectCast(operationContext.IncomingMessageProperties(RemoteEndpointMessageProperty.Name), RemoteEndpointMessageProperty)
        End Sub


    End Module
End Namespace


''' <summary>
''' Simple logger to log in file
''' </summary>
''' <remarks></remarks>
Public Class SimpleFileLogger
    Public Property Path As String
    Public Sub New(pPath As String)
        Path = pPath
    End Sub

    ''' <summary>
    ''' log to a file
    ''' </summary>
    ''' <param name="logInformation"></param>
    ''' <remarks></remarks>
    Public Sub LogToFile(logInformation As String)
        ' A null or empty path skips file logging without any error.
        If Not String.IsNullOrEmpty(Path) Then
            ' True appends to the file and creates it if it does not exist yet.
            Dim logFile As New System.IO.StreamWriter(Path, True)
            ' Local time in the current culture's format.
            Dim logMessageWithDate As String = System.DateTime.Now.ToString() & " - " & logInformation
            logFile.WriteLine(logMessageWithDate)
            logFile.Close()
        End If
    End Sub
End Class
