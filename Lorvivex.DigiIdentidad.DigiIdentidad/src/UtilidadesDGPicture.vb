' Replaces the captions of a GdPicture9 viewer's context-menu items with localized text. A fixed
' map pairs item numbers 1 to 38 with resource keys. TraducirVisor walks that map and, for each
' item, sets the caption to the string that LocalizeResources returns for its key.
Imports GdPicture9
Imports Lorvivex.DigiIdentidad.Localization

Public Class UtilidadesDGPicture

    ''' <summary>
    ''' Keys are the item numbers passed to SetItemMenuCaption. Values are resource keys rather than
    ''' display text, so the text is looked up when TraducirVisor runs. Each instance builds its own
    ''' copy of the map.
    ''' </summary>
    Private _dictionary As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String) From {
        {1, ResourceKeys.GdPictureContextMenu1},
        {2, ResourceKeys.GdPictureContextMenu2},
        {3, ResourceKeys.GdPictureContextMenu3},
        {4, ResourceKeys.GdPictureContextMenu4},
        {5, ResourceKeys.GdPictureContextMenu5},
        {6, ResourceKeys.GdPictureContextMenu6},
        {7, ResourceKeys.GdPictureContextMenu7},
        {8, ResourceKeys.GdPictureContextMenu8},
        {9, ResourceKeys.GdPictureContextMenu9},
        {10, ResourceKeys.GdPictureContextMenu10},
        {11, ResourceKeys.GdPictureContextMenu11},
        {12, ResourceKeys.GdPictureContextMenu12},
        {13, ResourceKeys.GdPictureContextMenu13},
        {14, ResourceKeys.GdPictureContextMenu14},
        {15, ResourceKeys.GdPictureContextMenu15},
        {16, ResourceKeys.GdPictureContextMenu16},
        {17, ResourceKeys.GdPictureContextMenu17},
        {18, ResourceKeys.GdPictureContextMenu18},
        {19, ResourceKeys.GdPictureContextMenu19},
        {20, ResourceKeys.GdPictureContextMenu20},
        {21, ResourceKeys.GdPictureContextMenu21},
        {22, ResourceKeys.GdPictureContextMenu22},
        {23, ResourceKeys.GdPictureContextMenu23},
        {24, ResourceKeys.GdPictureContextMenu24},
        {25, ResourceKeys.GdPictureContextMenu25},
        {26, ResourceKeys.GdPictureContextMenu26},
        {27, ResourceKeys.GdPictureContextMenu27},
        {28, ResourceKeys.GdPictureContextMenu28},
        {29, ResourceKeys.GdPictureContextMenu29},
        {30, ResourceKeys.GdPictureContextMenu30},
        {31, ResourceKeys.GdPictureContextMenu31},
        {32, ResourceKeys.GdPictureContextMenu32},
        {33, ResourceKeys.GdPictureContextMenu33},
        {34, ResourceKeys.GdPictureContextMenu34},
        {35, ResourceKeys.GdPictureContextMenu35},
        {36, ResourceKeys.GdPictureContextMenu36},
        {37, ResourceKeys.GdPictureContextMenu37},
        {38, ResourceKeys.GdPictureContextMenu38}
        }

    ''' <summary>
    ''' Changes only the captions of items listed in the map; any other viewer menu items keep their
    ''' current text.
    ''' </summary>
    Public Sub TraducirVisor(gdViewer As GdPicture9.GdViewer)
        For Each kvp As KeyValuePair(Of Integer, String) In _dictionary
            ' The raw key becomes the caption first, and the next line overwrites it; the key
            ' stays visible only if that lookup throws.
            gdViewer.SetItemMenuCaption(kvp.Key, kvp.Value)
            gdViewer.SetItemMenuCaption(kvp.Key, LocalizeResources.GetString(kvp.Value))
        Next
    End Sub

End Class
