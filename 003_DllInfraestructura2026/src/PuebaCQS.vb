''' <summary>
''' The work function returns Nothing, so a successful Execute sets ValorSalidaString to Nothing.
''' </summary>
Public Class PuebaCQS
    Inherits ClaseBaseCQS

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Uses the protected constructor, so the input stays empty and Execute on this instance fails
    ''' validation and shows the error box.
    ''' </summary>
    Public Shared Function CreateNew() As PuebaCQS
        Return New PuebaCQS()
    End Function

    Public Sub New(paramValorEntrada As String)
        MyBase.New(paramValorEntrada)
    End Sub

    Public Overrides Function FuncionQueHaceElTrabajo() As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Calls the base only on the first disposing call; the base does the clearing.
    ''' </summary>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        If Me.IsDisposed = False Then
            If paramQuienMeLLama = True Then
                ' Las clases no selladas deberían, habitualmente, tener el siguiente sistema con el patrón IDisposable.
                ' Y deben llamar de forma explícita a la base: Base.Dispose(paramQuienMeLLama)
                MyBase.Dispose(True)
            End If
        End If
    End Sub

End Class
