' Decides whether an object holding a text path names a directory that exists on disk, and returns
' a ValidationResult2026 with either a success text or the problem found. Validate first answers
' null or non-convertible input immediately. It then runs a chain of checks: null, blank,
' DirectoryInfo construction and existence. Each step runs only if the previous one passed, so at
' most one problem is recorded for a given value. The flag that gates the chain also becomes the
' IsValid value of the result.
Imports System.Runtime.CompilerServices
Imports Dll_Infraestructura2026.Util.Interfaces
Imports System.Globalization
Imports System.IO

Namespace Util.Directorios.ValidationRule
    Public Class StringConvertToDirectoryInfoValidationRule
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult2026
            ' A null culture falls back to the current culture, which is used for every message
            ' writer in this method.
            If paramCultureInfo Is Nothing Then
                paramCultureInfo = Globalization.CultureInfo.CurrentCulture
            End If

            ' Nothing is rejected here with its own message, and the chain below never runs.
            If paramValue Is Nothing Then
                Using objetoRetorno As New StringWriter(paramCultureInfo)
                    objetoRetorno.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [System.string]")
                    objetoRetorno.WriteLine("y en realidad contiene un valor [Nothing] ")
                    objetoRetorno.Flush()

                    Return New ValidationResult2026(False, objetoRetorno.ToString())
                End Using
            End If

            Dim campoEntrada As String

            Try
                ' CStr converts strings and convertible values. The number 5 becomes "5" and is
                ' then checked as a path relative to the current directory, while an object such
                ' as a DirectoryInfo throws and is reported here.
                campoEntrada = CStr(paramValue)
            Catch ex As Exception
                Using objetoRetorno As New StringWriter(paramCultureInfo)
                    objetoRetorno.WriteLine("Problemas de conversión")
                    objetoRetorno.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [System.string]")
                    objetoRetorno.WriteLine("Problema: {0}", ex.Message)
                    objetoRetorno.Flush()

                    Return New ValidationResult2026(False, objetoRetorno.ToString())
                End Using
            End Try

            Dim listaDeProblemas As New List(Of String)
            Dim continuamosConElAnalisis As Boolean

            continuamosConElAnalisis = True
            If campoEntrada Is Nothing Then
                listaDeProblemas.Add("La cadena que contiene un Nombre de directorio completo, tiene un valor NULL.")
                continuamosConElAnalisis = False
            End If

            If continuamosConElAnalisis Then
                ' Empty or all-whitespace text stops the chain; for example "   " yields only the
                ' EMPTY/WhiteSpace message.
                If String.IsNullOrWhiteSpace(campoEntrada) Then
                    listaDeProblemas.Add("La cadena que contiene un Nombre de directorio completo, Tiene un valor EMPTY o  WhiteSpace.")
                    continuamosConElAnalisis = False
                End If
            End If

            Dim campoDirectoryAValidar As System.IO.DirectoryInfo = Nothing

            If continuamosConElAnalisis Then
                Try
                    ' Constructing the DirectoryInfo can throw for a malformed path. Refresh loads
                    ' the disk state now so that Exists below reflects the current moment.
                    campoDirectoryAValidar = New System.IO.DirectoryInfo(campoEntrada)
                    campoDirectoryAValidar.Refresh()
                Catch ex As Exception
                    listaDeProblemas.Add("La cadena que contiene un Nombre de directorio completo, no ha podido ser convertida en un objeto FileInfo.")
                    continuamosConElAnalisis = False
                End Try
            End If

            If continuamosConElAnalisis Then
                ' Exists is False for a path that names a file, so a file path fails here as well
                ' as a missing one.
                If campoDirectoryAValidar.Exists = False Then
                    ' Problema: El Directorio no existe.
                    listaDeProblemas.Add($"El directorio No existe en el disco. [{campoDirectoryAValidar.FullName}]")
                    continuamosConElAnalisis = False
                End If
            End If

            '-----------------
            ' Acaba el problema
            Dim ResultadoTextoValidacion As String
            ' The flag is True only when every step passed. A valid result then carries the
            ' resolved FullName, and an invalid one carries the collected problem lines.
            If continuamosConElAnalisis = False Then
                If listaDeProblemas.Count > 0 Then
                    Using textoDeRetorno As New StringWriter(paramCultureInfo)
                        For Each item As String In listaDeProblemas
                            textoDeRetorno.WriteLine(item)
                        Next
                        textoDeRetorno.Flush()

                        ResultadoTextoValidacion = textoDeRetorno.ToString()
                    End Using
                Else
                    ResultadoTextoValidacion = "Hay un error, pero no hay un texto asociado - es un problema de programación"
                End If
            Else
                ResultadoTextoValidacion = $"La cadena con el directorio completo es CORRECTA. [{campoDirectoryAValidar.FullName}]."
            End If

            ' The flag becomes the result's validity, so a caller reading IsValid sees exactly
            ' whether the chain completed.
            Dim resval As New ValidationResult2026(continuamosConElAnalisis, ResultadoTextoValidacion)
            Return resval

        End Function


#Region "IDisposable Support"
        'Para detectar llamadas redundantes
        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Only the disposed flag changes, because the instance holds nothing else to release.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.campoDisposedValue = False Then
                If paramQuienMeLLama Then

                    Me.campoDisposedValue = True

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
