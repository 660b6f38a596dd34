''' <summary>
''' ScanSnapExtension is the registration program (part 022, ScanSnapInterfaceRegisterExe) embedded
''' in this library; it writes an application's key under the manager's ScanSnap Extension key.
''' </summary>
Friend Class Resources

    Friend Shared ReadOnly Property ScanSnapExtension As Byte()
        Get
            Using program = GetType(Resources).Assembly.GetManifestResourceStream("ScanSnapExtension.exe"), copy As New IO.MemoryStream
                program.CopyTo(copy)
                Return copy.ToArray()
            End Using
        End Get
    End Property

End Class
