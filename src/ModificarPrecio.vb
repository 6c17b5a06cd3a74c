''' <summary>
''' Empty class that declares no members, so instances carry no state.
''' </summary>
Public Class ModificarPrecio

End Class
