''' <summary>
''' Empty class that declares no members, so instances carry no state.
''' </summary>
Public Class ErrorReservas

End Class
