' String list that serializes under a GDV root element.
Imports System.Xml.Serialization

<Serializable(), XmlRoot("GDV"), System.Runtime.InteropServices.ComVisible(False)> _
Public Class GDV
    Inherits System.Collections.Generic.List(Of String)

End Class
