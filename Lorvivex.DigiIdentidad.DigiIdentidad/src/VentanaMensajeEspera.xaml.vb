' Window class declared with no code-behind members of its own.
Imports System.Windows
Public Class VentanaMensajeEspera

End Class
