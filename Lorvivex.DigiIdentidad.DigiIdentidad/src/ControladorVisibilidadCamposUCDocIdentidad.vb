' Switches the labels and inputs of a vertical identity-document user control between Visible,
' Hidden and Collapsed, according to the kind of document being captured. A controller is bound to
' one control through its constructor. establecerVisibilidad then maps each ntnTipoDocumento value
' to one private layout routine, which writes a fixed Visibility into every control it touches.
' Routines write absolute states rather than toggling, so the last call wins. A control that a
' routine does not touch keeps the state left by the earlier call. MostrarTodos and
' MostrarDarDeAltaMano can be called at any point after binding.
Imports System.Windows.Controls
Imports Lorvivex.DigiIdentidad.Core

Public Class ControladorVisibilidadCamposUCDocIdentidad
#Region "Atributos"
    ''' <summary>
    ''' Holds the control whose children are rewritten. It stays Nothing unless the constructor that
    ''' takes a control stores one, and no method here replaces it afterwards.
    ''' </summary>
    Private _UC As UsrCtrlDocIdentidadVertical
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' Every method reaches the control through this wrapper. It has no null check, so each public
    ''' method requires a controller built with a control.
    ''' </summary>
    Private Property UC As UsrCtrlDocIdentidadVertical
        Get
            Return _UC
        End Get
        Set(ByVal value As UsrCtrlDocIdentidadVertical)
            _UC = value
        End Set
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Leaves UC as Nothing. Any later call to establecerVisibilidad, MostrarTodos or
    ''' MostrarDarDeAltaMano then dereferences Nothing and throws a NullReferenceException.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Binds the controller to one control instance. Every visibility write goes to children of
    ''' this instance, so a second control needs its own controller.
    ''' </summary>
    Public Sub New(UserControlDocIdentidad As UsrCtrlDocIdentidadVertical)
        UC = UserControlDocIdentidad
    End Sub
#End Region

#Region "Publicos"

    ''' <summary>
    ''' Runs exactly one layout routine per call. Several enum values share a routine and therefore
    ''' get identical layouts: DNI and eDNI, NIE and NIE_NT, the two driving-licence kinds, and the
    ''' four code types. For example, passing Pasaporte hides the address block but leaves
    ''' nationality and sex visible.
    ''' </summary>
    Public Sub establecerVisibilidad(ByVal tipodoc As ntnTipoDocumento)
        Select Case tipodoc
            ' Both DNI kinds get the fully visible layout, including the names and the
            ' single-column expiry box.
            Case ntnTipoDocumento.DNI, ntnTipoDocumento.eDNI
                DNI_eDNI()

            ' Both NIE kinds collapse the birth-place and parents rows and hide the issue date.
            Case ntnTipoDocumento.NIE, ntnTipoDocumento.NIE_NT
                NIEAntiguioNIE()

            Case ntnTipoDocumento.Pasaporte
                Pasaporte()

            Case ntnTipoDocumento.PermisoConducir, ntnTipoDocumento.PermisoConducirEU
                PermisoConducir()

            ' The residence permit differs from the DNI layout only in the parents' names row.
            Case ntnTipoDocumento.PermisodeResidencia
                PermisoRedicencia()

            ' The old DNI keeps every row's space but shows only nationality, sex and the names.
            Case ntnTipoDocumento.DNIAntiguo
                DNIAntiguo()

            Case ntnTipoDocumento.Extranjero
                Extranjero()

            Case ntnTipoDocumento.Cheque
                Cheque()

            ' All four code kinds share one routine, whose result matches Cheque control by
            ' control.
            Case ntnTipoDocumento.Codigo_barras, ntnTipoDocumento.Codigo_DataMatrix, ntnTipoDocumento.Codigo_Aztec, ntnTipoDocumento.Codigo_BIDI
                CodigoBarras()

            ' Any other ntnTipoDocumento value falls back to the fully visible layout of
            ' NingunoAnterior, and so does an integer cast outside the named values.
            Case Else
                NingunoAnterior()

        End Select
    End Sub

    ''' <summary>
    ''' Makes the birth, issue-date, address, nationality, sex and date fields visible. It writes
    ''' nothing to txtNombre, txtApellido1, txtApellido2 or their labels, so those keep their prior
    ''' state. Example: after establecerVisibilidad(Cheque), txtNombre is Collapsed and txtApellido1
    ''' is Hidden, and both stay that way after MostrarTodos. NingunoAnterior is the variant that
    ''' also shows them.
    ''' </summary>
    Public Sub MostrarTodos()
        UC.cmbProvinciaNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtLugarNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtNombrePadres.Visibility = Windows.Visibility.Visible
        UC.lbProvinciaNacimiento.Visibility = Windows.Visibility.Visible
        UC.lbLugarNacimiento.Visibility = Windows.Visibility.Visible
        UC.lbNombrePadres.Visibility = Windows.Visibility.Visible

        UC.LbFechaExpedicion.Visibility = Windows.Visibility.Visible
        UC.dateFechaExpedicion.Visibility = Windows.Visibility.Visible

        ' Column span is a Grid attached property that the parent Grid reads on its next layout
        ' pass. Writing 1 makes the expiry box occupy a single column whatever span it had before.
        Grid.SetColumnSpan(UC.txtFechaCaducidad, 1)

        UC.LbDomicilio.Visibility = Windows.Visibility.Visible
        UC.lbLocalidad.Visibility = Windows.Visibility.Visible
        UC.lbProvincia.Visibility = Windows.Visibility.Visible
        UC.txtDomicilio.Visibility = Windows.Visibility.Visible
        UC.txtLocalidad.Visibility = Windows.Visibility.Visible
        UC.cmbProvincias.Visibility = Windows.Visibility.Visible
        UC.lbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbTrigrama.Visibility = Windows.Visibility.Visible
        UC.LbSexo.Visibility = Windows.Visibility.Visible
        UC.cmbSexo.Visibility = Windows.Visibility.Visible
        UC.txtFechaNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtFechaCaducidad.Visibility = Windows.Visibility.Visible
        UC.lbCaducidad.Visibility = Windows.Visibility.Visible
        UC.lbNacimiento.Visibility = Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' Maps the flag to Visible or Hidden and passes it on to the control's MostrarBotonesBis.
    ''' Collapsed is never passed from here.
    ''' </summary>
    Public Sub MostrarDarDeAltaMano(mostrar As Boolean)
        If mostrar Then
            UC.MostrarBotonesBis(Windows.Visibility.Visible)
        Else
            UC.MostrarBotonesBis(Windows.Visibility.Hidden)
        End If
    End Sub

#End Region

#Region "Privados"

    ''' <summary>
    ''' Gives the same final state as NingunoAnterior: every managed control is Visible and the
    ''' expiry span is 1. Only the order of the writes differs, and that has no effect because each
    ''' write is independent.
    ''' </summary>
    Private Sub DNI_eDNI()
        UC.cmbProvinciaNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtLugarNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtNombrePadres.Visibility = Windows.Visibility.Visible
        UC.lbProvinciaNacimiento.Visibility = Windows.Visibility.Visible
        UC.lbLugarNacimiento.Visibility = Windows.Visibility.Visible
        UC.lbNombrePadres.Visibility = Windows.Visibility.Visible

        UC.LbFechaExpedicion.Visibility = Windows.Visibility.Visible
        UC.dateFechaExpedicion.Visibility = Windows.Visibility.Visible

        UC.txtFechaNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtFechaCaducidad.Visibility = Windows.Visibility.Visible

        ' Only DNI_eDNI, PermisoConducir, PermisoRedicencia, NingunoAnterior and MostrarTodos
        ' write this span. Every other layout leaves txtFechaCaducidad's span as the previous call
        ' left it.
        Grid.SetColumnSpan(UC.txtFechaCaducidad, 1)

        UC.LbDomicilio.Visibility = Windows.Visibility.Visible
        UC.lbLocalidad.Visibility = Windows.Visibility.Visible
        UC.lbProvincia.Visibility = Windows.Visibility.Visible
        UC.txtDomicilio.Visibility = Windows.Visibility.Visible
        UC.txtLocalidad.Visibility = Windows.Visibility.Visible
        UC.cmbProvincias.Visibility = Windows.Visibility.Visible
        UC.lbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbTrigrama.Visibility = Windows.Visibility.Visible
        UC.LbSexo.Visibility = Windows.Visibility.Visible
        UC.cmbSexo.Visibility = Windows.Visibility.Visible


        UC.lbCaducidad.Visibility = Windows.Visibility.Visible
        UC.lbNacimiento.Visibility = Windows.Visibility.Visible

        UC.txtNombre.Visibility = Windows.Visibility.Visible
        UC.txtApellido1.Visibility = Windows.Visibility.Visible
        UC.txtApellido2.Visibility = Windows.Visibility.Visible
        UC.lbNombre.Visibility = Windows.Visibility.Visible
        UC.lbApellido1.Visibility = Windows.Visibility.Visible
        UC.lbApellido2.Visibility = Windows.Visibility.Visible

    End Sub

    ''' <summary>
    ''' NIE layout: the birth-place, birth-province and parents controls are Collapsed and give up
    ''' their rows. The issue date is only Hidden. Address, nationality, sex, both dates and the
    ''' names stay visible. The expiry span is not written here.
    ''' </summary>
    Private Sub NIEAntiguioNIE()

        UC.cmbProvinciaNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtLugarNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtNombrePadres.Visibility = Windows.Visibility.Collapsed

        UC.txtFechaNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtFechaCaducidad.Visibility = Windows.Visibility.Visible

        UC.lbProvinciaNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.lbLugarNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.lbNombrePadres.Visibility = Windows.Visibility.Collapsed

        ' Hidden rather than Collapsed. In WPF a Hidden element is not drawn but still takes part
        ' in layout, so the controls after it keep their positions. A Collapsed element takes no
        ' space.
        UC.LbFechaExpedicion.Visibility = Windows.Visibility.Hidden
        UC.dateFechaExpedicion.Visibility = Windows.Visibility.Hidden


        UC.LbDomicilio.Visibility = Windows.Visibility.Visible
        UC.lbLocalidad.Visibility = Windows.Visibility.Visible
        UC.lbProvincia.Visibility = Windows.Visibility.Visible
        UC.txtDomicilio.Visibility = Windows.Visibility.Visible
        UC.txtLocalidad.Visibility = Windows.Visibility.Visible
        UC.cmbProvincias.Visibility = Windows.Visibility.Visible
        UC.lbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbTrigrama.Visibility = Windows.Visibility.Visible
        UC.LbSexo.Visibility = Windows.Visibility.Visible
        UC.cmbSexo.Visibility = Windows.Visibility.Visible

        UC.lbCaducidad.Visibility = Windows.Visibility.Visible
        UC.lbNacimiento.Visibility = Windows.Visibility.Visible

        UC.txtNombre.Visibility = Windows.Visibility.Visible
        UC.txtApellido1.Visibility = Windows.Visibility.Visible
        UC.txtApellido2.Visibility = Windows.Visibility.Visible
        UC.lbNombre.Visibility = Windows.Visibility.Visible
        UC.lbApellido1.Visibility = Windows.Visibility.Visible
        UC.lbApellido2.Visibility = Windows.Visibility.Visible

    End Sub

    ''' <summary>
    ''' Passport layout: it treats the birth group and the issue date the same way as the NIE
    ''' layout. The whole address block is Hidden, while nationality, its trigram combo, sex, both
    ''' dates and the names remain visible. The expiry span is left untouched.
    ''' </summary>
    Private Sub Pasaporte()

        UC.cmbProvinciaNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtLugarNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtNombrePadres.Visibility = Windows.Visibility.Collapsed
        UC.lbProvinciaNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.lbLugarNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.lbNombrePadres.Visibility = Windows.Visibility.Collapsed
        UC.LbFechaExpedicion.Visibility = Windows.Visibility.Hidden
        UC.dateFechaExpedicion.Visibility = Windows.Visibility.Hidden

        UC.txtFechaNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtFechaCaducidad.Visibility = Windows.Visibility.Visible

        ' The address labels and inputs are Hidden in pairs, so label and box disappear together
        ' while their grid cells stay reserved.
        UC.LbDomicilio.Visibility = Windows.Visibility.Hidden
        UC.lbLocalidad.Visibility = Windows.Visibility.Hidden
        UC.lbProvincia.Visibility = Windows.Visibility.Hidden
        UC.txtDomicilio.Visibility = Windows.Visibility.Hidden
        UC.txtLocalidad.Visibility = Windows.Visibility.Hidden
        UC.cmbProvincias.Visibility = Windows.Visibility.Hidden
        UC.lbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbTrigrama.Visibility = Windows.Visibility.Visible

        UC.LbSexo.Visibility = Windows.Visibility.Visible
        UC.cmbSexo.Visibility = Windows.Visibility.Visible
        UC.lbCaducidad.Visibility = Windows.Visibility.Visible
        UC.lbNacimiento.Visibility = Windows.Visibility.Visible

        UC.txtNombre.Visibility = Windows.Visibility.Visible
        UC.txtApellido1.Visibility = Windows.Visibility.Visible
        UC.txtApellido2.Visibility = Windows.Visibility.Visible
        UC.lbNombre.Visibility = Windows.Visibility.Visible
        UC.lbApellido1.Visibility = Windows.Visibility.Visible
        UC.lbApellido2.Visibility = Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' Driving-licence layout for PermisoConducir and PermisoConducirEU. From the birth group only
    ''' the birth province and its label stay visible, and the issue and expiry dates are shown.
    ''' Address, nationality, trigram and sex are all Hidden, so their space stays reserved.
    ''' </summary>
    Private Sub PermisoConducir()

        UC.cmbProvinciaNacimiento.Visibility = Windows.Visibility.Visible
        ' Birth place and parents are Collapsed while the birth province beside them stays
        ' Visible. The row therefore shrinks to the remaining control instead of leaving gaps.
        UC.txtLugarNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtNombrePadres.Visibility = Windows.Visibility.Collapsed
        UC.lbProvinciaNacimiento.Visibility = Windows.Visibility.Visible
        UC.lbLugarNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.lbNombrePadres.Visibility = Windows.Visibility.Collapsed

        UC.LbFechaExpedicion.Visibility = Windows.Visibility.Visible
        UC.dateFechaExpedicion.Visibility = Windows.Visibility.Visible

        UC.txtFechaNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtFechaCaducidad.Visibility = Windows.Visibility.Visible

        Grid.SetColumnSpan(UC.txtFechaCaducidad, 1)

        ' Unlike in the passport layout, nationality and sex are hidden here along with the
        ' address.
        UC.LbDomicilio.Visibility = Windows.Visibility.Hidden
        UC.lbLocalidad.Visibility = Windows.Visibility.Hidden
        UC.lbProvincia.Visibility = Windows.Visibility.Hidden
        UC.txtDomicilio.Visibility = Windows.Visibility.Hidden
        UC.txtLocalidad.Visibility = Windows.Visibility.Hidden
        UC.cmbProvincias.Visibility = Windows.Visibility.Hidden
        UC.lbNacion.Visibility = Windows.Visibility.Hidden
        UC.cmbNacion.Visibility = Windows.Visibility.Hidden
        UC.cmbTrigrama.Visibility = Windows.Visibility.Hidden
        UC.LbSexo.Visibility = Windows.Visibility.Hidden
        UC.cmbSexo.Visibility = Windows.Visibility.Hidden

        UC.lbCaducidad.Visibility = Windows.Visibility.Visible
        UC.lbNacimiento.Visibility = Windows.Visibility.Visible

        UC.txtNombre.Visibility = Windows.Visibility.Visible
        UC.txtApellido1.Visibility = Windows.Visibility.Visible
        UC.txtApellido2.Visibility = Windows.Visibility.Visible
        UC.lbNombre.Visibility = Windows.Visibility.Visible
        UC.lbApellido1.Visibility = Windows.Visibility.Visible
        UC.lbApellido2.Visibility = Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' Residence-permit layout: identical to DNI_eDNI, expiry span reset included, except that the
    ''' parents' names input and its label are Collapsed.
    ''' </summary>
    Private Sub PermisoRedicencia()

        UC.cmbProvinciaNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtLugarNacimiento.Visibility = Windows.Visibility.Visible
        ' Collapsed, not Hidden, so the parents' row gives up its space while the birth place and
        ' birth province stay shown.
        UC.txtNombrePadres.Visibility = Windows.Visibility.Collapsed
        UC.lbProvinciaNacimiento.Visibility = Windows.Visibility.Visible
        UC.lbLugarNacimiento.Visibility = Windows.Visibility.Visible
        UC.lbNombrePadres.Visibility = Windows.Visibility.Collapsed

        UC.LbFechaExpedicion.Visibility = Windows.Visibility.Visible
        UC.dateFechaExpedicion.Visibility = Windows.Visibility.Visible

        UC.txtFechaNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtFechaCaducidad.Visibility = Windows.Visibility.Visible

        Grid.SetColumnSpan(UC.txtFechaCaducidad, 1)

        UC.LbDomicilio.Visibility = Windows.Visibility.Visible
        UC.lbLocalidad.Visibility = Windows.Visibility.Visible
        UC.lbProvincia.Visibility = Windows.Visibility.Visible
        UC.txtDomicilio.Visibility = Windows.Visibility.Visible
        UC.txtLocalidad.Visibility = Windows.Visibility.Visible
        UC.cmbProvincias.Visibility = Windows.Visibility.Visible
        UC.lbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbTrigrama.Visibility = Windows.Visibility.Visible
        UC.LbSexo.Visibility = Windows.Visibility.Visible
        UC.cmbSexo.Visibility = Windows.Visibility.Visible

        UC.lbCaducidad.Visibility = Windows.Visibility.Visible
        UC.lbNacimiento.Visibility = Windows.Visibility.Visible

        UC.txtNombre.Visibility = Windows.Visibility.Visible
        UC.txtApellido1.Visibility = Windows.Visibility.Visible
        UC.txtApellido2.Visibility = Windows.Visibility.Visible
        UC.lbNombre.Visibility = Windows.Visibility.Visible
        UC.lbApellido1.Visibility = Windows.Visibility.Visible
        UC.lbApellido2.Visibility = Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' Old-DNI layout: it uses Hidden for everything it removes, so every row keeps its space. Only
    ''' nationality, the trigram, sex and the three name inputs with their labels remain visible;
    ''' even the birth and expiry dates are hidden. The expiry span is not written.
    ''' </summary>
    Private Sub DNIAntiguo()

        ' The birth group is Hidden here, whereas the NIE, passport and foreign layouts collapse
        ' it. Its area stays blank instead of closing up.
        UC.cmbProvinciaNacimiento.Visibility = Windows.Visibility.Hidden
        UC.txtLugarNacimiento.Visibility = Windows.Visibility.Hidden
        UC.txtNombrePadres.Visibility = Windows.Visibility.Hidden
        UC.lbProvinciaNacimiento.Visibility = Windows.Visibility.Hidden
        UC.lbLugarNacimiento.Visibility = Windows.Visibility.Hidden
        UC.lbNombrePadres.Visibility = Windows.Visibility.Hidden

        UC.LbFechaExpedicion.Visibility = Windows.Visibility.Hidden
        UC.dateFechaExpedicion.Visibility = Windows.Visibility.Hidden

        UC.lbCaducidad.Visibility = Windows.Visibility.Hidden
        UC.lbNacimiento.Visibility = Windows.Visibility.Hidden
        UC.txtFechaNacimiento.Visibility = Windows.Visibility.Hidden
        UC.txtFechaCaducidad.Visibility = Windows.Visibility.Hidden

        UC.LbDomicilio.Visibility = Windows.Visibility.Hidden
        UC.lbLocalidad.Visibility = Windows.Visibility.Hidden
        UC.lbProvincia.Visibility = Windows.Visibility.Hidden
        UC.txtDomicilio.Visibility = Windows.Visibility.Hidden
        UC.txtLocalidad.Visibility = Windows.Visibility.Hidden
        UC.cmbProvincias.Visibility = Windows.Visibility.Hidden
        ' These are the only non-name controls this layout leaves visible.
        UC.lbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbTrigrama.Visibility = Windows.Visibility.Visible
        UC.LbSexo.Visibility = Windows.Visibility.Visible
        UC.cmbSexo.Visibility = Windows.Visibility.Visible

        UC.txtNombre.Visibility = Windows.Visibility.Visible
        UC.txtApellido1.Visibility = Windows.Visibility.Visible
        UC.txtApellido2.Visibility = Windows.Visibility.Visible
        UC.lbNombre.Visibility = Windows.Visibility.Visible
        UC.lbApellido1.Visibility = Windows.Visibility.Visible
        UC.lbApellido2.Visibility = Windows.Visibility.Visible

    End Sub

    ''' <summary>
    ''' Foreign-document layout: the same as Pasaporte except that the issue date and its label are
    ''' Visible instead of Hidden. Like Pasaporte, it does not write the expiry span.
    ''' </summary>
    Private Sub Extranjero()

        UC.cmbProvinciaNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtLugarNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtNombrePadres.Visibility = Windows.Visibility.Collapsed
        UC.lbProvinciaNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.lbLugarNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.lbNombrePadres.Visibility = Windows.Visibility.Collapsed

        ' This pair is the only difference from the passport layout.
        UC.LbFechaExpedicion.Visibility = Windows.Visibility.Visible
        UC.dateFechaExpedicion.Visibility = Windows.Visibility.Visible

        UC.txtFechaNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtFechaCaducidad.Visibility = Windows.Visibility.Visible

        UC.LbDomicilio.Visibility = Windows.Visibility.Hidden
        UC.lbLocalidad.Visibility = Windows.Visibility.Hidden
        UC.lbProvincia.Visibility = Windows.Visibility.Hidden
        UC.txtDomicilio.Visibility = Windows.Visibility.Hidden
        UC.txtLocalidad.Visibility = Windows.Visibility.Hidden
        UC.cmbProvincias.Visibility = Windows.Visibility.Hidden
        UC.lbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbTrigrama.Visibility = Windows.Visibility.Visible

        UC.LbSexo.Visibility = Windows.Visibility.Visible
        UC.cmbSexo.Visibility = Windows.Visibility.Visible
        UC.lbCaducidad.Visibility = Windows.Visibility.Visible
        UC.lbNacimiento.Visibility = Windows.Visibility.Visible

        UC.txtNombre.Visibility = Windows.Visibility.Visible
        UC.txtApellido1.Visibility = Windows.Visibility.Visible
        UC.txtApellido2.Visibility = Windows.Visibility.Visible
        UC.lbNombre.Visibility = Windows.Visibility.Visible
        UC.lbApellido1.Visibility = Windows.Visibility.Visible
        UC.lbApellido2.Visibility = Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' Cheque layout: no control touched here ends up Visible. Most controls are Collapsed, but the
    ''' address block and both surname inputs with their labels are only Hidden, so their space
    ''' stays reserved. txtNombre and lbNombre are Collapsed.
    ''' </summary>
    Private Sub Cheque()

        UC.cmbProvinciaNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtLugarNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtNombrePadres.Visibility = Windows.Visibility.Collapsed
        UC.lbProvinciaNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.lbLugarNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.lbNombrePadres.Visibility = Windows.Visibility.Collapsed

        ' Both dates and their labels are Collapsed, so the date rows close up completely.
        UC.LbFechaExpedicion.Visibility = Windows.Visibility.Collapsed
        UC.dateFechaExpedicion.Visibility = Windows.Visibility.Collapsed

        UC.txtFechaNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtFechaCaducidad.Visibility = Windows.Visibility.Collapsed

        UC.LbDomicilio.Visibility = Windows.Visibility.Hidden
        UC.lbLocalidad.Visibility = Windows.Visibility.Hidden
        UC.lbProvincia.Visibility = Windows.Visibility.Hidden
        UC.txtDomicilio.Visibility = Windows.Visibility.Hidden
        UC.txtLocalidad.Visibility = Windows.Visibility.Hidden
        UC.cmbProvincias.Visibility = Windows.Visibility.Hidden
        UC.lbNacion.Visibility = Windows.Visibility.Collapsed
        UC.cmbNacion.Visibility = Windows.Visibility.Collapsed
        UC.cmbTrigrama.Visibility = Windows.Visibility.Collapsed

        UC.LbSexo.Visibility = Windows.Visibility.Collapsed
        UC.cmbSexo.Visibility = Windows.Visibility.Collapsed
        UC.lbCaducidad.Visibility = Windows.Visibility.Collapsed
        UC.lbNacimiento.Visibility = Windows.Visibility.Collapsed

        UC.txtNombre.Visibility = Windows.Visibility.Collapsed
        ' The surnames are Hidden while txtNombre above is Collapsed. The name column closes but
        ' the surname cells keep their size.
        UC.txtApellido1.Visibility = Windows.Visibility.Hidden
        UC.txtApellido2.Visibility = Windows.Visibility.Hidden
        UC.lbNombre.Visibility = Windows.Visibility.Collapsed
        UC.lbApellido1.Visibility = Windows.Visibility.Hidden
        UC.lbApellido2.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Barcode layout shared by the four code types. It writes exactly the same state to every
    ''' control as Cheque does, so a change to one layout must be copied to the other to keep them
    ''' matching.
    ''' </summary>
    Private Sub CodigoBarras()

        UC.cmbProvinciaNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtLugarNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtNombrePadres.Visibility = Windows.Visibility.Collapsed
        UC.lbProvinciaNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.lbLugarNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.lbNombrePadres.Visibility = Windows.Visibility.Collapsed

        ' The dates are Collapsed here, as in Cheque, so no date row remains.
        UC.LbFechaExpedicion.Visibility = Windows.Visibility.Collapsed
        UC.dateFechaExpedicion.Visibility = Windows.Visibility.Collapsed

        UC.txtFechaNacimiento.Visibility = Windows.Visibility.Collapsed
        UC.txtFechaCaducidad.Visibility = Windows.Visibility.Collapsed

        UC.LbDomicilio.Visibility = Windows.Visibility.Hidden
        UC.lbLocalidad.Visibility = Windows.Visibility.Hidden
        UC.lbProvincia.Visibility = Windows.Visibility.Hidden
        UC.txtDomicilio.Visibility = Windows.Visibility.Hidden
        UC.txtLocalidad.Visibility = Windows.Visibility.Hidden
        UC.cmbProvincias.Visibility = Windows.Visibility.Hidden
        UC.lbNacion.Visibility = Windows.Visibility.Collapsed
        UC.cmbNacion.Visibility = Windows.Visibility.Collapsed
        UC.cmbTrigrama.Visibility = Windows.Visibility.Collapsed

        UC.LbSexo.Visibility = Windows.Visibility.Collapsed
        UC.cmbSexo.Visibility = Windows.Visibility.Collapsed
        UC.lbCaducidad.Visibility = Windows.Visibility.Collapsed
        UC.lbNacimiento.Visibility = Windows.Visibility.Collapsed

        UC.txtNombre.Visibility = Windows.Visibility.Collapsed
        UC.txtApellido1.Visibility = Windows.Visibility.Hidden
        UC.txtApellido2.Visibility = Windows.Visibility.Hidden
        UC.lbNombre.Visibility = Windows.Visibility.Collapsed
        UC.lbApellido1.Visibility = Windows.Visibility.Hidden
        UC.lbApellido2.Visibility = Windows.Visibility.Hidden

    End Sub

    ''' <summary>
    ''' Fallback for unlisted document types. It shows every field this class manages, names
    ''' included, and resets the expiry span, so its result covers everything MostrarTodos sets plus
    ''' the name controls.
    ''' </summary>
    Private Sub NingunoAnterior()
        ' Writing the name controls first is what distinguishes this routine from MostrarTodos,
        ' which leaves them untouched.
        UC.txtNombre.Visibility = Windows.Visibility.Visible
        UC.txtApellido1.Visibility = Windows.Visibility.Visible
        UC.txtApellido2.Visibility = Windows.Visibility.Visible
        UC.lbNombre.Visibility = Windows.Visibility.Visible
        UC.lbApellido1.Visibility = Windows.Visibility.Visible
        UC.lbApellido2.Visibility = Windows.Visibility.Visible

        ' Resets the expiry box to one column so the fallback layout does not inherit a span from
        ' a previous call.
        Grid.SetColumnSpan(UC.txtFechaCaducidad, 1)

        UC.cmbProvinciaNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtLugarNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtNombrePadres.Visibility = Windows.Visibility.Visible
        UC.lbProvinciaNacimiento.Visibility = Windows.Visibility.Visible
        UC.lbLugarNacimiento.Visibility = Windows.Visibility.Visible
        UC.lbNombrePadres.Visibility = Windows.Visibility.Visible

        UC.LbFechaExpedicion.Visibility = Windows.Visibility.Visible
        UC.dateFechaExpedicion.Visibility = Windows.Visibility.Visible

        UC.LbDomicilio.Visibility = Windows.Visibility.Visible
        UC.lbLocalidad.Visibility = Windows.Visibility.Visible
        UC.lbProvincia.Visibility = Windows.Visibility.Visible
        UC.txtDomicilio.Visibility = Windows.Visibility.Visible
        UC.txtLocalidad.Visibility = Windows.Visibility.Visible
        UC.cmbProvincias.Visibility = Windows.Visibility.Visible
        UC.lbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbNacion.Visibility = Windows.Visibility.Visible
        UC.cmbTrigrama.Visibility = Windows.Visibility.Visible
        UC.LbSexo.Visibility = Windows.Visibility.Visible
        UC.cmbSexo.Visibility = Windows.Visibility.Visible
        UC.txtFechaNacimiento.Visibility = Windows.Visibility.Visible
        UC.txtFechaCaducidad.Visibility = Windows.Visibility.Visible
        UC.lbCaducidad.Visibility = Windows.Visibility.Visible
        UC.lbNacimiento.Visibility = Windows.Visibility.Visible
    End Sub

#End Region

End Class
