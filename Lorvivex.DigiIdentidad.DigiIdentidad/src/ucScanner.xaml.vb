' Holds a pair of strings, a scanner name and its value, each exposed as a read-write property
' over a private field, with no checks or defaults.
Imports System
Imports System.Windows.Forms
Imports GdPicture
Imports System.Windows
Imports System.Windows.Threading
Imports System.Drawing.Imaging
Imports System.Windows.Forms.Form

Public Class ItemComboScanner
    Public Property NombreEscanner() As String
        Get
            Return m_NombreEscanner
        End Get
        Set(value As String)
            m_NombreEscanner = value
        End Set
    End Property
    ''' <summary>
    ''' Unset fields stay Nothing, so callers reading either property must allow for that.
    ''' </summary>
    Private m_NombreEscanner As String
    Public Property ValorScanner() As String
        Get
            Return m_ValorScanner
        End Get
        Set(value As String)
            m_ValorScanner = value
        End Set
    End Property
    Private m_ValorScanner As String
End Class
