Namespace Util.Command

    ''' <summary>
    ''' Carries the outcome of one command execution: the parameter it ran with and the exception it
    ''' raised, or Nothing when it succeeded. Both are fixed at construction and cleared again by
    ''' Dispose.
    ''' </summary>
    Public Class DelegateCommandEjecutadoEventArgs
        Inherits EventArgs
        Implements IDisposable

        Private campoExcepcion As System.Exception = Nothing
        Private campoParameter As Object = Nothing

        ''' <summary>
        ''' Exposes the stored System.Exception typed as Object, so callers must cast it to read
        ''' exception members.
        ''' </summary>
        Public ReadOnly Property Exception As Object
            Get
                Return Me.campoExcepcion
            End Get
        End Property

        ''' <summary>
        ''' El valor parámetro pasado en el DelegateCommand
        ''' </summary>
        Public ReadOnly Property Parameter As Object
            Get
                Return Me.campoParameter
            End Get
        End Property

        ''' <summary>
        ''' True exactly when no exception was passed to the constructor. It is also true after
        ''' Dispose, which clears the stored exception.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                If Me.campoExcepcion Is Nothing Then
                    Return True
                End If
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New(ByVal parameter As Object, ByVal ex As System.Exception)
            MyBase.New()
            Me.campoExcepcion = ex
            Me.campoParameter = parameter
        End Sub


#Region "Dispose y Finalize"


        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Dispose
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' The disposed flag is only set on the explicit path, so a call with paramQuienMeLLama
            ' False leaves the instance undisposed and both values in place.
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    Me.campoDisposedValue = True
                    If Me.campoExcepcion IsNot Nothing Then
                        Me.campoExcepcion = Nothing
                    End If
                    If Me.campoParameter IsNot Nothing Then
                        Me.campoParameter = Nothing
                    End If
                    MyBase.Finalize()
                Else
                End If
            End If
        End Sub

        ''' <summary>
        ''' Clears both values, so afterwards Exception and Parameter return Nothing and IsDisposed
        ''' is True.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            Me.Dispose(True)
            System.GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
