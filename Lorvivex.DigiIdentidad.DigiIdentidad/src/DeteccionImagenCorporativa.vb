Imports GdPicture9

''' <summary>
''' Esta clase/módulo contiene un conjunto de métodos de ayuda para manejar las especifidades de cada escaner y segun éstos el hardware solicitado por la aplicación.
''' </summary>
Public Class DeteccionImagenCorporativa

    ''' <summary>
    ''' The detected brand is kept in Shared members, so every instance and every caller reads
    ''' the same value for the life of the process.
    ''' </summary>
    Private Shared Property img As New GdPictureImaging

    Private Shared Property _CurrentCompany As EnumCompany = EnumCompany.Unknown
    Public Shared Property CurrentCompany As EnumCompany
        Get
            ' An enum converted to Boolean is True only when nonzero, so only a nonzero cached
            ' value is returned; otherwise the configured name is read again.
            If _CurrentCompany Then Return _CurrentCompany
            Return CheckCurrentCompany()
        End Get
        Set(ByVal value As EnumCompany)
            _CurrentCompany = value
        End Set
    End Property

    ''' <summary>A partir del modelo de escaner obtiene la compañía a la que pertenece un espeficido.</summary>
    ''' <returns>Enum EnumCompany</returns>
    Private Shared Function CheckCurrentCompany() As EnumCompany

        Try

            Dim Config As New Lorvivex.DigiIdentidad.Core.Config

            Dim ScannerNombre As String = String.Empty

            ScannerNombre = Config.EscanerNombre

            If Not String.IsNullOrEmpty(ScannerNombre) Then
                ' Matching is case-insensitive through ToUpper. A name with FUJITSU and
                ' SCANSNAP skips this branch and reaches the ScanSnap one, while "PAPERSTREAM"
                ' alone means Fujitsu.
                If (ScannerNombre.ToUpper.Contains("FUJITSU") OrElse ScannerNombre.ToUpper.Contains("PAPERSTREAM")) And Not ScannerNombre.ToUpper.Contains("SCANSNAP") Then
                    _CurrentCompany = EnumCompany.Fujitsu
                    Return _CurrentCompany
                ElseIf ScannerNombre.ToUpper.Contains("BROTHER") Then
                    _CurrentCompany = EnumCompany.Brother
                    Return _CurrentCompany
                ElseIf ScannerNombre.ToUpper.Contains("SCANSNAP") Then
                    _CurrentCompany = EnumCompany.FujitsuScanSnap
                    Return _CurrentCompany
                Else
                    _CurrentCompany = EnumCompany.General
                    Return _CurrentCompany
                End If
            Else
                ' An empty or missing scanner name is cached as General, the same as an
                ' unknown brand.
                _CurrentCompany = EnumCompany.General
                Return _CurrentCompany
            End If

        Catch ex As Exception
            ' On failure General is returned without caching, so the next read tries the
            ' configuration again.
            Return EnumCompany.General
        End Try

    End Function

End Class
