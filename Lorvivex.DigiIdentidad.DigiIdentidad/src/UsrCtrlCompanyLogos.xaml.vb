' Shows the detected scanner maker's logo and opens web pages from its two hyperlinks. The logo is
' set once at construction from the factory, while the second link asks the shared company
' detection on each click which page to open, based on the configured scanner name.
Imports System.Windows.Controls
Imports System.Windows

Public Class UsrCtrlCompanyLogos


  Private Property FactoriaImagenCorporativa = New FactoriaImagenCorporativa
  Private Property DeteccionImagenCorporativa As New DeteccionImagenCorporativa


  Public Sub New()

    ' Llamada necesaria para el diseñador.
    InitializeComponent()

    ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    LookAndFeel()

  End Sub

  Private Sub Hyperlink_Click(sender As Object, e As RoutedEventArgs)
    Try
      System.Diagnostics.Process.Start("http://www.empresa-ejemplo.example/digiidentidad")
      e.Handled = True

    Catch ex As Exception
    End Try
  End Sub

  Private Sub Hyperlink_Click_1(sender As Object, e As RoutedEventArgs)
    'http://www.brother.es/
    'http://www.fujitsu.com/es/products/others/scanners/
    'http://www.fujitsu.com/es/products/others/scanners/scansnap
    Try

      ' A company with no branch here, such as General, opens nothing but the click is still
      ' marked handled; if the browser fails to start, the error is swallowed and the event stays
      ' unhandled.
      If DeteccionImagenCorporativa.CurrentCompany = EnumCompany.Brother Then
        System.Diagnostics.Process.Start("http://www.brother.es/")

      ElseIf DeteccionImagenCorporativa.CurrentCompany = EnumCompany.Fujitsu Then
        System.Diagnostics.Process.Start("http://www.fujitsu.com/es/products/others/scanners/")

      ElseIf DeteccionImagenCorporativa.CurrentCompany = EnumCompany.FujitsuScanSnap Then
        System.Diagnostics.Process.Start("http://www.fujitsu.com/es/products/others/scanners/scansnap/")

      End If

      e.Handled = True

    Catch ex As Exception
    End Try
  End Sub

  Private Sub LookAndFeel()
    CompanyLogo.Source = FactoriaImagenCorporativa.GetCompanyLogo
  End Sub


End Class
