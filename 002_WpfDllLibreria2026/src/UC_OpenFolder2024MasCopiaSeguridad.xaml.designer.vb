Option Strict On
Option Explicit On
Option Infer Off

Partial Public Class UC_OpenFolder2024MasCopiaSeguridad
End Class
