''' <summary>
''' Internal command contract in which CanExecute gates Execute; results are read from
''' ResultadoValidacion and ValorSalidaString instead of being returned by Execute.
''' </summary>
Friend Interface IClaseBaseCQS

    ReadOnly Property ResultadoValidacion As System.Windows.Controls.ValidationResult
    ReadOnly Property ValorSalidaString As String

    Event CanExecuteChanged As EventHandler

    Function CanExecute() As Boolean
    Sub Execute()

    ReadOnly Property IsDisposed As Boolean
    Sub Dispose()

End Interface
