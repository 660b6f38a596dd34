' Adds to the partial Main ribbon window one auto-implemented property that holds an ntnIdentidad
' value; the controls and private variables regions declare nothing.
#Region " Librerias "

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Shell
Imports Microsoft.Win32
Imports Microsoft.Windows.Controls.Ribbon
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Core.GestorDocumental
Imports Lorvivex.DigiIdentidad.Core.My.Resources
Imports Lorvivex.DigiIdentidad.Core.Utilidades
Imports Lorvivex.DigiIdentidad.Hoteles
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports Lorvivex.DigiIdentidad.Repositorio
Imports Lorvivex.DigiIdentidad.Repositorio.BaseDeDatos
Imports Lorvivex.DigiIdentidad.Repositorio.Entidades
Imports System.Windows.Markup

#End Region

Partial Public Class Main
    Inherits RibbonWindow

#Region " Propiedades publicas "
    ''' <summary>
    ''' Friend scope lets any code in the same assembly read or replace this value; nothing here
    ''' assigns it, so it holds its type's default until something sets it.
    ''' </summary>
    Friend Property DigiIdentidad As ntnIdentidad
#End Region

#Region " Controles "
#End Region

#Region " Variables privadas "

#End Region

End Class
