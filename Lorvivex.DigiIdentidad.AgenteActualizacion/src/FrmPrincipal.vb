' Lets the user check for, download and schedule updates through an ntnActualizador passed to the
' constructor. The constructor queries the version at once; a license-denied or expired result
' stores automatic updates as off (0) and disables the update controls. The automatic-update
' checkbox writes 1 or 0 to Configuracion on each change, and the wait period is saved when focus
' leaves its control. Both check and update buttons query the version again before acting rather
' than reusing the constructor's result.
Imports NtnAgent
Imports Lorvivex.DigiIdentidad.AgenteActualizacion.Configuracion

Public Class FrmPrincipal
    ''' <summary>
    ''' Set once by the constructor and used by every handler on the form.
    ''' </summary>
    Private Property ActualizadorDigiIdentidad As ntnActualizador
    Public Sub New(actualizador As ntnActualizador)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Me.ActualizadorDigiIdentidad = actualizador
        ' Runs inside the constructor, so the version query happens before the form is shown, and
        ' its code decides which controls start usable.
        Dim comprobacion As ResultadoActualizador = ActualizadorDigiIdentidad.ComprobarVersion()
        ' Only these two codes lock the form; any other code, errors included, falls through to
        ' the normal branch.
        If comprobacion.Codigo = EResultadoActualizador.RC_NOT_PERMISO_LICENCIA _
            OrElse comprobacion.Codigo = EResultadoActualizador.RC_CADUCADO Then
            'Desactivar todas las opciones
            Configuracion.Configuracion.SetActualizacionesAutomaticas(0)
            ' If the designer left the box checked, unchecking it here raises CheckedChanged,
            ' which writes 0 again; disabling only happens afterwards.
            ChkActualizarAutomaticamente.Checked = False
            ChkActualizarAutomaticamente.Enabled = False
            ndPeriodoEspera.Enabled = False
            btnActualizarVersion.Enabled = False
            btnAbrirPaginaActualizacion.Enabled = False
        Else
            ' Automatic updates count as on only when the stored value is exactly 1; a change of
            ' Checked here also fires the handler that writes it back.
            ChkActualizarAutomaticamente.Checked = Configuracion.Configuracion.GetActualizacionesAutomaticas() = 1
            ' A period below 1 is shown as 1, e.g. 0 becomes 1 while 5 stays 5.
            ndPeriodoEspera.Value = IIf(ActualizadorDigiIdentidad.Actualizador.PeriodoEspera < 1, 1, ActualizadorDigiIdentidad.Actualizador.PeriodoEspera)
        End If

    End Sub



    ''' <summary>
    ''' Stores 1 when checked and 0 when not, the same encoding the constructor reads back.
    ''' </summary>
    Private Sub ChkActualizarAutomaticamente_CheckedChanged(sender As Object, e As EventArgs) Handles ChkActualizarAutomaticamente.CheckedChanged
        'Hay que cambiar la configuración
        Configuracion.Configuracion.SetActualizacionesAutomaticas(IIf(ChkActualizarAutomaticamente.Checked, 1, 0))

    End Sub

    ''' <summary>
    ''' Saved only on Leave, not on every value change. Convert.ToUInt16 rounds a fractional decimal
    ''' and throws OverflowException outside 0 to 65535.
    ''' </summary>
    Private Sub ndPeriodoEspera_Leave(sender As Object, e As EventArgs) Handles ndPeriodoEspera.Leave
        'Cambiar el periodo de espera
        ActualizadorDigiIdentidad.SetPeriodoEspera(Convert.ToUInt16(ndPeriodoEspera.Value))

    End Sub

    Private Sub btncomprobarVersion_Click(sender As Object, e As EventArgs) Handles btncomprobarVersion.Click
        'Comprobar versión
        Dim Comprobar As ResultadoActualizador = ActualizadorDigiIdentidad.ComprobarVersion()
        ' RC_OK means an update exists; its version, date, description and close requirement are
        ' read from Actualizador.Actualizacion after the check.
        If Comprobar.Codigo = EResultadoActualizador.RC_OK Then
            Me.txtActualizaciones.Text = "Nueva Actualización: " & vbNewLine & _
                "Versión: " & ActualizadorDigiIdentidad.Actualizador.Actualizacion.Version & vbNewLine & _
                "Fecha: " & ActualizadorDigiIdentidad.Actualizador.Actualizacion.Fecha & vbNewLine & _
                "Descripción: " & ActualizadorDigiIdentidad.Actualizador.Actualizacion.Descripcion & vbNewLine & _
                "Debe cerrar programa " & IIf(ActualizadorDigiIdentidad.Actualizador.Actualizacion.EsperarTerminar, " Sí", " No")
        ElseIf Comprobar.Codigo = EResultadoActualizador.RC_NOT_PERMISO_LICENCIA OrElse _
            Comprobar.Codigo = EResultadoActualizador.RC_CADUCADO Then
            ' For license denial or expiry, the text returned with the code replaces the update
            ' details.
            Me.txtActualizaciones.Text = Comprobar.Texto & vbNewLine
        Else
            'Mostrar el texto no hay actualización
            MessageBox.Show("No existen nuevas actualizaciones", "Comprobar versión de actualización", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Every other code, including failures of the check itself, is reported as no new
            ' updates.
            Me.txtActualizaciones.Text = "No existen nuevas actualizaciones." & vbNewLine
        End If


    End Sub

    Private Sub btnActualizarVersion_Click(sender As Object, e As EventArgs) Handles btnActualizarVersion.Click

        'Si existe actualización actualizar
        Dim ResultadoCompobacion As ResultadoActualizador = ActualizadorDigiIdentidad.ComprobarVersion()
        ' Checking again first ensures ActualizarVersion runs only when an update is reported.
        If ResultadoCompobacion.Codigo = EResultadoActualizador.RC_OK Then
            Dim ResultadoActualizacion As ResultadoActualizador = ActualizadorDigiIdentidad.ActualizarVersion()
            ' Any result other than RC_OK offers opening the update page as a fallback.
            If ResultadoActualizacion.Codigo <> EResultadoActualizador.RC_OK Then
                'Error en la actualización descarga
                If MessageBox.Show("Ha ocurrido una excepción " & vbNewLine & ResultadoActualizacion.Texto & vbNewLine & vbNewLine & "¿Desea abrir la página de actualización para actualizarse desde allí?", "Comprobar versión de actualización", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    'Si la respuesta es sí redirigir a la página de actualizar
                    ActualizadorDigiIdentidad.AbrirPaginaComprobacion()
                End If
            End If

        ElseIf ResultadoCompobacion.Codigo = EResultadoActualizador.RC_NOT_PERMISO_LICENCIA OrElse _
            ResultadoCompobacion.Codigo = EResultadoActualizador.RC_CADUCADO Then
            MsgBox(ResultadoCompobacion.Texto, MsgBoxStyle.Exclamation, "Comprobar Licencia")
            Me.txtActualizaciones.Text = ResultadoCompobacion.Texto & vbNewLine
        Else
            'Mostrar el texto no hay actualización
            MessageBox.Show("No existen nuevas actualizaciones", "Comprobar versión de actualización", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtActualizaciones.Text = "No existen nuevas actualizaciones." & vbNewLine
        End If

    End Sub

    ''' <summary>
    ''' No license check here; the constructor disables this button when the license is denied or
    ''' expired.
    ''' </summary>
    Private Sub btnAbrirPaginaActualizacion_Click(sender As Object, e As EventArgs) Handles btnAbrirPaginaActualizacion.Click
        'Abrir la página de comproar versiones
        ActualizadorDigiIdentidad.AbrirPaginaComprobacion()
    End Sub
End Class
