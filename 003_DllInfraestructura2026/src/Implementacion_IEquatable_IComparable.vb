''' <summary>
''' Declares no members. Friend keeps it visible only within this assembly.
''' </summary>
Friend Class Implementacion_IEquatable_IComparable

End Class
