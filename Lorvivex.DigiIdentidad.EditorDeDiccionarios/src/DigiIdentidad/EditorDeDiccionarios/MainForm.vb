' Hosts a dictionary editor window with four editor controls (generic, countries, cities per
' country and capitals) and shows one at a time, while ActiveEditor points at the visible one so
' the term, correction and save buttons act on it through IDictionary. Files reach the editors
' through TryOpenPath, which tries the editors in a fixed order and keeps the first one that loads
' the file. Loaded and DicctionaryCurrentPath record that outcome and decide whether later saves
' and prompts happen. Before another file is opened, and when the form closes, a confirmation
' dialog offers to save the current dictionary first. Bulk operations and combining apply only
' while the generic editor is active.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization
Imports Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios
Imports System.Resources
Imports System.IO

Namespace DigiIdentidad.EditorDeDiccionarios
Public Class MainForm

    ''' <summary>
    ''' Always one of the four editor controls. The constructor sets it through ShowGenericEditor
    ''' before any file is opened, and only the Show*Editor methods replace it, so the button
    ''' handlers never find it Nothing.
    ''' </summary>
    Private ActiveEditor As IDictionary

    ''' <summary>
    ''' Becomes True after the first successful ReloadData and is never set back to False here. It
    ''' gates the save prompts, CmdSave, CmdSaveClient and combining.
    ''' </summary>
    Private Loaded As Boolean = False

    ''' <summary>
    ''' Path of the last file that passed File.Exists. The in-place saves write here. When no editor
    ''' accepts the file, it goes back to the path it had before.
    ''' </summary>
    Private DicctionaryCurrentPath As String = String.Empty

    ''' <summary>
    ''' Order matters: InitializeComponent must create the controls before ShowGenericEditor picks
    ''' the active editor and ShowAdecuateButtonsForCompilationVersion moves the buttons. The
    ''' captions are localized after that.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        ShowGenericEditor()

        ShowAdecuateButtonsForCompilationVersion()

        'cargamos textos con la clave del diccionario de traducciones
        Me.Label1.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_Label1)
        Me.CmdMassiveCorrection.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdMassiveCorrectionText)
        Me.CmdRemoveSpaces.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_Button1Text)
        Me.CmdCombineDicc.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdCombineDiccText)
        Me.CmdAcercaDe.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdAcercaDeText)
        Me.CmdDeleteCorrection.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdDeleteCorrectionText)
        Me.CmdAddCorrection.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdAddCorrectionText)
        Me.CmdEditCorrection.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdEditCorrectionText)
        Me.CmdDeleteTerm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdDeleteTermText)
        Me.CmdAddTerm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdAddTermText)
        Me.CmdEditTerm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdEditTermText)
        Me.CmdSaveClient.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdSaveClientText)
        ' CmdSave and cmdLoad reuse the captions of CmdSaveClient and CmdLoadClient, so whichever
        ' button of each pair is shown reads the same.
        Me.CmdSave.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdSaveClientText)
        Me.CmdLoadClient.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdLoadClientText)
        Me.cmdLoad.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_CmdLoadClientText)
        Me.Label3.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_Label3Text)
        Me.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_New_MeText)

    End Sub

    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    ''' <summary>
    ''' Offers to save the open dictionary under a new name before another file is chosen.
    ''' Cancelling the save dialog leaves the handler without opening anything. A failed save is
    ''' reported by the inner Catch, and the open still goes ahead.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        Try
            If Loaded Then
                Try
                    Dim frm As ConfirmationForm = New ConfirmationForm
                    frm.TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_frmFormTitleFieldText)
                    frm.TitleField.Left += 40
                    frm.Label1.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_frmFormLabel1Text)
                    frm.Label1.Left += 20
                    frm.Elemento.Text = String.Empty
                    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Dim path As String = GetSaveFilePath()
                        If String.IsNullOrEmpty(path) Then
                            Exit Sub
                        End If
                        ActiveEditor.SaveAs(path)
                        MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_MsgBoxDiccionarioGuardado), LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_MsgBoxEditorDeDiccionarios))
                    End If
                    frm.Dispose()
                Catch ex As Exception
                    ShowErrorMessage(ex)
                End Try
            End If
            ' A cancelled dialog returns String.Empty, which TryOpenPath turns away at its
            ' File.Exists check with the not-recognized message.
            Dim path2 As String = GetOpenFilePath()
            TryOpenPath(path2)
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike cmdLoad, this handler saves the open dictionary back onto DicctionaryCurrentPath
    ''' without a file dialog. The next file comes from the SelectDictionary list instead of an open
    ''' dialog.
    ''' </summary>
    Private Sub CmdLoadClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLoadClient.Click
        If Loaded Then
            Try
                Dim frm As ConfirmationForm = New ConfirmationForm
                frm.TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_CmdLoadClientClick_frmFormTitleFieldText)
                frm.TitleField.Left += 40
                frm.Label1.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_CmdLoadClientClick_frmFormLabel1Text)
                frm.Label1.Left -= 5
                frm.Elemento.Text = String.Empty
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' While Loaded is True, DicctionaryCurrentPath is never empty. It is set
                    ' before each successful load and only restored after a failed one, so this
                    ' in-place save always has a target.
                    ActiveEditor.SaveAs(DicctionaryCurrentPath)
                    MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_MsgBoxDiccionarioGuardado), LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_MsgBoxEditorDeDiccionarios))
                End If
                frm.Dispose()
            Catch ex As Exception
                ShowErrorMessage(ex)
            End Try

        End If
        Try
            Dim selectdicc As New SelectDictionary
            If selectdicc.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim itempath As String = selectdicc.CurrentItem
                TryOpenPath(itempath)
                ' Runs on the chosen path whether or not TryOpenPath accepted it, so the term
                ' buttons follow the selected name even when the load failed.
                Limitations(itempath)
            End If
            selectdicc.Dispose()
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Hides the three term buttons only when the bare file name equals Provincias, for example for
    ''' a file named Provincias.xml. Any other name shows them again, so each selection undoes the
    ''' previous one. Only CmdLoadClient_Click calls this, so files opened through cmdLoad keep
    ''' whatever visibility the last selection left.
    ''' </summary>
    Private Sub Limitations(dictionaryPath As String)
        If Path.GetFileNameWithoutExtension(dictionaryPath) = "Provincias" Then
            Me.CmdAddTerm.Visible = False
            Me.CmdEditTerm.Visible = False
            Me.CmdDeleteTerm.Visible = False
        Else
            Me.CmdAddTerm.Visible = True
            Me.CmdEditTerm.Visible = True
            Me.CmdDeleteTerm.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' Save-as only after a file has loaded. A cancelled dialog returns without saving.
    ''' DicctionaryCurrentPath is not changed to the new name, so later in-place saves still go to
    ''' the opened file.
    ''' </summary>
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Try
            If Loaded Then
                Dim path As String = GetSaveFilePath()
                If String.IsNullOrEmpty(path) Then
                    Exit Sub
                End If
                ActiveEditor.SaveAs(path)
                MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_MsgBoxDiccionarioGuardado), LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_MsgBoxEditorDeDiccionarios))

            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves in place to the last opened file, and returns silently when no path has been recorded.
    ''' </summary>
    Private Sub CmdSaveClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSaveClient.Click
        Try
            If Loaded Then

                If String.IsNullOrEmpty(DicctionaryCurrentPath) Then
                    Exit Sub
                End If
                ActiveEditor.SaveAs(DicctionaryCurrentPath)
                MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_MsgBoxDiccionarioGuardado), LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_MsgBoxEditorDeDiccionarios))

            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tries the file on the generic, countries, cities and capitals editors, in that order. Each
    ''' attempt sets that editor's CurrentPath and calls ReloadData, and the first attempt that does
    ''' not throw makes its editor the visible ActiveEditor. Because the Try blocks are nested, a
    ''' later editor is tried only after every earlier one threw.
    ''' </summary>
    Private Sub TryOpenPath(ByVal FilePath As String)
        ' Kept so that the final Catch can put it back when no editor reads the file.
        Dim PreviousPath As String = DicctionaryCurrentPath
        If Not System.IO.File.Exists(FilePath) Then
            MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_TryOpenPath_MsgBoxNoSeReconoceElArchivo) & FilePath, LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_TryOpenPath_MsgBoxError))
            Exit Sub
        Else
            ' Assigned before any editor tries the file. A file that no editor can read is
            ' therefore briefly the current path until the last Catch puts the previous one back.
            DicctionaryCurrentPath = FilePath
        End If

        Try
            ' File.Exists has already rejected null and empty paths, so this test holds for every
            ' path that reaches it.
            If Not String.IsNullOrEmpty(FilePath) Then
                MainGenericDictionaryEditor.CurrentPath = FilePath
                ' ReloadData serves as the format test: an exception here passes the file on to
                ' the next editor in the chain.
                MainGenericDictionaryEditor.ReloadData()
                Loaded = True
                ShowGenericEditor()
            End If
        Catch exG As Exception
            Try
                ' generic editor didnt recognized
                MainCountriesDictionaryEditor.CurrentPath = FilePath
                MainCountriesDictionaryEditor.ReloadData()
                Loaded = True
                ShowMainCountriesEditor()
            Catch excou As Exception
                Try
                    MainCitiesCountryEditor.CurrentPath = FilePath
                    MainCitiesCountryEditor.ReloadData()
                    Loaded = True
                    ShowMainCitiesCountryEditor()

                Catch excit As Exception
                    Try
                        MainCapitalsDictionaryEditor.CurrentPath = FilePath
                        MainCapitalsDictionaryEditor.ReloadData()
                        Loaded = True
                        ShowCapitalCountriesEditor()

                    Catch excap As Exception
                        ' Reached only when all four editors threw. Loaded and the open
                        ' dictionary keep their earlier values.
                        MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_TryOpenPath_MsgBoxNoseReconoceElFormatoDelArchivo), LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_TryOpenPath_MsgBoxErrorDeFormato))
                        DicctionaryCurrentPath = PreviousPath
                    End Try

                End Try
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' This handler and the five after it forward to whichever editor ActiveEditor holds. The
    ''' correction buttons are visible only with the generic editor, because only ShowGenericEditor
    ''' passes True to ShowCorrectionsVisibility.
    ''' </summary>
    Private Sub CmdEditTerm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEditTerm.Click
        Try
            ActiveEditor.EditCurrentTerm()
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    Private Sub CmdAddTerm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddTerm.Click
        Try
            ActiveEditor.AddNewTerm()
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    Private Sub CmdDeleteTerm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDeleteTerm.Click
        Try
            ActiveEditor.DelTerm()
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    Private Sub CmdEditCorrection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEditCorrection.Click
        Try
            ActiveEditor.EditCurrentCorrection()
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub

    Private Sub CmdAddCorrection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddCorrection.Click
        Try
            ActiveEditor.AddNewCorrection()
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    Private Sub CmdDeleteCorrection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDeleteCorrection.Click
        Try
            ActiveEditor.DeleteCorrection()
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds two localized lines for ErrorForm, adds the exception chain from
    ''' buildExceptionMessage, shows the form modally and disposes it once it closes.
    ''' </summary>
    Private Sub ShowErrorMessage(ByVal excepcion As Exception)

        Dim mensaje As String = String.Empty
        mensaje = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_ShowErrorMessage_MsgErrorSeHaProducidoUnError) & Environment.NewLine
        mensaje &= LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_ShowErrorMessage_MsgErrorSuUltimaOperacionNoSeHa)

        Dim frm As New ErrorForm
        frm.ErrorText.Text = mensaje
        frm.ExceptionMessage.Text = Me.buildExceptionMessage("", excepcion)
        frm.ShowDialog()
        frm.Dispose()


    End Sub

    ''' <summary>
    ''' Appends ex.Message to message, then recurses into InnerException after a NewLine. For
    ''' example, an exception "Save failed" that wraps "Access denied" yields "Save failed", a
    ''' NewLine, then "Access denied". The recursion stops at the first exception whose
    ''' InnerException is Nothing.
    ''' </summary>
    Private Function buildExceptionMessage(ByVal message As String, ByVal ex As Exception) As String
        Dim localException As Exception = ex.InnerException
        message += ex.Message
        If Not IsNothing(ex.InnerException) Then
            message = Me.buildExceptionMessage(message + Environment.NewLine, ex.InnerException)
        End If

        Return message
    End Function

    ''' <summary>
    ''' Starts in the Lorvivex\DigiIdentidad folder under APPDATA only when that folder exists;
    ''' otherwise the dialog chooses its own folder. Returns the chosen file, or String.Empty on
    ''' cancel.
    ''' </summary>
    Private Function GetOpenFilePath() As String

        Dim openFileDialog1 As New OpenFileDialog
        Dim appData As String = Environment.GetEnvironmentVariable("APPDATA")
        Dim path As String = appData & "\Lorvivex\DigiIdentidad\"
        If Directory.Exists(path) Then
            openFileDialog1.InitialDirectory = path
        End If
        openFileDialog1.FileName = ""
        openFileDialog1.Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*"
        ' FilterIndex is 1-based, so 1 selects the xml entry of Filter.
        openFileDialog1.FilterIndex = 1
        ' RestoreDirectory puts the process's current directory back after the dialog closes.
        openFileDialog1.RestoreDirectory = True

        If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return openFileDialog1.FileName
        End If

        Return String.Empty
    End Function

    Private Function GetSaveFilePath() As String

        Dim saveFileDialog As New SaveFileDialog
        Dim appData As String = Environment.GetEnvironmentVariable("APPDATA")
        Dim path As String = appData & "\Lorvivex\DigiIdentidad\"
        If Directory.Exists(path) Then
            saveFileDialog.InitialDirectory = path
        End If
        ' Suggested name only: the user may type another one or pick an existing file.
        saveFileDialog.FileName = "NuevoDiccionario.xml"
        saveFileDialog.Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*"
        saveFileDialog.FilterIndex = 1
        saveFileDialog.RestoreDirectory = True

        If saveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return saveFileDialog.FileName
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' sender is an Object, so BackgroundImage is bound late at run time. Every listed button gets
    ''' the light image back when the pointer leaves it.
    ''' </summary>
    Private Sub Button_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdSaveClient.MouseLeave, cmdLoad.MouseLeave, CmdSave.MouseLeave, CmdLoadClient.MouseLeave, CmdEditCorrection.MouseLeave, CmdDeleteCorrection.MouseLeave, CmdDeleteTerm.MouseLeave, CmdEditTerm.MouseLeave, CmdAddTerm.MouseLeave, CmdAddCorrection.MouseLeave, CmdAcercaDe.MouseLeave
        sender.BackgroundImage = Global.Lorvivex.My.Resources.blankBlueLight
    End Sub

    ''' <summary>
    ''' Counterpart of Button_MouseLeave: the darker image marks the button under the pointer.
    ''' </summary>
    Private Sub Button_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdSaveClient.MouseEnter, cmdLoad.MouseEnter, CmdSave.MouseEnter, CmdLoadClient.MouseEnter, CmdEditCorrection.MouseEnter, CmdDeleteCorrection.MouseEnter, CmdDeleteTerm.MouseEnter, CmdEditTerm.MouseEnter, CmdAddTerm.MouseEnter, CmdAddCorrection.MouseEnter, CmdAcercaDe.MouseEnter
        sender.BackgroundImage = Global.Lorvivex.My.Resources.blankBlue
    End Sub

    ''' <summary>
    ''' Each Show*Editor method leaves exactly one editor Visible with Dock Fill and hides the other
    ''' three with Dock None, so only the shown editor takes the client area. Each one also points
    ''' ActiveEditor at the editor it shows.
    ''' </summary>
    Private Sub ShowGenericEditor()
        ActiveEditor = MainGenericDictionaryEditor
        MainGenericDictionaryEditor.Visible = True
        MainGenericDictionaryEditor.Dock = DockStyle.Fill
        MainCountriesDictionaryEditor.Visible = False
        MainCountriesDictionaryEditor.Dock = DockStyle.None
        MainCapitalsDictionaryEditor.Visible = False
        MainCapitalsDictionaryEditor.Dock = DockStyle.None
        Me.MainCitiesCountryEditor.Visible = False
        Me.MainCitiesCountryEditor.Dock = DockStyle.None
        ' Corrections exist only for the generic editor; the other three Show* methods pass False
        ' here.
        ShowCorrectionsVisibility(True)
    End Sub

    Private Sub ShowMainCountriesEditor()
        ActiveEditor = MainCountriesDictionaryEditor
        MainCountriesDictionaryEditor.Visible = True
        MainCountriesDictionaryEditor.Dock = DockStyle.Fill

        MainGenericDictionaryEditor.Visible = False
        MainGenericDictionaryEditor.Dock = DockStyle.None

        MainCapitalsDictionaryEditor.Visible = False
        MainCapitalsDictionaryEditor.Dock = DockStyle.None
        MainCitiesCountryEditor.Visible = False
        MainCitiesCountryEditor.Dock = DockStyle.None

        ShowCorrectionsVisibility(False)

    End Sub

    Private Sub ShowMainCitiesCountryEditor()
        ActiveEditor = MainCitiesCountryEditor
        MainCountriesDictionaryEditor.Visible = False
        MainCountriesDictionaryEditor.Dock = DockStyle.None

        MainGenericDictionaryEditor.Visible = False
        MainGenericDictionaryEditor.Dock = DockStyle.None

        MainCapitalsDictionaryEditor.Visible = False
        MainCapitalsDictionaryEditor.Dock = DockStyle.None

        MainCitiesCountryEditor.Visible = True
        MainCitiesCountryEditor.Dock = DockStyle.Fill

        ShowCorrectionsVisibility(False)

    End Sub

    Private Sub ShowCapitalCountriesEditor()
        ActiveEditor = MainCapitalsDictionaryEditor
        MainCapitalsDictionaryEditor.Visible = True
        MainCapitalsDictionaryEditor.Dock = DockStyle.Fill
        MainCountriesDictionaryEditor.Visible = False
        MainCountriesDictionaryEditor.Dock = DockStyle.None

        MainGenericDictionaryEditor.Visible = False
        MainGenericDictionaryEditor.Dock = DockStyle.None

        MainCitiesCountryEditor.Visible = False
        MainCitiesCountryEditor.Dock = DockStyle.None
        ShowCorrectionsVisibility(False)
    End Sub

    ''' <summary>
    ''' Shows or hides the three correction buttons together.
    ''' </summary>
    Private Sub ShowCorrectionsVisibility(ByVal show As Boolean)
        Me.CmdEditCorrection.Visible = show
        Me.CmdAddCorrection.Visible = show
        Me.CmdDeleteCorrection.Visible = show
    End Sub

    ''' <summary>
    ''' Hiding PnlLorvivexactions also hides the bulk replace, space removal, combine and script
    ''' buttons. Their handlers run only if that panel is shown again.
    ''' </summary>
    Private Sub ShowAdecuateButtonsForCompilationVersion()

        ' Places CmdLoadClient and CmdSaveClient exactly where cmdLoad and CmdSave were. Those two
        ' are hidden next, so the layout keeps no gap.
        CmdLoadClient.Top = cmdLoad.Top
        CmdSaveClient.Top = CmdSave.Top


        CmdLoadClient.Left = cmdLoad.Left
        CmdSaveClient.Left = CmdSave.Left


        Me.CmdSave.Visible = False
        Me.cmdLoad.Visible = False
        PnlLorvivexactions.Visible = False
    End Sub
    Private Sub CmdAcercaDe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAcercaDe.Click
        Dim abt As New About
        abt.ShowDialog()
    End Sub

    ''' <summary>
    ''' Offers to save in place once a file has loaded. The close is never cancelled here, so a
    ''' failed save shows its error and the form still closes.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If (Loaded = True) Then

                Dim frm As ConfirmationForm = New ConfirmationForm
                frm.TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_MainFormFormClosing_frmFormTitleFieldText)
                frm.TitleField.Left += 40
                frm.Label1.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_MainFormFormClosing_frmFormTitleFieldText2)
                frm.Label1.Left += 20
                frm.Elemento.Text = String.Empty
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ActiveEditor.SaveAs(DicctionaryCurrentPath)
                    MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_MsgBoxDiccionarioGuardado), LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_MsgBoxEditorDeDiccionarios))

                End If
                frm.Dispose()

            End If

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the first character of txtChar1 and the first character of txtChar2 to Sustitucion on
    ''' the active generic dictionary, then redraws the editor. For example, "ab" and "xy" pass 'a'
    ''' and 'x'.
    ''' </summary>
    Private Sub CmdMassiveCorrection_Click(sender As Object, e As EventArgs) Handles CmdMassiveCorrection.Click

        If TypeOf ActiveEditor Is UCGenericDictionary Then


            ' Or evaluates both tests; if either box is empty, the handler stops with a prompt.
            If String.IsNullOrEmpty(txtChar1.Text) Or String.IsNullOrEmpty(txtChar2.Text) Then

                MsgBox(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_CmdMassiveCorrectionClick_MsgBoxEsNecesarioRellenar))

            Else
                Dim massiveEditor As UCGenericDictionary
                Dim currentDictionary As DiccionarioGenerico
                Dim massiveTool As OperacionesMasivasSobreDiccionariosGenericos


                ' Narrowing from IDictionary to UCGenericDictionary; the TypeOf test above
                ' guarantees that this cast succeeds.
                massiveEditor = ActiveEditor
                currentDictionary = massiveEditor.CurrentDictionary
                massiveTool = New OperacionesMasivasSobreDiccionariosGenericos(currentDictionary)


                massiveTool.Sustitucion(CChar(txtChar1.Text), CChar(txtChar2.Text))

                ' RefreshData makes the editor show what the tool changed in CurrentDictionary.
                massiveEditor.RefreshData()
            End If
        Else
            MsgBox(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_CmdMassiveCorrectionClick_MsgBoxEsteDiccionarioNoSoporta))

        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern as CmdMassiveCorrection_Click, calling SupresionEspacios on the
    ''' active generic dictionary. It does not test Loaded, so it also runs on the generic editor
    ''' before any file has loaded.
    ''' </summary>
    Private Sub CmdRemoveSpaces_Click(sender As Object, e As EventArgs) Handles CmdRemoveSpaces.Click
        'suprimir espacios
        If TypeOf ActiveEditor Is UCGenericDictionary Then


            Dim massiveEditor As UCGenericDictionary
            Dim currentDictionary As DiccionarioGenerico
            Dim massiveTool As OperacionesMasivasSobreDiccionariosGenericos


            massiveEditor = ActiveEditor
            currentDictionary = massiveEditor.CurrentDictionary
            massiveTool = New OperacionesMasivasSobreDiccionariosGenericos(currentDictionary)


            massiveTool.SupresionEspacios()

            massiveEditor.RefreshData()
        Else
            MsgBox(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_CmdMassiveCorrectionClick_MsgBoxEsteDiccionarioNoSoporta))

        End If

    End Sub
    ''' <summary>
    ''' Merges a second generic dictionary into the open one. The user picks a file, DiffCalculator
    ''' compares Dbase (the open dictionary) with DCombine (the picked file), and CombinationForm
    ''' presents the resulting ActionOverDictionary list. Does nothing until a file has loaded.
    ''' </summary>
    Private Sub CmdCombineDicc_Click(sender As Object, e As EventArgs) Handles CmdCombineDicc.Click

        If Me.Loaded Then

            If Not TypeOf ActiveEditor Is UCGenericDictionary Then
                MsgBox(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_CmdMassiveCorrectionClick_MsgBoxEsteDiccionarioNoSoporta))
                Exit Sub
            End If
            Dim msg As String = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_CmdCombineDiccClick_MsgBoxSeleccionePrimero) & Environment.NewLine & LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_CmdCombineDiccClick_MsgBoxAsegureseQueAmbos)

            MsgBox(msg)

            Dim path As String = Me.GetOpenFilePath
            Dim dicctionaryToCombine As IDiccionarioGenerico

            ' Any exception while constructing the picked dictionary or forcing its load ends the
            ' merge with a message.
            Try
                dicctionaryToCombine = New DiccionarioGenerico(path)
                dicctionaryToCombine.ForzarCarga()
            Catch ex As Exception
                MsgBox(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_CmdCombineDiccClick_MsgBoxAsegurese))
                Exit Sub
            End Try

            ' da por hecho que es un diccionario generico

            Dim dbase As UCGenericDictionary = ActiveEditor

            Dim calculator As New DiffCalculator
            calculator.Dbase = dbase.CurrentDictionary
            calculator.DCombine = dicctionaryToCombine
            Dim diffs As List(Of ActionOverDictionary) = calculator.CalculateDiffs
            Dim comb As New CombinationForm(diffs)
            ' Redraws the editor only when the combination dialog returns OK; any other result
            ' leaves the display as it was.
            If comb.ShowDialog() = Windows.Forms.DialogResult.OK Then
                dbase.RefreshData()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives the same save-as prompt as the first part of cmdLoad_Click, but without a Try, so
    ''' exceptions from SaveAs reach the caller. The label offsets are +40 and +20 here.
    ''' </summary>
    Private Sub Confirmation()
        If (Loaded = True) Then


            Dim frm As ConfirmationForm = New ConfirmationForm
            frm.TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_CmdLoadClientClick_frmFormTitleFieldText)
            frm.TitleField.Left += 40
            frm.Label1.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_CmdLoadClientClick_frmFormLabel1Text)
            frm.Label1.Left += 20
            frm.Elemento.Text = String.Empty
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim path As String = GetSaveFilePath()

                If String.IsNullOrEmpty(path) Then
                    Exit Sub
                End If

                ActiveEditor.SaveAs(path)
                MessageBox.Show(LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_MsgBoxDiccionarioGuardado), LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.MainForm_cmdLoadClick_MsgBoxEditorDeDiccionarios))
            End If
            frm.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Lists the keys of the countries dictionary that have no matching Pais in the country
    ''' information dictionary. Both dictionaries load from fixed files. The keys are written one
    ''' per line to a fixed text file, and the StreamWriter replaces whatever that file held.
    ''' </summary>
    Private Sub CmdListUnpairedCountries_Click(sender As Object, e As EventArgs) Handles CmdListUnpairedCountries.Click

        Dim missing As List(Of String) = New List(Of String)
        Dim dic As DiccionarioGenerico = New DiccionarioGenerico(("C:\Users\usuario.EQUIPO\AppData\Roaming\Lorvivex\DigiIdentidad\Paises.xml"))
        dic.ForzarCarga()
        Dim dicinf As DiccionarioInformacionPaises = New DiccionarioInformacionPaises(("C:\Users\usuario.EQUIPO\AppData\Roaming\Lorvivex\DigiIdentidad\PaisesInformacion.xml"))
        dicinf.ForzarCarga()
        Dim lista As List(Of Pais) = dicinf.ObtenerListaPaises
        Dim keys() As String = dic.ObtenerArrayDeClaves
        For Each key As String In keys
            ' Compares trimmed text, so " Chile" matches "Chile ". The = operator follows the
            ' project's Option Compare setting, and each key scans the whole country list.
            If IsNothing(lista.Where(Function(f) f.Nombre.Trim = key.Trim).FirstOrDefault) Then
                missing.Add(key)
            End If
        Next
        Using sw As StreamWriter = New StreamWriter("C:\Temp\PaisesDesparejados.txt")
            For Each m In missing
                sw.Write(m & Environment.NewLine)
            Next

        End Using
    End Sub
End Class
End Namespace
