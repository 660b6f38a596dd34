' Writes a scan profile into an INI file so that each known setting holds only what the profile
' supplies. Generate collects section, key and value triples from the profile's Info, Launch and
' Scanning parts. CleanIniProfile then blanks every key listed in INISections.SectionMembers, the
' triples are written over those blanks, and CleanNotUseOptions deletes keys left empty in the
' Scanning, Launch and Info sections. A key the profile leaves unset therefore ends up absent
' rather than keeping an older value. CleanNotUseOptions works on the _ini field, which Generate
' points at the target path, so it depends on Generate having run first.
Imports Lorvivex.Data.ScanSnap.Entities

Friend Class IniGenerator

    ''' <summary>
    ''' Each Generate call replaces this with an instance bound to the target path; the
    ''' parameterless instance is only still in place if CleanNotUseOptions is called before any
    ''' Generate.
    ''' </summary>
    Dim _ini As New ClsIni


    ''' <summary>
    ''' Builds every entry first, then blanks, writes and prunes, in that order. Nullable members
    ''' are written only when they have a value and string members only when non-empty; anything
    ''' skipped is removed from the file by the later cleanup. isDefaultDuplex matters only when the
    ''' profile has no ScanningSide.
    ''' </summary>
    Public Sub Generate(ByVal iniProfile As ScanProfile, ByVal iniPath As String, ByVal isDefaultDuplex As Boolean)

        ' Stored in the field so that CleanNotUseOptions, called at the end, reads and edits this
        ' same file.
        _ini = New ClsIni(iniPath)

        ' Creates the parent folder up front so the INI writes that follow have a place for the
        ' file.
        If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(iniPath)) Then
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(iniPath))
        End If


        ' Each entry gets its section by looking up its key in INISections.SectionMembers, the
        ' same map CleanIniProfile walks, so a key's section is defined in one place.
        Dim newValues As New List(Of EntryValues)

        ' IFVersion is written with its own ToString, not cast to Integer like the enum-style
        ' settings below.
        If Not IsNothing(iniProfile.Info.IFVersion) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.IFVersion), INIKeys.IFVersion, iniProfile.Info.IFVersion.ToString))

        ' Wait does not depend on the profile and is always written as "0".
        newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.Wait), INIKeys.Wait, "0"))

        ' Enum-style settings are stored as their numeric value: a member whose underlying number
        ' is 1 is written as the text "1", not as the member name.
        If Not IsNothing(iniProfile.Launch.WithoutLaunch) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.WithoutLaunch), INIKeys.WithoutLaunch, CType(iniProfile.Launch.WithoutLaunch, Integer).ToString))
        If Not String.IsNullOrEmpty(iniProfile.Launch.Label) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.Label), INIKeys.Label, iniProfile.Launch.Label))
        If Not String.IsNullOrEmpty(iniProfile.Launch.ProfileDescription) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.ProfileDescription), INIKeys.ProfileDescription, iniProfile.Launch.ProfileDescription))
        ' ProfileIcon is written with ToString directly, without the Integer cast used for its
        ' neighbours.
        If Not IsNothing(iniProfile.Launch.ProfileIcon) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.ProfileIcon), INIKeys.ProfileIcon, iniProfile.Launch.ProfileIcon.ToString))
        If Not String.IsNullOrEmpty(iniProfile.Launch.ProfileName) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.ProfileName), INIKeys.ProfileName, iniProfile.Launch.ProfileName))

        If Not IsNothing(iniProfile.Scanning.BlankPageSkip) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.BlankPageSkip), INIKeys.BlankPageSkip, CType(iniProfile.Scanning.BlankPageSkip, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.BWBrightness) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.BWBrightness), INIKeys.BWBrightness, CType(iniProfile.Scanning.BWBrightness, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.ColorMode) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.ColorMode), INIKeys.ColorMode, CType(iniProfile.Scanning.ColorMode, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.Compression) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.Compression), INIKeys.Compression, CType(iniProfile.Scanning.Compression, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.Deskew) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.Deskew), INIKeys.Deskew, CType(iniProfile.Scanning.Deskew, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.ContinueScan) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.ContinueScan), INIKeys.ContinueScan, CType(iniProfile.Scanning.ContinueScan, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.FaceUp) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.FaceUp), INIKeys.FaceUp, CType(iniProfile.Scanning.FaceUp, Integer).ToString))
        ' FileName and SaveFolder are free text and copied unchanged; an empty string is treated
        ' like a missing value, so the key is removed later.
        If Not String.IsNullOrEmpty(iniProfile.Scanning.FileName) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.FileName), INIKeys.FileName, iniProfile.Scanning.FileName))
        If Not IsNothing(iniProfile.Scanning.FileNameFormat) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.FileNameFormat), INIKeys.FileNameFormat, CType(iniProfile.Scanning.FileNameFormat, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.Format) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.Format), INIKeys.Format, CType(iniProfile.Scanning.Format, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.HighCompression) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.HighCompression), INIKeys.HighCompression, CType(iniProfile.Scanning.HighCompression, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.LinearScan) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.LinearScan), INIKeys.LinearScan, CType(iniProfile.Scanning.LinearScan, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.MultiFeedControl) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.MultiFeedControl), INIKeys.MultiFeedControl, CType(iniProfile.Scanning.MultiFeedControl, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.AutoComposite) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.AutoComposite), INIKeys.AutoComposite, CType(iniProfile.Scanning.AutoComposite, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.PaperSize) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.PaperSize), INIKeys.PaperSize, CType(iniProfile.Scanning.PaperSize, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.ReduceBleedThrough) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.ReduceBleedThrough), INIKeys.ReduceBleedThrough, CType(iniProfile.Scanning.ReduceBleedThrough, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.Rotation) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.Rotation), INIKeys.Rotation, CType(iniProfile.Scanning.Rotation, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.ScanMode) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.ScanMode), INIKeys.ScanMode, CType(iniProfile.Scanning.ScanMode, Integer).ToString))
        If Not String.IsNullOrEmpty(iniProfile.Scanning.SaveFolder) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.SaveFolder), INIKeys.SaveFolder, iniProfile.Scanning.SaveFolder))
        If Not IsNothing(iniProfile.Scanning.BookDivideType) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.BookDivideType), INIKeys.BookDivideType, CType(iniProfile.Scanning.BookDivideType, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.BookPreCorrection) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.BookPreCorrection), INIKeys.BookPreCorrection, CType(iniProfile.Scanning.BookPreCorrection, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.HighQualityImage) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.HighQualityImage), INIKeys.HighQualityImage, CType(iniProfile.Scanning.HighQualityImage, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.PaperType) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.PaperType), INIKeys.PaperType, CType(iniProfile.Scanning.PaperType, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.MultiPreCorrection) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.MultiPreCorrection), INIKeys.MultiPreCorrection, CType(iniProfile.Scanning.MultiPreCorrection, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.TextOnlyDocument) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.TextOnlyDocument), INIKeys.TextOnlyDocument, CType(iniProfile.Scanning.TextOnlyDocument, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.MultiCrop) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.MultiCrop), INIKeys.MultiCrop, CType(iniProfile.Scanning.MultiCrop, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.OcrPage) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.OcrPage), INIKeys.OcrPage, CType(iniProfile.Scanning.OcrPage, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.Searchable) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.Searchable), INIKeys.Searchable, CType(iniProfile.Scanning.Searchable, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.SearchableLang) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.SearchableLang), INIKeys.SearchableLang, CType(iniProfile.Scanning.SearchableLang, Integer).ToString))
        If Not IsNothing(iniProfile.Scanning.PDFA) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.PDFA), INIKeys.PDFA, CType(iniProfile.Scanning.PDFA, Integer).ToString))

        ' ScanningSide is always written: missing gives 1 when isDefaultDuplex is set and 0 otherwise,
        ' 0 gives 0, any other value gives 1, so a 2 is stored as 1.
        If IsNothing(iniProfile.Scanning.ScanningSide) Then
            newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.ScanningSide), INIKeys.ScanningSide, If(isDefaultDuplex, 1, 0).ToString))
        ElseIf iniProfile.Scanning.ScanningSide = 0 Then
            newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.ScanningSide), INIKeys.ScanningSide, 0.ToString))
        Else
            newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.ScanningSide), INIKeys.ScanningSide, 1.ToString))
        End If

        If Not IsNothing(iniProfile.Scanning.DocTypeDetection) Then newValues.Add(New EntryValues(INISections.SectionMembers(INIKeys.DocTypeDetection), INIKeys.DocTypeDetection, CType(iniProfile.Scanning.DocTypeDetection, Integer).ToString))

        ' Must run before the writes below because it sets every known key to empty; running it
        ' afterwards would wipe the new values. It opens its own ClsIni on the same path.
        CleanIniProfile(iniPath)

        ' Each key appears in the list at most once, so every write lands on a key just blanked
        ' above.
        newValues.ForEach(Sub(v As EntryValues)

                              _ini.WriteEntry_Base(v.Section, v.Inikey, v.IniValue)

                          End Sub)
        ' Runs last so that keys which were blanked and not rewritten are deleted instead of
        ' staying as empty entries. For example, when the profile's Label is empty, Label is set
        ' to "" by the cleaner, never rewritten, and removed here.
        CleanNotUseOptions()


    End Sub

    ''' <summary>
    ''' Deletes any key in the Scanning, Launch and Info sections whose value is empty or
    ''' whitespace. This includes keys that were already blank in the file before Generate ran. Keys
    ''' in other sections are left alone.
    ''' </summary>
    Public Sub CleanNotUseOptions()

        ' The loops below read each array as alternating entries: a key at an even index and its
        ' value at the next odd index.
        Dim scanningOptions() As String = _ini.ReadSection_Base(INISections.SCANNING)
        Dim launchOptions() As String = _ini.ReadSection_Base(INISections.LAUNCH)
        Dim infoOptions() As String = _ini.ReadSection_Base(INISections.INFO)

        ' Adding one slot keeps itemCout + 1 inside the array on the last pair. With 4 entries the
        ' array grows to 5, the loop visits 0, 2 and 4, and index 4 is the new Nothing slot, which
        ' the check below skips.
        Array.Resize(scanningOptions, scanningOptions.Count + 1)
        Array.Resize(launchOptions, launchOptions.Count + 1)
        Array.Resize(infoOptions, infoOptions.Count + 1)

        Dim oKey As String, oValue As String

        For itemCout As Integer = 0 To (scanningOptions.Count - 1) Step 2
            ' Skips Nothing slots, such as the padding slot added by the resize.
            If IsNothing(scanningOptions(itemCout)) Then Continue For
            oKey = scanningOptions(itemCout)
            oValue = scanningOptions(itemCout + 1)

            ' Empty, Nothing and whitespace-only values all lead to the key being deleted.
            If (String.IsNullOrEmpty(oValue) Or String.IsNullOrWhiteSpace(oValue)) Then

                _ini.DeleteKey_Base(INISections.SCANNING, oKey)

            End If

        Next

        ' Same pairing and deletion rule as the Scanning loop, applied to the Launch section.
        For itemCout As Integer = 0 To (launchOptions.Count - 1) Step 2
            If IsNothing(launchOptions(itemCout)) Then Continue For
            oKey = launchOptions(itemCout)
            oValue = launchOptions(itemCout + 1)

            If (String.IsNullOrEmpty(oValue) Or String.IsNullOrWhiteSpace(oValue)) Then

                _ini.DeleteKey_Base(INISections.LAUNCH, oKey)

            End If

        Next

        ' Same pairing and deletion rule again, applied to the Info section.
        For itemCout As Integer = 0 To (infoOptions.Count - 1) Step 2
            If IsNothing(infoOptions(itemCout)) Then Continue For
            oKey = infoOptions(itemCout)
            oValue = infoOptions(itemCout + 1)

            If (String.IsNullOrEmpty(oValue) Or String.IsNullOrWhiteSpace(oValue)) Then

                _ini.DeleteKey_Base(INISections.INFO, oKey)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Sets every key in INISections.SectionMembers to an empty string in that key's section, so no
    ''' known key keeps an earlier value. Generate relies on this to clear settings the new profile
    ''' omits. Called on its own, it leaves the keys present but empty.
    ''' </summary>
    Public Sub CleanIniProfile(ByVal iniPath As String)

        ' Uses a new ClsIni on iniPath rather than _ini, so it depends only on the path passed in.
        Dim _iniCleaner As New ClsIni(iniPath)

        ' SectionMembers maps each key name to its section name; walking its keys covers the same
        ' key set that Generate looks up.
        For Each key As String In INISections.SectionMembers.Keys

            _iniCleaner.WriteEntry_Base(INISections.SectionMembers(key), key, String.Empty)

        Next


    End Sub

End Class
