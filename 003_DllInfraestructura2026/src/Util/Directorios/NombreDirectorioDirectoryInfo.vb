' Wraps a single DirectoryInfo and raises NombreDirectorioChanged each time the wrapped path
' actually changes, so objects holding it can react. Apart from Dispose, the setter of
' ValorEntradaNombreDirectorioDI is the only place that changes the field. It compares full paths
' before deciding whether to store a new instance and raise the event. Validate passes the current
' directory to UnDirectoryInfoValidacionRule and keeps the outcome in ResultadoValidacion, which
' IsValid reads without validating again.
Imports Dll_Infraestructura2026.Util.Interfaces

Namespace Util.Directorios
    Public Class NombreDirectorioDirectoryInfo
        Implements IDisposable

#Region "Mecanismo de avisos Push"

        ''' <summary>
        ''' Raised when the directory name changes.
        ''' </summary>
        ''' <remarks></remarks>
        Public Event NombreDirectorioChanged As EventHandler(Of EventArgs)

        ''' <summary>
        ''' Notifies listeners that a property value has changed.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Sub OnNombreDirectorioChanged(sender As Object, e As EventArgs)
            ' This overload lets a caller or subclass forward the event with a different sender
            ' and arguments.
            RaiseEvent NombreDirectorioChanged(sender, e)
        End Sub

        ''' <summary>
        ''' Notifies listeners that a property value has changed.
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub OnNombreDirectorioChanged()
            RaiseEvent NombreDirectorioChanged(Me, New EventArgs())
        End Sub

#End Region

        ''' <summary>
        ''' The stored instance is always a DirectoryInfo built here from the caller's FullName,
        ''' never the caller's own object.
        ''' </summary>
        Private campoNombreDirectorioDI As System.IO.DirectoryInfo
        Property ValorEntradaNombreDirectorioDI As System.IO.DirectoryInfo
            Get
                If campoNombreDirectorioDI Is Nothing Then
                    Return Nothing
                Else
                    Return campoNombreDirectorioDI
                End If
            End Get
            Set(value As System.IO.DirectoryInfo)
                ' coment records whether the stored path changed; the event is raised once at the
                ' end, and only when it is True.
                Dim coment As Boolean = False

                If campoNombreDirectorioDI Is Nothing AndAlso value Is Nothing Then
                    coment = False
                End If

                ' Nothing to a path: store a new DirectoryInfo and report the change.
                If campoNombreDirectorioDI Is Nothing AndAlso value IsNot Nothing Then
                    campoNombreDirectorioDI = New System.IO.DirectoryInfo(value.FullName)

                    coment = True
                End If

                ' A path to Nothing: clear the field and report the change.
                If campoNombreDirectorioDI IsNot Nothing AndAlso value Is Nothing Then
                    coment = True

                    campoNombreDirectorioDI = Nothing
                End If

                If campoNombreDirectorioDI IsNot Nothing AndAlso value IsNot Nothing Then
                    ' Paths are compared case-insensitively with the current culture. Changing
                    ' C:\Temp to c:\temp keeps the old instance and raises no event, while C:\Temp
                    ' to C:\Other replaces it and raises one.
                    If String.Equals(campoNombreDirectorioDI.FullName, value.FullName, StringComparison.CurrentCultureIgnoreCase) = False Then

                        campoNombreDirectorioDI = New System.IO.DirectoryInfo(value.FullName)

                        coment = True
                    End If
                End If

                If coment = True Then
                    Me.OnNombreDirectorioChanged()
                End If
            End Set
        End Property

        Protected Sub New()
            ' This starting result reads as invalid with a "not executed" message, so IsValid is
            ' False until Validate runs.
            Me.ResultadoValidacion = New ValidationResult2026(False, "Proceso [Validate] no ejecutado")

            ' Como tenemos que declarar las propiedades DE TODOS LOS OBJETOS
            ' Pues las propiedades de este objeto cuelgan (o surgen) de los valores que se le pasan 
            ' en el constructor --> VALOR PRIMARIO ] Del que cuelgan los demás objetos

            Me.ValorEntradaNombreDirectorioDI = Nothing

        End Sub

        Public Sub New(paramNombreDirectorioDI As System.IO.DirectoryInfo)
            ' The event raised by this assignment has no listeners yet, since nobody can subscribe
            ' before construction returns.
            Me.New()

            Me.ValorEntradaNombreDirectorioDI = paramNombreDirectorioDI

        End Sub

        Public Shared Function CreateNew() As NombreDirectorioDirectoryInfo
            Dim rVal As New NombreDirectorioDirectoryInfo()

            Return rVal
        End Function

        Public Shared Function Create(paramNombreDirectorioDI As System.IO.DirectoryInfo) As NombreDirectorioDirectoryInfo

            ' Object-initializer form of the public constructor; it goes through the same setter.
            Dim rVal As New NombreDirectorioDirectoryInfo() With {
               .ValorEntradaNombreDirectorioDI = paramNombreDirectorioDI
            }

            Return rVal
        End Function

        Property ResultadoValidacion As ValidationResult2026

        Public Function Validate() As ValidationResult2026
            Using validationRule As UnDirectoryInfoValidacionRule = UnDirectoryInfoValidacionRule.CreateNew()
                ' Each call replaces the stored result with a new validation of the current
                ' directory. The setter never clears an older result, so callers must call
                ' Validate again after changing the path.
                Me.ResultadoValidacion = validationRule.Validate(Me.ValorEntradaNombreDirectorioDI, Globalization.CultureInfo.CurrentCulture)
            End Using

            Return Me.ResultadoValidacion
        End Function
        Public ReadOnly Property IsValid As Boolean
            Get
                If Me.ResultadoValidacion Is Nothing Then
                    Return False
                End If

                Return Me.ResultadoValidacion.IsValid
            End Get
        End Property

#Region "IDisposable Support"
        'Para detectar llamadas redundantes
        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Acts once, and only when called with True. It drops the stored DirectoryInfo without
        ''' raising NombreDirectorioChanged and leaves ResultadoValidacion as it was.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.campoDisposedValue = False Then
                If paramQuienMeLLama Then

                    Me.campoDisposedValue = True

                    If Me.campoNombreDirectorioDI IsNot Nothing Then
                        Me.campoNombreDirectorioDI = Nothing
                    End If

                Else
                End If
            End If
        End Sub

        ' Código agregado para implementar el patrón descartable correctamente.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza anterior
            ' en el método Dispose(disposing) que aparece arriba.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
