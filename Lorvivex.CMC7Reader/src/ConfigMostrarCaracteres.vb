''' <summary>
''' Maps each EnumCMC7 value to its display text: digits as themselves, the S1 to S5 symbols as
''' bracketed tags, and NoDetectado as an underscore; the dictionary is settable, so entries can be
''' replaced.
''' </summary>
Friend Module ConfigMostrarCaracteres

    Friend Property ConfiguracionMostrarCaracteres As Dictionary(Of EnumCMC7, String) =
        New Dictionary(Of EnumCMC7, String) From
        {
            {EnumCMC7.NoDetectado, "_"},
            {EnumCMC7.Cero, "0"},
            {EnumCMC7.Uno, "1"},
            {EnumCMC7.Dos, "2"},
            {EnumCMC7.Tres, "3"},
            {EnumCMC7.Cuatro, "4"},
            {EnumCMC7.Cinco, "5"},
            {EnumCMC7.Seis, "6"},
            {EnumCMC7.Siete, "7"},
            {EnumCMC7.Ocho, "8"},
            {EnumCMC7.Nueve, "9"},
            {EnumCMC7.S1, "[S1]"},
            {EnumCMC7.S2, "[S2]"},
            {EnumCMC7.S3, "[S3]"},
            {EnumCMC7.S4, "[S4]"},
            {EnumCMC7.S5, "[S5]"}
        }
End Module
