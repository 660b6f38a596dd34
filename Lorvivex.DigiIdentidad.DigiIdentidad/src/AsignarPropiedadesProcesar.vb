' Hands the front and back image zones chosen in the two viewers to the window's Procesar object.
' Both methods take the Main window as an Object, return when it is Nothing, and mirror each
' other. With exactly one region drawn, the zone is synchronized and then passed on. Otherwise it
' is passed only while the window holds a zone, and is set to Nothing when it does not.
Imports Lorvivex.DigiIdentidad.Core

Public Class AsignarPropiedadesProcesar

    Public Sub AsignarPropiedades_ZonaImagenAnverso(parameter As Object)
        If IsNothing(parameter) Then Exit Sub
        Dim ventana As Main = CType(parameter, Main)

        If ventana.VisorDNI.VisorGDPicture.RegionCount() = 1 Then

            ' The synchronizing call runs before the assignment, so Procesar receives the zone as
            ' it stands after that call.
            ventana.VisorDNI.Sincronizar_ZonaArea_AreaVisor1Pixel(ventana.VisorDNI.ZonaAreaAnversoPixel)
            ventana.DigiIdentidad.Procesar.AsignarZonaImagen_Anverso = ventana.VisorDNI.ZonaAreaAnversoPixel


        Else
            If (ventana.ZonaAreaAnverso IsNot Nothing) Then
                ventana.DigiIdentidad.Procesar.AsignarZonaImagen_Anverso = ventana.VisorDNI.ZonaAreaAnversoPixel
            Else
                ventana.DigiIdentidad.Procesar.AsignarZonaImagen_Anverso = Nothing
            End If
        End If
    End Sub

    Public Sub AsignarPropiedades_ZonaImagenReverso(parameter As Object)
        If IsNothing(parameter) Then Exit Sub
        Dim ventana As Main = CType(parameter, Main)

        If ventana.VisorDNI.VisorGDPicture2.RegionCount() = 1 Then
            ventana.VisorDNI.Sincronizar_ZonaArea_AreaVisor2Pixel(ventana.VisorDNI.ZonaAreaReversoPixel)
            ventana.DigiIdentidad.Procesar.AsignarZonaImagen_Reverso = ventana.VisorDNI.ZonaAreaReversoPixel

        Else
            If ventana.ZonaAreaReverso IsNot Nothing Then
                ventana.DigiIdentidad.Procesar.AsignarZonaImagen_Reverso = ventana.VisorDNI.ZonaAreaReversoPixel
            Else
                ventana.DigiIdentidad.Procesar.AsignarZonaImagen_Reverso = Nothing
            End If
        End If

    End Sub

End Class
