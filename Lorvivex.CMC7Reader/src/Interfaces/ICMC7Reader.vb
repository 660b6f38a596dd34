Namespace Interfaces
    ''' <summary>
    ''' CMC-7 line reader over GdPicture image handles. ReadCMC7 takes a whole cheque image,
    ''' ReadCMC7FromPartialImage a strip that holds the line. Both first check the CMC-7 licence.
    ''' </summary>
    Public Interface ICMC7Reader
        Property PatternFilePath As String
        ''' <summary>
        ''' Sets the text a symbol shows in RawRead. It changes the shared table, so it holds for
        ''' every reader of the process.
        ''' </summary>
        Sub ConfigureSpecialCharacter(Symbol As EnumCMC7, Text As String)
        Function ReadCMC7(ImageID As Integer) As ICMC7Read
        Function ReadCMC7FromPartialImage(ImageID As Integer) As ICMC7Read
        Function CheckLicense() As Boolean
        Function AskLicense() As Boolean
    End Interface
End Namespace
