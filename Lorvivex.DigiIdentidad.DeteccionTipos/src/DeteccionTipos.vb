' Classifies a document image by comparing a hue vector taken from the image against stored
' cluster vectors using Pearson correlation. The constructor loads the cluster vectors once from a
' patterns folder. Each check turns an image handle into a hue vector through ImagesHelper, scores
' it against every cluster in CheckVectorConfidence, and reduces the scores to image types with
' percentage confidences. A type is reported at 100 when every cluster clearing its own minimum
' names that one type; otherwise distinct types are listed, falling back to a global threshold and
' then to an unknown type. The path overloads load and release the image around the handle-based
' check.
Imports Lorvivex.DigiIdentidad.DeteccionTipos.AForge.Math.Metrics

Public Class DeteccionTipos
    Implements IDeteccionTipos

    Private ReadOnly _clusterVectorsHelper As ClusterVectorsHelper
    ''' <summary>
    ''' Loaded once by the constructor and reused by every check; each check returns Nothing while
    ''' this is Nothing.
    ''' </summary>
    Private Property _vectoresClusters As ClusterVectors

    ''' <summary>
    ''' Global fallback threshold, read from settings when the instance is created; it applies only
    ''' when no cluster reaches its own MinConfidence.
    ''' </summary>
    Private Property MinConfidenceEnLista As Double = My.Settings.MinConfidenceEnLista

    Public Sub New(rutaCarpetaPatrones As String)
        _clusterVectorsHelper = New ClusterVectorsHelper(rutaCarpetaPatrones)
        _vectoresClusters = _clusterVectorsHelper.GetClusterVectors
    End Sub

    ''' <summary>
    ''' Results go into a ConcurrentBag because the parallel loop adds from several threads at once,
    ''' so the returned order is unspecified and every caller sorts by Confidence itself. If an
    ''' exception is caught, the function ends without a Return and yields Nothing.
    ''' </summary>
    Public Function CheckVectorConfidence(vector() As Integer, ByVal listaVectoresClusters As List(Of ClusterVector)) As List(Of ClusterConfidence) Implements IDeteccionTipos.CheckVectorConfidence

        'Utilizamos un ConcurrentBag
        Dim retorno_paralelo As New System.Collections.Concurrent.ConcurrentBag(Of ClusterConfidence)
        Dim MiPearson As ISimilarity
        MiPearson = New Lorvivex.DigiIdentidad.DeteccionTipos.AForge.Math.Metrics.PearsonCorrelation

        Try
            'Optimizamos el rendimiento con la clase Parallel
            System.Threading.Tasks.Parallel.ForEach(listaVectoresClusters, Sub(infoCLuster As ClusterVector)
                                                                               Dim hues() As Integer = infoCLuster.Hues
                                                                               ' Each entry pairs the cluster with its Pearson
                                                                               ' score against the image vector; callers multiply
                                                                               ' this score by 100 when they report it.
                                                                               retorno_paralelo.Add(New ClusterConfidence() With {.ClusterInfo = infoCLuster,
                                                                                                                                  .Confidence = MiPearson.GetSimilarityScore(vector, hues)})

                                                                           End Sub)
            'Devolver la informacion
            Return retorno_paralelo.ToList()

        Catch ex As Exception

        End Try

    End Function

    Public Function CheckImageType(IdImage As Integer) As List(Of MatchPairConfidenceIdImageType) Implements IDeteccionTipos.CheckImageType
        Return CheckImageTypeWithOrientation(IdImage, False)
    End Function

    ''' <summary>
    ''' Shared by the upright and the 180-degree overloads: InvertedImage only chooses which vector
    ''' is scored, and the reduction that follows is the same for both.
    ''' </summary>
    Private Function CheckImageTypeWithOrientation(IdImage As Integer, InvertedImage As Boolean) As List(Of MatchPairConfidenceIdImageType)

        Dim ListaPares As New List(Of MatchPairConfidenceIdImageType)

        If _vectoresClusters Is Nothing Then Return Nothing

        Dim listaConfidence As List(Of ClusterConfidence) = Nothing
        Dim huesNormalizados() As Integer

        Dim imageHelper As New ImagesHelper()
        huesNormalizados = imageHelper.CalculateNormalizedHues(IdImage)

        If InvertedImage Then
            ' Rotates a clone so that the caller's image stays untouched; the clone is released as
            ' soon as its hues are taken.
            Dim imageInvertedIndex = oGdPictureImaging.CreateClonedGdPictureImage(IdImage)
            oGdPictureImaging.Rotate(imageInvertedIndex, Drawing.RotateFlipType.Rotate180FlipNone)
            Dim iHuesNormalizadosInvertido() As Integer = imageHelper.CalculateNormalizedHues(imageInvertedIndex)
            oGdPictureImaging.ReleaseGdPictureImage(imageInvertedIndex)
            listaConfidence = (From lf In CheckVectorConfidence(iHuesNormalizadosInvertido, _vectoresClusters.Clusters) Order By lf.Confidence Descending).ToList()
        Else
            ' Sorting descending makes First the strongest match and lets the de-duplicating loops
            ' keep each type's highest score.
            listaConfidence = (From lf In CheckVectorConfidence(huesNormalizados, _vectoresClusters.Clusters) Order By lf.Confidence Descending).ToList()
        End If


        ' Each cluster carries its own minimum. The query is deferred, so it is evaluated again
        ' each time it is counted or enumerated.
        Dim listaConfidenceSobreMinimo = From l In listaConfidence Where l.Confidence >= l.ClusterInfo.MinConfidence


        Dim CantidadItemsEnLista As Integer = 0
        ' Example: above-minimum scores 0.93 (type 4) and 0.90 (type 4) give a single pair, type 4
        ' at 100. Scores 0.93 (type 4) and 0.90 (type 7) skip this branch.
        If listaConfidenceSobreMinimo.Count >= 1 AndAlso listaConfidenceSobreMinimo.All(Function(f) f.ClusterInfo.IdImageType = listaConfidenceSobreMinimo.FirstOrDefault.ClusterInfo.IdImageType) Then
            'Todos los rdos de la lista son del MISMO IdImageType
            ListaPares.Add(New MatchPairConfidenceIdImageType() With {
                           .IdImageType = listaConfidenceSobreMinimo.First.ClusterInfo.IdImageType, .Confidence = 100})
            Return ListaPares
        Else
            If listaConfidenceSobreMinimo.Count > 0 Then
                'Hay por lo menos un elemento sobre el mínimo
                For Each il In listaConfidenceSobreMinimo
                    ' Only a type's first, highest-scoring cluster is kept. For example, 0.93 type
                    ' 4, 0.91 type 4 and 0.90 type 7 give [4: 93, 7: 90].
                    If ListaPares.Where(Function(f) f.IdImageType = il.ClusterInfo.IdImageType).Count = 0 Then
                        ListaPares.Add(New MatchPairConfidenceIdImageType() With {
                           .IdImageType = il.ClusterInfo.IdImageType, .Confidence = il.Confidence * 100})
                    End If
                Next

                Return ListaPares
            Else
                'NO HAY NINGUN ELEMENTO sobre el mínimo
                CantidadItemsEnLista = 5
                ' The fallback ignores the per-cluster minimums and keeps at most the five best
                ' scores that reach the global threshold; type de-duplication then happens in the
                ' loop below.
                listaConfidenceSobreMinimo = (From l In listaConfidence Where l.Confidence >= MinConfidenceEnLista Order By l.Confidence Descending Take CantidadItemsEnLista).ToList()

                'Si la lista viene vacía por que no hubo ningun MP confidence >= MinConfidenceEnLista
                'Devolvemos un objeto confidence con IdImageType = -1 considerado como No Identificado
                If listaConfidenceSobreMinimo.Count = 0 Then
                    ' Reached only when no score meets either the per-cluster or the global
                    ' threshold; the unknown type is reported with confidence 100.
                    ListaPares.Add(New MatchPairConfidenceIdImageType() With {
                           .IdImageType = ntnTipoCarasDocumento.Desconocido, .Confidence = 100})
                    Return ListaPares
                End If
                For Each il In listaConfidenceSobreMinimo
                    If ListaPares.Where(Function(f) f.IdImageType = il.ClusterInfo.IdImageType).Count = 0 Then
                        ListaPares.Add(New MatchPairConfidenceIdImageType() With {
                       .IdImageType = il.ClusterInfo.IdImageType, .Confidence = il.Confidence * 100})
                    End If
                Next
                Return ListaPares

            End If

        End If

    End Function

    ''' <summary>
    ''' Scores the image both upright and rotated 180 degrees, and uses InvertedImage to tell the
    ''' caller which orientation produced the result. An upright unanimous match always wins, even
    ''' if the rotated one is stronger.
    ''' </summary>
    Public Function CheckImageType(IdImage As Integer, ByRef InvertedImage As Boolean) As List(Of MatchPairConfidenceIdImageType) Implements IDeteccionTipos.CheckImageType

        If _vectoresClusters Is Nothing Then Return Nothing

        Dim imageHelper As New ImagesHelper()
        Dim huesNormalizados() As Integer = imageHelper.CalculateNormalizedHues(IdImage)

        Dim ListaPares As New List(Of MatchPairConfidenceIdImageType)
        Dim listaConfidence As List(Of ClusterConfidence) = CheckVectorConfidence(huesNormalizados, _vectoresClusters.Clusters)

        ' Materialised with ToList, unlike the other overload, so that later Count, All and First
        ' calls work on one fixed, sorted snapshot.
        Dim listaConfidenceSobreMinimo = (From l In listaConfidence Where l.Confidence >= l.ClusterInfo.MinConfidence Order By l.Confidence Descending).ToList()


        'Si la primera opcion con minima confidencia, existe en N lugares, es TIPO DETECTADO
        If listaConfidenceSobreMinimo.Count >= 1 AndAlso listaConfidenceSobreMinimo.All(Function(f) f.ClusterInfo.IdImageType = listaConfidenceSobreMinimo.FirstOrDefault.ClusterInfo.IdImageType) Then
            ListaPares.Add(New MatchPairConfidenceIdImageType() With {
                           .IdImageType = listaConfidenceSobreMinimo.First.ClusterInfo.IdImageType, .Confidence = 100})
            InvertedImage = False
            Return ListaPares
        End If


        Dim huesImagenInvertida() As Integer = Nothing
        'Si no es nada, probamos revisar la imagen rotada 180

        Dim listaConfidenceInvertida As List(Of ClusterConfidence)

        ' The rotated clone is scored only when the upright pass has no unanimous match; the clone
        ' is released before any scoring.
        Dim imageInvertedIndex = oGdPictureImaging.CreateClonedGdPictureImage(IdImage)
        oGdPictureImaging.Rotate(imageInvertedIndex, Drawing.RotateFlipType.Rotate180FlipNone)
        huesImagenInvertida = imageHelper.CalculateNormalizedHues(imageInvertedIndex)
        oGdPictureImaging.ReleaseGdPictureImage(imageInvertedIndex)

        listaConfidenceInvertida = CheckVectorConfidence(huesImagenInvertida, _vectoresClusters.Clusters)

        Dim listaConfidenceInvertidoSobreMinimo = (From l In listaConfidenceInvertida Where l.Confidence >= l.ClusterInfo.MinConfidence Order By l.Confidence Descending).ToList()

        'Si la primera opcion con minima confidencia (en la imagen invertida), existe en N lugares, es TIPO DETECTADO
        If listaConfidenceInvertidoSobreMinimo.Count >= 1 AndAlso listaConfidenceInvertidoSobreMinimo.All(Function(f) f.ClusterInfo.IdImageType = listaConfidenceInvertidoSobreMinimo.FirstOrDefault.ClusterInfo.IdImageType) Then
            ListaPares.Add(New MatchPairConfidenceIdImageType() With {
                           .IdImageType = listaConfidenceInvertidoSobreMinimo.First.ClusterInfo.IdImageType, .Confidence = 100})
            InvertedImage = True
            Return ListaPares
        End If

        ' When exactly one orientation has scores above the per-cluster minimums, that
        ' orientation's types are listed. When both orientations have some, neither branch applies
        ' and the global-threshold fallback below decides.
        If listaConfidenceSobreMinimo.Count > 0 And listaConfidenceInvertidoSobreMinimo.Count = 0 Then
            For Each il In listaConfidenceSobreMinimo
                If ListaPares.Where(Function(f) f.IdImageType = il.ClusterInfo.IdImageType).Count = 0 Then
                    ListaPares.Add(New MatchPairConfidenceIdImageType() With {
                               .IdImageType = il.ClusterInfo.IdImageType, .Confidence = il.Confidence * 100})
                End If
            Next
            InvertedImage = False
            Return ListaPares
        ElseIf listaConfidenceSobreMinimo.Count = 0 And listaConfidenceInvertidoSobreMinimo.Count > 0 Then
            For Each il In listaConfidenceInvertidoSobreMinimo
                If ListaPares.Where(Function(f) f.IdImageType = il.ClusterInfo.IdImageType).Count = 0 Then
                    ListaPares.Add(New MatchPairConfidenceIdImageType() With {
                               .IdImageType = il.ClusterInfo.IdImageType, .Confidence = il.Confidence * 100})
                End If
            Next
            InvertedImage = True
            Return ListaPares
        End If

        'Si seguimos aqui es por que no hubo un Tipo de Imagen obvio
        Dim CantidadItemsEnLista As Integer = 5
        ' The fallback recomputes both lists from the full score lists, top five each, against the
        ' global threshold only.
        listaConfidenceSobreMinimo = (From l In listaConfidence Where l.Confidence >= MinConfidenceEnLista Order By l.Confidence Descending Take CantidadItemsEnLista).ToList()
        listaConfidenceInvertidoSobreMinimo = (From l In listaConfidenceInvertida Where l.Confidence >= MinConfidenceEnLista Order By l.Confidence Descending Take CantidadItemsEnLista).ToList()

        'Si la lista viene vacía por que no hubo ningun MP confidence >= MinConfidenceEnLista
        'Devolvemos un objeto confidence con IdImageType = -1 considerado como No Identificado
        If listaConfidenceSobreMinimo.Count = 0 And listaConfidenceInvertidoSobreMinimo.Count = 0 Then
            ' With nothing above the threshold in either orientation, the result is unknown and
            ' InvertedImage is reported as False.
            ListaPares.Add(New MatchPairConfidenceIdImageType() With {
                           .IdImageType = ntnTipoCarasDocumento.Desconocido, .Confidence = 100})
            InvertedImage = False
            Return ListaPares
        End If

        Dim listaParaIterar As List(Of ClusterConfidence) = New List(Of ClusterConfidence)
        If listaConfidenceSobreMinimo.Count > 0 And listaConfidenceInvertidoSobreMinimo.Count = 0 Then
            listaParaIterar = listaConfidenceSobreMinimo
        ElseIf listaConfidenceSobreMinimo.Count = 0 And listaConfidenceInvertidoSobreMinimo.Count > 0 Then
            listaParaIterar = listaConfidenceInvertidoSobreMinimo
        Else
            ' When both orientations qualify, the one with the higher top score is used; a tie
            ' goes to upright.
            If listaConfidenceSobreMinimo.First.Confidence >= listaConfidenceInvertidoSobreMinimo.First.Confidence Then
                listaParaIterar = listaConfidenceSobreMinimo
            Else
                listaParaIterar = listaConfidenceInvertidoSobreMinimo
            End If

        End If

        For Each il In listaParaIterar
            If ListaPares.Where(Function(f) f.IdImageType = il.ClusterInfo.IdImageType).Count = 0 Then
                ListaPares.Add(New MatchPairConfidenceIdImageType() With {
                           .IdImageType = il.ClusterInfo.IdImageType, .Confidence = il.Confidence * 100})
            End If
        Next
        ' Reference comparison: InvertedImage is True only when the chosen list is the rotated
        ' one.
        InvertedImage = listaParaIterar Is listaConfidenceInvertidoSobreMinimo
        Return ListaPares

    End Function

    Public Function CheckImageType_InvertedImage(IdImage As Integer) As List(Of MatchPairConfidenceIdImageType) Implements IDeteccionTipos.CheckImageType_InvertedImage
        Return CheckImageTypeWithOrientation(IdImage, True)
    End Function

    ''' <summary>
    ''' Throws when the file is missing. Otherwise the file is loaded into a temporary image,
    ''' checked upright only, and released before the result is returned.
    ''' </summary>
    Public Function CheckImageType(rutaImagen As String) As List(Of MatchPairConfidenceIdImageType) Implements IDeteccionTipos.CheckImageType
        If Not IO.File.Exists(rutaImagen) Then Throw New Exception("El archivo de imagen " & rutaImagen & " no se ha encontrado")

        Dim tempImage As Integer = oGdPictureImaging.CreateGdPictureImageFromFile(rutaImagen)

        Dim retorno = CheckImageType(tempImage)
        oGdPictureImaging.ReleaseGdPictureImage(tempImage)
        Return retorno
    End Function

    ''' <summary>
    ''' Like the path overload above, but the loaded image is scored only after a 180-degree
    ''' rotation.
    ''' </summary>
    Public Function CheckImageType_InvertedImage(rutaImagen As String) As List(Of MatchPairConfidenceIdImageType) Implements IDeteccionTipos.CheckImageType_InvertedImage
        If Not IO.File.Exists(rutaImagen) Then Throw New Exception("El archivo de imagen " & rutaImagen & " no se ha encontrado")

        Dim tempImage As Integer = oGdPictureImaging.CreateGdPictureImageFromFile(rutaImagen)

        Dim retorno = CheckImageTypeWithOrientation(tempImage, True)
        oGdPictureImaging.ReleaseGdPictureImage(tempImage)
        Return retorno
    End Function

End Class
