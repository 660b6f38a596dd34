Imports System.Xml
Imports System.Windows.Data
Imports System.Windows.Navigation
Imports System.Diagnostics
Imports System.Reflection
Imports Lorvivex.DigiIdentidad.Localization

''' <summary>
''' Interaction logic for WpfAboutBoxDigiIdentidad.xaml
''' </summary>
Partial Public Class WpfAboutBoxDigiIdentidad
    ''' <summary>
    ''' Protected so callers use the constructor that sets the owner window.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal parent As System.Windows.Window)
        MyClass.New()
        Me.Owner = parent
    End Sub

    Private Sub hyperlink_RequestNavigate(ByVal sender As System.Object, ByVal e As System.Windows.Navigation.RequestNavigateEventArgs)
        If e.Uri IsNot Nothing AndAlso Not String.IsNullOrEmpty(e.Uri.OriginalString) Then
            ' AbsoluteUri is valid only for an absolute Uri; the link opens through the shell's
            ' default handler for that scheme.
            Dim info As ProcessStartInfo = New ProcessStartInfo(e.Uri.AbsoluteUri)
            Process.Start(info)
            e.Handled = True
        End If
    End Sub

    Private Const propertyNameTitle As String = "Title"
    Public ReadOnly Property ProductTitle() As String
        Get
            Dim val As String = Me.CalculatePropertyValue(Of AssemblyTitleAttribute)(propertyNameTitle, _
                                                                                     WpfAboutBoxDigiIdentidad.xPathTitle)

            If String.IsNullOrEmpty(val) = True Then
                ' Falls back to the assembly's file name without extension, taken from its
                ' CodeBase.
                val = (System.IO.Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetExecutingAssembly().CodeBase))
            End If

            Return val
        End Get
    End Property

    Public ReadOnly Property Version() As String
        Get
            Dim val As String = String.Empty
            Dim asmVersion As System.Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
            If asmVersion IsNot Nothing Then
                val = asmVersion.ToString()
            Else
                val = Me.GetLogicalResourceString(WpfAboutBoxDigiIdentidad.xPathVersion)
            End If
            Return val
        End Get
    End Property

    Private Const propertyNameDescription As String = "Description"
    Public ReadOnly Property Description() As String
        Get
            ' Yields the first text with a period, a line break, a line of 16 underscores, a line
            ' break, then the second text, e.g. "A." newline "________________" newline "B".
            Return String.Format("{0}.{1}________________{2}{3}", LocalizeResources.GetString(ResourceKeys.aboutGestorDeDocumentos), _
                                                                 Environment.NewLine, _
                                                                 Environment.NewLine, _
                                                                 LocalizeResources.GetString(ResourceKeys.WpfAboutBoxDigiIdentidad_Description_programDesc))
        End Get
    End Property

    Private Const propertyNameProduct As String = "Product"
    Public ReadOnly Property Product() As String
        Get
            Return Me.CalculatePropertyValue(Of AssemblyProductAttribute)(propertyNameProduct, WpfAboutBoxDigiIdentidad.xPathProduct)
        End Get
    End Property

    Private Const propertyNameCopyright As String = "Copyright"
    Public ReadOnly Property Copyright() As String
        Get
            Return Me.CalculatePropertyValue(Of AssemblyCopyrightAttribute)(propertyNameCopyright, xPathCopyright)
        End Get
    End Property

    Private Const propertyNameCompany As String = "Company"
    Public ReadOnly Property Company() As String
        Get
            Return Me.CalculatePropertyValue(Of AssemblyCompanyAttribute)(propertyNameCompany, xPathCompany)
        End Get
    End Property

    Public ReadOnly Property LinkText() As String
        Get
            Return Me.GetLogicalResourceString(xPathLink)
        End Get
    End Property

    Public ReadOnly Property LinkUri() As String
        Get
            Return Me.GetLogicalResourceString(xPathLinkUri)
        End Get
    End Property

    ''' <summary>
    ''' Takes the first attribute of type T on the executing assembly and reads its public instance
    ''' property named propertyName. TryCast returns Nothing for a value that is not a String. In
    ''' VB, Nothing equals String.Empty under "=", so a missing attribute, a missing property, a
    ''' Nothing value and an empty string all fall back to the XPath lookup, which itself returns
    ''' String.Empty when nothing matches.
    ''' </summary>
    Private Function CalculatePropertyValue(Of T)(ByVal propertyName As String, ByVal xpathQuery As String) As String
        Dim val As String = String.Empty
        Dim attributes As Object() = Assembly.GetExecutingAssembly().GetCustomAttributes(GetType(T), False)
        If attributes.Length > 0 Then
            Dim titleAttribute As T = DirectCast(attributes(0), T)
            Dim titleProperty As PropertyInfo = titleAttribute.GetType().GetProperty(propertyName, BindingFlags.Instance Or BindingFlags.[Public])
            If titleProperty IsNot Nothing Then
                val = TryCast(titleProperty.GetValue(attributes(0), Nothing), String)
            End If
        End If
        ' fallback
        If val = String.Empty Then
            val = Me.GetLogicalResourceString(xpathQuery)
        End If

        Return val
    End Function


    Protected Overridable ReadOnly Property ResourceXmlDocument() As XmlDocument
        Get
            ' The resource is looked up only while xmlDoc is Nothing. A missing provider leaves it
            ' Nothing, so the lookup is tried again on the next call.
            If Me.xmlDoc Is Nothing Then
                Dim aboutProvider As XmlDataProvider = TryCast(Me.TryFindResource("aboutProvider"), XmlDataProvider)
                If aboutProvider IsNot Nothing Then
                    Me.xmlDoc = aboutProvider.Document
                End If
            End If
            Return Me.xmlDoc
        End Get
    End Property

    Protected Overridable Function GetLogicalResourceString(ByVal xpathQuery As String) As String
        Dim val As String = String.Empty
        Dim docAbout As XmlDocument = Me.ResourceXmlDocument
        If docAbout IsNot Nothing Then
            Dim node As XmlNode = docAbout.SelectSingleNode(xpathQuery)
            If node IsNot Nothing Then
                ' An XPath ending in "/@Uri" selects an attribute, whose Value is the text;
                ' element nodes give their InnerText.
                If TypeOf node Is XmlAttribute Then
                    val = node.Value
                Else
                    val = node.InnerText
                End If
            End If
        End If
        Return val
    End Function

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles _okButton.Click

    End Sub

    ''' <summary>
    ''' The paths reuse the property-name constants, so "ApplicationInfo/Title" names the same field
    ''' as AssemblyTitleAttribute.Title. xPathLinkUri selects the Uri attribute of the Link element.
    ''' </summary>
    Private Const xPathRoot As String = "ApplicationInfo/"
    Private Const xPathTitle As String = xPathRoot + propertyNameTitle
    Private Const xPathVersion As String = xPathRoot + "Version"
    Private Const xPathDescription As String = xPathRoot + "Description"
    Private Const xPathProduct As String = xPathRoot + propertyNameProduct
    Private Const xPathCopyright As String = xPathRoot + propertyNameCopyright
    Private Const xPathCompany As String = xPathRoot + propertyNameCompany
    Private Const xPathLink As String = xPathRoot + "Link"
    Private Const xPathLinkUri As String = xPathLink + "/@Uri"
    Private xmlDoc As XmlDocument = Nothing
End Class
