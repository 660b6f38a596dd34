Imports System
Imports System.Drawing
Imports System.Windows
Imports System.IO.Packaging
Imports System.Windows.Documents
Imports System.Windows.Controls
Imports System.Printing
Imports System.Windows.Resources

Imports Lorvivex.DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Repositorio
Imports Lorvivex.DigiIdentidad.OMR
Imports Lorvivex.DigiIdentidad.Acuses
Imports Lorvivex.DigiIdentidad.Hoteles

Imports ColorPicker.UserInterface
Imports ColorPicker.Settings
Imports ColorPicker

Imports ColorPickerControls

Imports Microsoft.Windows.Controls.Ribbon

Partial Public Class Main
    Inherits RibbonWindow

#Region "Controles"

#End Region


End Class
