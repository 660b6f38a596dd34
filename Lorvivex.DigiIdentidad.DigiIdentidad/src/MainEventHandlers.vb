' Delegates of the window's shared events (Main.xaml.vb). Main.RotacionPerfilesLicencia raises them with no arguments and
' handles them with parameterless subs.
Public Delegate Sub ListaPerfilesActualizadaEventHandler()
Public Delegate Sub NoEjecutarPasaporteEventHandler()
Public Delegate Sub EjecutarPasaporteEventHandler()
Public Delegate Sub PerfilColoresCargadoEventHandler()
