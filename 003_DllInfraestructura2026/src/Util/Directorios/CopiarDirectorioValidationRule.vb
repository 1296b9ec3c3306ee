' Checks whether a CopiarDirectorioCQS request describes a copy that can go ahead, and returns a
' ValidationResult2026 that it also keeps in ResultadoValidacion. Validate first rejects input
' that is missing or cannot be cast. It then runs UnDirectoryInfoValidacionRule on the source and
' the destination, followed by three disk and name rules. Every failure text is collected in a
' list instead of stopping at the first one. Only at the end does that list become one invalid
' result headed "PROBLEMAS:", or a valid result when it is empty.
Imports System.IO
Imports Dll_Infraestructura2026.Util.Interfaces

Namespace Util.Directorios

    Public Class CopiarDirectorioValidationRule
        Implements IDisposable

        ''' <summary>
        ''' Holds the result of the latest Validate call; it starts as Nothing and Dispose sets it
        ''' back to Nothing.
        ''' </summary>
        Property ResultadoValidacion As ValidationResult2026 = Nothing

        Public ReadOnly Property IsValid As Boolean
            Get
                ' No result yet means not valid, so IsValid stays False until Validate has run at
                ' least once.
                If ResultadoValidacion Is Nothing Then
                    Return False
                Else
                    Return ResultadoValidacion.IsValid
                End If
            End Get
        End Property

        ''' <summary>
        ''' The constructor is protected, so outside code gets instances through CreateNew or a
        ''' subclass.
        ''' </summary>
        Protected Sub New()

        End Sub

        Public Shared Function CreateNew() As CopiarDirectorioValidationRule
            Dim rVal As New CopiarDirectorioValidationRule()

            Return rVal
        End Function

        ''' <summary>
        ''' Each call rebuilds the result from scratch, so an earlier outcome never carries into the
        ''' next one.
        ''' </summary>
        Public Function Validate(paramValue As Object, paramCultureInfo As Globalization.CultureInfo) As ValidationResult2026
            ResultadoValidacion = New ValidationResult2026(True, "Los datos son correctos")

            ' A null culture falls back to the current culture, which is used for the early-exit
            ' and summary message writers.
            If paramCultureInfo Is Nothing Then
                paramCultureInfo = Globalization.CultureInfo.CurrentCulture
            End If

            ' A null input stops validation at once with a single invalid result, and none of the
            ' directory rules run.
            If paramValue Is Nothing Then
                Using objetoRetorno As New StringWriter(paramCultureInfo)
                    objetoRetorno.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [HacerUnaCopiaSeguridadDeUnDirectorioCQS]")
                    objetoRetorno.WriteLine("y en realidad contiene un valor [Nothing] ")
                    objetoRetorno.Flush()

                    ResultadoValidacion = New ValidationResult2026(False, objetoRetorno.ToString())
                End Using

                Return ResultadoValidacion
            End If

            Dim campoEntrada As CopiarDirectorioCQS

            Try
                ' CType only succeeds for a CopiarDirectorioCQS or a derived type; any other
                ' object throws, and the exception message is reported instead of propagating.
                campoEntrada = CType(paramValue, CopiarDirectorioCQS)
            Catch ex As Exception
                Using objetoRetorno As New StringWriter(paramCultureInfo)
                    objetoRetorno.WriteLine("Problemas de conversión")
                    objetoRetorno.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [HacerUnaCopiaSeguridadDeUnDirectorioCQS]")
                    objetoRetorno.WriteLine("Problema: {0}", ex.Message)
                    objetoRetorno.Flush()

                    ResultadoValidacion = New ValidationResult2026(False, objetoRetorno.ToString())
                End Using

                Return ResultadoValidacion
            End Try

            ' Each failed rule adds one text block here; later rules still run, so one call can
            ' report several problems.
            Dim listaderrores As New List(Of String)

            '---------
            ' Validación de los directorios (Está bien construido)
            Using UnDirectoryValidationRule As UnDirectoryInfoValidacionRule = UnDirectoryInfoValidacionRule.CreateNew()
                ' The sub-rule's result overwrites ResultadoValidacion only for a moment. Just its
                ' error text is kept, and both final branches below replace it, so this value is
                ' never what the method returns. The label tells the source apart from the copy in
                ' the sub-rule's message.
                ResultadoValidacion = UnDirectoryValidationRule.ValidateUnDirectoryInfo(campoEntrada.ValorEntradaDirectorioOriginalDI, "Ruta Original")

                If ResultadoValidacion.IsValid = False Then
                    listaderrores.Add(ResultadoValidacion.ErrorContent.ToString())
                End If
            End Using

            ' Same check for the destination, using a separate rule instance for each directory.
            Using UnDirectoryValidationRule As UnDirectoryInfoValidacionRule = UnDirectoryInfoValidacionRule.CreateNew()
                ResultadoValidacion = UnDirectoryValidationRule.ValidateUnDirectoryInfo(campoEntrada.ValorEntradaDirectorioDestinoDI, "Ruta Copia")

                If ResultadoValidacion.IsValid = False Then
                    listaderrores.Add(ResultadoValidacion.ErrorContent.ToString())
                End If
            End Using

            ' [] El directorio original tiene que existir en el disco
            ' Si no existe, no tiene sentido hacer una copia (de seguridad)
            If campoEntrada.ValorEntradaDirectorioOriginalDI IsNot Nothing AndAlso campoEntrada.ValorEntradaDirectorioOriginalDI.Exists = False Then

                ' Rule [21]: a missing source makes the copy pointless. The check is skipped when
                ' the source is Nothing, leaving that case to the sub-rule above. Exists gives the
                ' state the DirectoryInfo cached when first read, which may be older than this
                ' call.
                Using objetoRetorno As New StringWriter()
                    objetoRetorno.WriteLine("")
                    objetoRetorno.WriteLine("[21] Problema: El Directorio original")
                    objetoRetorno.WriteLine("Original: [{0}]", campoEntrada.ValorEntradaDirectorioOriginalDI.FullName)
                    objetoRetorno.WriteLine("Regla de negocio: Tiene que existir en el disco")
                    objetoRetorno.WriteLine("/Eof")
                    objetoRetorno.Flush()

                    listaderrores.Add(objetoRetorno.ToString())
                End Using
            End If

            '============================
            ' Si el directorio de Copia (o de seguridad) ya existe, sobre escribimos el contenido?
            ' No se sobreescribe el contenido

            ' [] El directorio de la Copia (de seguridad) de un directorio determinador
            ' no puede existir ya en el disco.
            ' Por lo tanto, si ya existe, entonces tengo que parar el proceso
            If campoEntrada.ValorEntradaDirectorioDestinoDI IsNot Nothing AndAlso campoEntrada.ValorEntradaDirectorioDestinoDI.Exists = True Then

                ' Rule [22]: the copy must not overwrite anything, so a destination that already
                ' exists is an error rather than a merge.
                Using objetoRetorno As New StringWriter()
                    objetoRetorno.WriteLine("")
                    objetoRetorno.WriteLine("[22] Problema: El Directorio de la Copia (de seguridad)")
                    objetoRetorno.WriteLine("Copia...: [{0}]", campoEntrada.ValorEntradaDirectorioDestinoDI.FullName)
                    objetoRetorno.WriteLine("YA EXISTE en el disco.")
                    objetoRetorno.WriteLine("(No se sobre escribe ningún valor)")
                    objetoRetorno.WriteLine("/Eof")
                    objetoRetorno.Flush()

                    listaderrores.Add(objetoRetorno.ToString())
                End Using
            End If

            '--------
            If campoEntrada.ValorEntradaDirectorioOriginalDI IsNot Nothing AndAlso campoEntrada.ValorEntradaDirectorioDestinoDI IsNot Nothing AndAlso (UtilDirectorios.Equals(campoEntrada.ValorEntradaDirectorioOriginalDI, campoEntrada.ValorEntradaDirectorioDestinoDI)) Then
                ' Rule [23]: a source and destination that UtilDirectorios.Equals judges equal are
                ' rejected. Both must be non-null for the comparison to run.
                Using objetoRetorno As New StringWriter()
                    objetoRetorno.WriteLine("")
                    objetoRetorno.WriteLine("[23] Problema: Directorios con el mismo nombre")
                    objetoRetorno.WriteLine("Original: [{0}]", campoEntrada.ValorEntradaDirectorioOriginalDI.FullName)
                    objetoRetorno.WriteLine("Copia...: [{0}]", campoEntrada.ValorEntradaDirectorioDestinoDI.FullName)
                    objetoRetorno.WriteLine("El Directorio original y el directorio destino de la Copia (de seguridad) tienen el mismo nombre.")
                    objetoRetorno.WriteLine("(No se sobre escribe ningún valor)")
                    objetoRetorno.WriteLine("/Eof")
                    objetoRetorno.Flush()

                    listaderrores.Add(objetoRetorno.ToString())
                End Using
            End If

            ' An empty list produces a fresh valid result, replacing whatever the directory
            ' sub-rules last stored.
            If listaderrores.Count = 0 Then
                ResultadoValidacion = New ValidationResult2026(True, "Los datos son correctos")
            End If

            If listaderrores.Count > 0 Then
                ' The collected blocks are joined under a "PROBLEMAS:" header. For example, a
                ' missing source plus an existing destination gives that header followed by the
                ' [21] and [22] blocks, each ending in /Eof.
                Using objetoRetorno As New StringWriter(paramCultureInfo)
                    objetoRetorno.WriteLine("PROBLEMAS:")

                    For Each itemString As String In listaderrores
                        objetoRetorno.WriteLine(itemString)
                    Next

                    objetoRetorno.Flush()

                    ResultadoValidacion = New ValidationResult2026(False, objetoRetorno.ToString())
                End Using
            End If

            Return ResultadoValidacion
        End Function

#Region "IDisposable Support"
        ' Para detectar llamadas redundantes
        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Acts once, and only when called with True, marking the instance disposed and dropping
        ''' the stored result so IsValid then reads False.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.campoDisposedValue = False Then
                If paramQuienMeLLama Then
                    Me.campoDisposedValue = True

                    If Me.ResultadoValidacion IsNot Nothing Then
                        Me.ResultadoValidacion = Nothing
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
