''' <summary>
''' Builds HTML fragments as strings. TAG fills the pattern "&lt;/###&gt;". For an open tag the
''' "/###" part is replaced by the tag name, giving "&lt;BODY&gt;"; for a closed tag only "###" is
''' replaced, giving "&lt;/BODY&gt;". Enclose wraps text between the two, so Enclose(TAGS.BODY, "x")
''' returns "&lt;BODY&gt;x&lt;/BODY&gt;". ImageTAG puts source inside double quotes and appends
''' addData unchanged before "/&gt;".
''' </summary>
Module ModHTML
    Private Const _Tag As String = "</###>"
    Private Const _ClosedSharps As String = "###"
    Private Const _OpenedSharps As String = "/###"

    Friend Enum TAGS
        HTML
        TITLE
        BODY
        STRONG
        DIV
    End Enum
    Friend Enum TagState
        Open
        Closed
    End Enum
    Private _TagDictionary As New Dictionary(Of TAGS, String)() From { _
                                                                       {TAGS.HTML, "HTML"}, _
                                                                       {TAGS.TITLE, "TITLE"}, _
                                                                        {TAGS.BODY, "BODY"}, _
                                                                         {TAGS.STRONG, "STRONG"}, _
                                                                          {TAGS.DIV, "DIV"}}

    Friend Function TAG(ByVal CurrentTag As TAGS, ByVal IsOpen As TagState)

        Dim estado As String = If(IsOpen = TagState.Open, _OpenedSharps, _ClosedSharps)

        Return _Tag.Replace(estado, _TagDictionary(CurrentTag))

    End Function

    Friend Function Enclose(ByVal etiqueta As TAGS, ByVal str As String) As String
        Return TAG(etiqueta, TagState.Open) & str & TAG(etiqueta, TagState.Closed)
    End Function
    Friend Function ImageTAG(ByVal source As String, Optional ByVal addData As String = "")
        Return ("<IMG SRC=""" & source & """ " & addData & "/>")
    End Function
End Module
