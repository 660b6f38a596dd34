''' <summary>
''' Reports a scan outcome as message, error flag, result code and file list; ScannedFilesArray
''' needs ScannedFiles assigned first, since the constructor sets only Message.
''' </summary>
Public Class ResulScan
    Public Property Message As String 
    Public Property ErrorOcurred As Boolean 
    Public Property ResulCode As EnumResulScan
    Public Property ScannedFiles As System.Collections.Generic.List(Of String) 
    Public ReadOnly Property ScannedFilesArray() As String()
        Get
            Return ScannedFiles.ToArray
        End Get
    End Property

    Public Sub New()
        Message = "Not Information Avaible"
    End Sub
End Class
