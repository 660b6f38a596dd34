' Finds the horizontal band that holds the text line of an image and exposes it as three row
' numbers. RealizarBusqueda makes a black-and-white clone and takes the row with the fewest white
' pixels as LineaBase. It then walks up and down from that row to the first nearly blank four-row
' strips to set LineaBaseAlta and LineaBaseBaja. The helpers read _ClonImage, so they only work
' inside RealizarBusqueda, between the clone's creation and its release.
Imports GdPicture9.GdPictureImaging
Imports GdPicture9
Imports System.Drawing

Friend Class BuscadorLineasBase
        ''' <summary>
        ''' When set, RealizarBusqueda draws the three rows onto the image and redraws this viewer;
        ''' Delimitar never sets it, so nothing is drawn there.
        ''' </summary>
        Friend Property Previsualizador As GdPicture9.GdViewer
        Friend Property LineaBase As Integer
        Friend Property LineaBaseAlta As Integer
        Friend Property LineaBaseBaja As Integer
        Private Property _PunteroAImagen As Integer
        Private Property _PicImaging As GdPicture9.GdPictureImaging
        Private Property _ClonImage As Integer

        Public Sub New(PicImaging As GdPicture9.GdPictureImaging, PunteroAImagen As Integer)
            _PunteroAImagen = PunteroAImagen
            _PicImaging = PicImaging
        End Sub
        Public Sub RealizarBusqueda()
            _ClonImage = _PicImaging.CreateClonedGdPictureImage(_PunteroAImagen)
            _PicImaging.FxBlackNWhite(_ClonImage)
            Dim _AltoTotalImagen As Integer = _PicImaging.GetHeight(_PunteroAImagen)
            Dim _LargoTotalImagen As Integer = _PicImaging.GetWidth(_PunteroAImagen)

            ' Rows skipped at the top and bottom when looking for LineaBase: 9 for short images,
            ' and MinAltoCaracter once the image is taller than twice that height.
            Dim _BordeSuperior As Integer = 9
            Dim _BordeInferior As Integer = 9
            If _AltoTotalImagen > InfoCaracter.MinAltoCaracter * 2 Then
                _BordeSuperior = InfoCaracter.MinAltoCaracter
                _BordeInferior = InfoCaracter.MinAltoCaracter
            End If
            LineaBase = BuscarLineaBaseBusqueda(_AltoTotalImagen, _LargoTotalImagen, _BordeSuperior, _BordeInferior)
            LineaBaseAlta = BuscarLineaBaseAlta(LineaBase, _LargoTotalImagen)
            LineaBaseBaja = BuscarLineaBaseBaja(LineaBase, _LargoTotalImagen, _AltoTotalImagen)

            ' If the band found is narrower than MaxAltoCaracter, both edges become LineaBase plus
            ' or minus MaxAltoCaracter and are then kept inside the image.
            If LineaBaseBaja - LineaBaseAlta < InfoCaracter.MaxAltoCaracter Then
                LineaBaseAlta = LineaBase - InfoCaracter.MaxAltoCaracter
                LineaBaseBaja = LineaBase + InfoCaracter.MaxAltoCaracter
                If LineaBaseAlta < 1 Then LineaBaseAlta = 1
                If LineaBaseBaja > _AltoTotalImagen Then LineaBaseBaja = _AltoTotalImagen - 1
            End If


            ' The marks are drawn on the original image, not the clone, so they remain in its
            ' pixels after the call.
            If Not IsNothing(Previsualizador) Then
                _PicImaging.DrawRectangle(_PunteroAImagen, 15, LineaBase, _LargoTotalImagen - 30,
                                          1, 1, System.Drawing.Color.Green, False)
                _PicImaging.DrawRectangle(_PunteroAImagen, 15, LineaBaseAlta, _LargoTotalImagen - 30,
                                          1, 1, System.Drawing.Color.Blue, False)
                _PicImaging.DrawRectangle(_PunteroAImagen, 15, LineaBaseBaja, _LargoTotalImagen - 30,
                                          1, 1, System.Drawing.Color.Red, False)
                Previsualizador.Redraw()
            End If
            _PicImaging.ReleaseGdPictureImage(_ClonImage)
        End Sub
        Private Function BuscarLineaBaseBusqueda(AltoTotalImagen As Integer, LargoTotalImagen As Integer, BordeSuperior As Integer,
        BordeInferior As Integer) As Integer
            Dim Pixel As New Integer
            Dim PixelsEnLinea As New Integer
            Dim LineaBase As New Integer

            Pixel = BordeSuperior
            Dim Limite As Integer = AltoTotalImagen - BordeInferior
            ' If the image is so short that Limite falls below BordeSuperior (height 15 with
            ' borders of 9 gives 6 < 9), the loop never runs and row 1 is returned.
            LineaBase = 1 'Inicializamos al primer pixel para evitar problemas
            Dim PunteroAImagenLinea As Integer
            Dim MejorValor As Integer = Integer.MaxValue
            For i As Integer = Pixel To Limite
                ' Each candidate is a one-pixel strip from x 15 to 5 pixels short of the right
                ' edge; the darkest row wins, and the strict comparison keeps the topmost row on
                ' ties.
                PunteroAImagenLinea = _PicImaging.CreateClonedGdPictureImageArea(_ClonImage, 15, i, LargoTotalImagen - 20, 1)
                PixelsEnLinea = CInt(_PicImaging.CountColor(PunteroAImagenLinea, Color.White))
                If PixelsEnLinea < MejorValor Then
                    MejorValor = PixelsEnLinea
                    LineaBase = i
                End If
                _PicImaging.ReleaseGdPictureImage(PunteroAImagenLinea)
            Next

            Return LineaBase
        End Function

        Private Function BuscarLineaBaseAlta(LineaBaseBusqueda As Integer, LargoTotalImagen As Integer) As Integer
            Dim LineaAlta As New Integer
            Dim PixelsEnLinea As New Integer
            Dim PunteroAImagenLinea As Integer
            Dim EsLineaBlanca As Boolean
            LineaAlta = LineaBaseBusqueda - InfoCaracter.MaxAltoCaracter
            If LineaAlta < 1 Then LineaAlta = 1
            For i As Integer = LineaBaseBusqueda To LineaAlta Step -1
                ' Scans upward over four-row strips ending at row i; at the first strip IsBlank
                ' accepts at 97, the top edge is set 5 rows above i, otherwise the search limit is
                ' returned.
                PunteroAImagenLinea = _PicImaging.CreateClonedGdPictureImageArea(_ClonImage, 10, i - 3, LargoTotalImagen - 20, 4)
                EsLineaBlanca = _PicImaging.IsBlank(PunteroAImagenLinea, 97)
                _PicImaging.ReleaseGdPictureImage(PunteroAImagenLinea)
                If EsLineaBlanca Then
                    Return i - 5
                End If
            Next
            Return LineaAlta
        End Function

        Private Function BuscarLineaBaseBaja(LineaBaseBusqueda As Integer, LargoTotalImagen As Integer,
            AltoTotalImagen As Integer) As Integer
            Dim LineaBaja As New Integer
            Dim PixelsEnLinea As New Integer
            Dim PunteroAImagenLinea As Integer
            Dim EsLineaBlanca As Boolean
            LineaBaja = LineaBaseBusqueda + InfoCaracter.MaxAltoCaracter
            If LineaBaja >= AltoTotalImagen Then LineaBaja = AltoTotalImagen - 1

            ' Mirrors the upward search: the first blank strip below LineaBase puts the bottom
            ' edge one row past i, with the limit first clamped to the last image row.
            For i As Integer = LineaBaseBusqueda To LineaBaja
                PunteroAImagenLinea = _PicImaging.CreateClonedGdPictureImageArea(_ClonImage, 10, i - 3, LargoTotalImagen - 20, 4)
                EsLineaBlanca = _PicImaging.IsBlank(PunteroAImagenLinea, 97)
                _PicImaging.ReleaseGdPictureImage(PunteroAImagenLinea)
                If EsLineaBlanca Then
                    Return i + 1
                End If
            Next
            Return LineaBaja
        End Function
    End Class
