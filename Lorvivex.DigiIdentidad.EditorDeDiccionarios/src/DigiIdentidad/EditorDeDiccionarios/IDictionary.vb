Namespace DigiIdentidad.EditorDeDiccionarios
''' <summary>
''' What MainForm asks of the editor that is showing: the file it edits, its reload and save, and the
''' term and correction commands of the left panel. Every dictionary editor control implements it.
''' </summary>
Public Interface IDictionary

    Property CurrentPath As String

    Sub ReloadData()
    Sub SaveAs(ByVal Path As String)

    Sub AddNewTerm()
    Sub EditCurrentTerm()
    Sub DelTerm()

    Sub AddNewCorrection()
    Sub EditCurrentCorrection()
    Sub DeleteCorrection()

End Interface
End Namespace
