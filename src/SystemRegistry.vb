''' <summary>
''' Declares a class with no members, holding no state or behaviour.
''' </summary>
Public Class SystemRegistry

End Class
