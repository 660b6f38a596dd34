#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for WPF
    ''' projects.
    ''' </summary>
    ''' <remarks></remarks>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        ''' <summary>
        ''' ThreadSafeObjectProvider keeps a separate instance per thread, so My.Computer, My.User,
        ''' My.Windows and My.Log are per-thread objects.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        Private s_Windows As New ThreadSafeObjectProvider(Of Global.Lorvivex.DigiIdentidad.DigiIdentidad.My.MyWpfExtension.MyWindows)
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)
        ''' <summary>
        ''' Returns the Application object for your WPF Application
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Application() As Application
            Get
                ' Nothing when no WPF Application is running; throws if Application.Current is not
                ' this project's Application type.
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property
        ''' <summary>
        ''' Provides access to WPF windows defined in this application.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Windows() As Global.Lorvivex.DigiIdentidad.DigiIdentidad.My.MyWpfExtension.MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' Default window instances are per thread, so a window created through My.Windows
                ' on one thread is not the one seen on another.
                Return s_Windows.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Returns type-safe information about the user of the executing application.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Returns information about the computer running the executing application
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Returns the Application Log object for this application.
        ''' This log can be configured in your application configuration file.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance()
            End Get
        End Property
#Region "Window creation helpers"
        ''' <summary>
        ''' Provide strongly-typed access to all Windows in this application.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        Friend NotInheritable Class MyWindows
            ' The window properties are written out below, so the class asks the compiler for no
            ' My group (which would make them a second time).
            ''' <summary>
            ''' ThreadStatic, so each thread tracks only the window types it is constructing itself.
            ''' </summary>
            <Global.System.ThreadStatic()> Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable
            ''' <summary>
            ''' Used internally to cache WPF windows defined in this application
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public m_BocadilloAceptarProcesar As BocadilloAceptarProcesar
            ''' <summary>
            ''' Used internally to cache WPF windows defined in this application
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public m_Main As Main
            ''' <summary>
            ''' Used internally to cache WPF windows defined in this application
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public m_PedirFecha As PedirFecha
            ''' <summary>
            ''' Used internally to cache WPF windows defined in this application
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public m_SeleccionarDiccionariosARestaurar As SeleccionarDiccionariosARestaurar
            ''' <summary>
            ''' Used internally to cache WPF windows defined in this application
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public m_SeleccionarDuplicados As SeleccionarDuplicados
            ''' <summary>
            ''' Used internally to cache WPF windows defined in this application
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public m_VentanaAvisoHayDudososPorProcesar As VentanaAvisoHayDudososPorProcesar
            ''' <summary>
            ''' Used internally to cache WPF windows defined in this application
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public m_VentanaMensajeEspera As VentanaMensajeEspera
            ''' <summary>
            ''' Used internally to cache WPF windows defined in this application
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public m_WinAcuseFechaNotificador As WinAcuseFechaNotificador
            ''' <summary>
            ''' These overrides only hide the members from the editor list; behaviour is that of
            ''' Object.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode
            End Function
            ''' <summary>
            ''' Overloads rather than overrides Object.GetType, returning MyWindows for calls made
            ''' through this class.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Friend Overloads Function [GetType]() As Global.System.Type
                Return GetType(MyWindows)
            End Function
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function ToString() As String
                Return MyBase.ToString
            End Function

            ''' <summary>
            ''' Returns an existing instance unchanged. Otherwise the type is recorded as under
            ''' construction before New T() runs, so a window constructor that reads its own
            ''' My.Windows property throws instead of recursing.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal instance As T) As T
                If instance Is Nothing Then
                    If s_WindowBeingCreated IsNot Nothing Then
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            Throw New Global.System.InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable
                    End If
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Try
                        Return New T()
                    Finally
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                Else
                    Return instance
                End If
            End Function

            ''' <summary>
            ''' Only drops the reference; the window is not closed, and the next read of the
            ''' property builds a new one.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As {Global.System.Windows.Window})(ByRef instance As T)
                instance = Nothing
            End Sub

            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Sub New()
                MyBase.New()
            End Sub
            ''' <summary>
            ''' Gets or sets the instance of BocadilloAceptarProcesar which is the default instance of the form.
            ''' </summary>
            Public Property BocadilloAceptarProcesar() As BocadilloAceptarProcesar
                Get
                    ' The first read creates the window; later reads return the same instance
                    ' until it is set to Nothing.
                    m_BocadilloAceptarProcesar = Create__Instance__(m_BocadilloAceptarProcesar)
                    Return m_BocadilloAceptarProcesar
                End Get
                Set(ByVal value As BocadilloAceptarProcesar)
                    ' Assigning the current instance again is a no-op; any other non-Nothing value
                    ' throws; Nothing releases the cached instance.
                    If value IsNot m_BocadilloAceptarProcesar Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Dispose__Instance__(m_BocadilloAceptarProcesar)
                    End If
                End Set
            End Property
            ''' <summary>
            ''' Gets or sets the instance of Main which is the default instance of the form.
            ''' </summary>
            Public Property Main() As Main
                Get
                    ' Same lazy default-instance rule as the other windows: created on first read,
                    ' reused afterwards.
                    m_Main = Create__Instance__(m_Main)
                    Return m_Main
                End Get
                Set(ByVal value As Main)
                    ' Only Nothing may be assigned; it releases the cached Main without closing
                    ' it.
                    If value IsNot m_Main Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Dispose__Instance__(m_Main)
                    End If
                End Set
            End Property
            ''' <summary>
            ''' Gets or sets the instance of PedirFecha which is the default instance of the form.
            ''' </summary>
            Public Property PedirFecha() As PedirFecha
                Get
                    ' Created on first read and reused until the property is set to Nothing.
                    m_PedirFecha = Create__Instance__(m_PedirFecha)
                    Return m_PedirFecha
                End Get
                Set(ByVal value As PedirFecha)
                    ' Only Nothing may be assigned; it releases the cached instance.
                    If value IsNot m_PedirFecha Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Dispose__Instance__(m_PedirFecha)
                    End If
                End Set
            End Property
            ''' <summary>
            ''' Gets or sets the instance of SeleccionarDiccionariosARestaurar which is the default instance of the form.
            ''' </summary>
            Public Property SeleccionarDiccionariosARestaurar() As SeleccionarDiccionariosARestaurar
                Get
                    ' Created on first read and reused until the property is set to Nothing.
                    m_SeleccionarDiccionariosARestaurar = Create__Instance__(m_SeleccionarDiccionariosARestaurar)
                    Return m_SeleccionarDiccionariosARestaurar
                End Get
                Set(ByVal value As SeleccionarDiccionariosARestaurar)
                    ' Only Nothing may be assigned; it releases the cached instance.
                    If value IsNot m_SeleccionarDiccionariosARestaurar Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Dispose__Instance__(m_SeleccionarDiccionariosARestaurar)
                    End If
                End Set
            End Property
            ''' <summary>
            ''' Gets or sets the instance of SeleccionarDuplicados which is the default instance of the form.
            ''' </summary>
            Public Property SeleccionarDuplicados() As SeleccionarDuplicados
                Get
                    ' Created on first read and reused until the property is set to Nothing.
                    m_SeleccionarDuplicados = Create__Instance__(m_SeleccionarDuplicados)
                    Return m_SeleccionarDuplicados
                End Get
                Set(ByVal value As SeleccionarDuplicados)
                    ' Only Nothing may be assigned; it releases the cached instance.
                    If value IsNot m_SeleccionarDuplicados Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Dispose__Instance__(m_SeleccionarDuplicados)
                    End If
                End Set
            End Property
            ''' <summary>
            ''' Gets or sets the instance of VentanaAvisoHayDudososPorProcesar which is the default instance of the form.
            ''' </summary>
            Public Property VentanaAvisoHayDudososPorProcesar() As VentanaAvisoHayDudososPorProcesar
                Get
                    ' Created on first read and reused until the property is set to Nothing.
                    m_VentanaAvisoHayDudososPorProcesar = Create__Instance__(m_VentanaAvisoHayDudososPorProcesar)
                    Return m_VentanaAvisoHayDudososPorProcesar
                End Get
                Set(ByVal value As VentanaAvisoHayDudososPorProcesar)
                    ' Only Nothing may be assigned; it releases the cached instance.
                    If value IsNot m_VentanaAvisoHayDudososPorProcesar Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Dispose__Instance__(m_VentanaAvisoHayDudososPorProcesar)
                    End If
                End Set
            End Property
            ''' <summary>
            ''' Gets or sets the instance of VentanaMensajeEspera which is the default instance of the form.
            ''' </summary>
            Public Property VentanaMensajeEspera() As VentanaMensajeEspera
                Get
                    ' Created on first read and reused until the property is set to Nothing.
                    m_VentanaMensajeEspera = Create__Instance__(m_VentanaMensajeEspera)
                    Return m_VentanaMensajeEspera
                End Get
                Set(ByVal value As VentanaMensajeEspera)
                    ' Only Nothing may be assigned; it releases the cached instance.
                    If value IsNot m_VentanaMensajeEspera Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Dispose__Instance__(m_VentanaMensajeEspera)
                    End If
                End Set
            End Property
            ''' <summary>
            ''' Gets or sets the instance of WinAcuseFechaNotificador which is the default instance of the form.
            ''' </summary>
            Public Property WinAcuseFechaNotificador() As WinAcuseFechaNotificador
                Get
                    ' Created on first read and reused until the property is set to Nothing.
                    m_WinAcuseFechaNotificador = Create__Instance__(m_WinAcuseFechaNotificador)
                    Return m_WinAcuseFechaNotificador
                End Get
                Set(ByVal value As WinAcuseFechaNotificador)
                    ' Only Nothing may be assigned; it releases the cached instance.
                    If value IsNot m_WinAcuseFechaNotificador Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Dispose__Instance__(m_WinAcuseFechaNotificador)
                    End If
                End Set
            End Property
        End Class
#End Region
    End Module

End Namespace

Partial Class Application
    Inherits Global.System.Windows.Application

    ''' <summary>
    ''' My.Application.Info: the program's assembly information (folder, version, title...).
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend ReadOnly Property Info() As Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Get
            Return New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Global.System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property
End Class

#End If
