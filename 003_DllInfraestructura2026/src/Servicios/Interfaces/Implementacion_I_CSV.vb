Imports Dll_Infraestructura2026.VarioUtil

Namespace Servicios.Interfaces
''' <summary>
''' Declares no members, so an instance has no state or behaviour.
''' </summary>
Public Class Implementacion_I_CSV

End Class
End Namespace
