' Decides whether a text is an acceptable URL. It first tries System.Uri and, when that parse
' fails with a format error, falls back to a chain of hand-written checks that stop at the first
' rule that accepts or rejects. RealizarLaComprobación holds all the logic. IsValid reduces its
' ValidationResult2026 to a Boolean, and the instance method Validate converts an arbitrary object
' to a string before calling it. Accepted results may carry an "[Info]" note naming the rule that
' matched, while rejections carry a multi-line message ending in "/Eof".
Imports System.Globalization
Imports System.IO
Imports Dll_Infraestructura2026.Util.Net.ValidationRule
Imports Dll_Infraestructura2026.Util.Xaml.ValidationRule

Namespace Util.Net
''' <summary>
''' Comprobaciones que debe cumplir una URL (textBox), para considerarse "razonablemente válida"
''' </summary>
Public NotInheritable Class FormatoGeneralUrlValidationRule
    Implements IDisposable

    ''' <summary>
    ''' Nothing is initialised; an instance is only needed to call Validate, since the checks
    ''' themselves are shared.
    ''' </summary>
    Public Sub New()

    End Sub

    Private Shared Function RealizarLaComprobación(paramTexto As String) As ValidationResult2026

        ' ----------------------------
        ' ---- CONTROLES PERSONALIZADOS
        If String.IsNullOrWhiteSpace(paramTexto) Then
            ' Empty and whitespace-only strings also take this branch, so they get the same null
            ' message.
            Using stw As New StringWriter()
                stw.WriteLine("--------------")
                stw.WriteLine("Error [ArgumentNullException]")
                stw.WriteLine("Parámetro [paramTexto] con valor NULL")
                stw.WriteLine("/Eof")
                stw.Flush()
                Return New ValidationResult2026(False, stw.ToString)
            End Using
        End If

        ' ----------------------------
        Dim lResult As ValidationResult2026 = ValidationResult2026.ValidResult
        Dim lUri As Uri

        Try
            lUri = New Uri(paramTexto)
            Return New ValidationResult2026(True, Nothing)
        Catch ex As ArgumentNullException
            Using stw As New StringWriter()
                stw.WriteLine("--------------")
                stw.WriteLine("Error [ArgumentNullException]")
                stw.WriteLine(ex.Message)
                stw.WriteLine("/Eof")
                stw.Flush()
                Return New ValidationResult2026(False, stw.ToString)
            End Using
        Catch ex As UriFormatException
            ' No salgas por una excepción; se sigue con las comprobaciones siguientes
        Catch ex As Exception
            ' Any other exception is reported with the original text and the system message
            ' instead of being rethrown.
            Using stw As New StringWriter()
                stw.WriteLine("--------------")
                stw.WriteLine("Error [Exception]")
                stw.WriteLine("Este error no se cual puede ser ni por que")
                stw.WriteLine("Valor parámetro [{0}]", paramTexto)
                stw.WriteLine("Mensaje del sistema:")
                stw.WriteLine(ex.Message)
                stw.WriteLine("/Eof")
                stw.Flush()
                Return New ValidationResult2026(False, stw.ToString)
            End Using
        End Try

        ' --------------------------------------------
        ' Tiene que quedar claro que si no ha salido por una exception anteriormente, no es una URI bien formada

        ' --------------------------------------------
        Dim lIntElementosPuntos As Integer
        ' A single space anywhere rejects the text, e.g. "ejemplo .com".
        For Each lCaracter As Char In paramTexto
            If lCaracter = " "c Then
                Using stw As New StringWriter()
                    stw.WriteLine("--------------")
                    stw.WriteLine("Error [UriFormatException]")
                    stw.WriteLine("Los espacios no están permitidos en las System.Uri,s")
                    stw.WriteLine("Valor parámetro [{0}]", paramTexto)
                    stw.WriteLine("/Eof")
                    stw.Flush()
                    Return New ValidationResult2026(False, stw.ToString)
                End Using
            End If
        Next

        ' ----------------------------------
        'Control2
        lIntElementosPuntos = 0
        ' Counts every dot; at least one is required from here on, so "localhost" is rejected at
        ' the next check.
        For Each lCaracter As Char In paramTexto
            If lCaracter = "."c Then
                lIntElementosPuntos += 1
            End If
        Next

        If lIntElementosPuntos = 0 Then
            Using stw As New StringWriter()
                stw.WriteLine("--------------")
                stw.WriteLine("Error [UriFormatException]")
                stw.WriteLine("Una System.Uri, (por construcción) debe tener puntos (.) como separadores de sus partes")
                stw.WriteLine("Valor parámetro [{0}]", paramTexto)
                stw.WriteLine("/Eof")
                stw.Flush()
                Return New ValidationResult2026(False, stw.ToString)
            End Using
        End If


        ' Busco alguna dirección de correo electrónico.
        If paramTexto.Contains("@"c) Then
            If lIntElementosPuntos >= 1 Then
                Return New ValidationResult2026(True, "[Info] Dirección de correo electrónico")
            End If
        End If

        ' --------------------------------------------
        ' Busco alguna URI con WWW (aunque sea de color)
        If paramTexto.ToLower.StartsWith("www.") Then
            Return New ValidationResult2026(True, "[Info] Tiene el prefijo WWW")
        End If

        ' --------------------------------------------
        ' Busco alguna URI con FTP (aunque sea de color)
        If paramTexto.ToLower.StartsWith("ftp.") Then
            Return New ValidationResult2026(True, "[Info] Tiene el prefijo FTP")
        End If

        ' --------------------------------------------
        If lIntElementosPuntos >= 1 Then

            ' -------------------------------------------------------------
            ' Busco el [NombreDeDominioDeNivelSuperior] y compruebo si es correcto
            Dim lCaracter As Char() = {"."c}
            ' LastIndexOfAny gives the position of the final dot, so only the last label is tested
            ' as the top-level domain.
            Dim lIntElementosPunto As Integer = paramTexto.LastIndexOfAny(lCaracter)
            If lIntElementosPunto = -1 Then
                Return New ValidationResult2026(False, "[Info] se supone que hay un punto y no lo he localizado")
            End If

            ' The slice keeps the dot: for "ejemplo.com" the index is 7 and the remaining length
            ' 11 - 7 = 4, giving ".com"; a trailing dot as in "ejemplo." gives just ".".
            Dim lIntTamañoResto As Integer = paramTexto.Length - lIntElementosPunto
            Dim lTmpCadNombreDeDominioDeNivelSuperior As String = paramTexto.Substring(lIntElementosPunto, lIntTamañoResto)

            ' Only an accepting answer ends the method here; a rejected suffix falls through to
            ' the generic failure below.
            Dim lBoolResultado As Boolean = NombreDeDominioDeNivelSuperiorValidationRule.IsValid(lTmpCadNombreDeDominioDeNivelSuperior)
            If lBoolResultado Then
                Return New ValidationResult2026(True, "[Info] Tiene el Nombre de dominio de nivel superior valido")
            End If


        End If

        ' Reached when no earlier rule accepted or rejected the text, for instance when the suffix
        ' check fails.
        Using StwException As New StringWriter()
            StwException.WriteLine("--------------")
            StwException.WriteLine("[Info]")
            StwException.WriteLine("la cadena no cumple con ningún requisito, simplemente no es una System.Uri")
            StwException.WriteLine("Valor parámetro [{0}]", paramTexto)
            StwException.WriteLine("/Eof")
            StwException.Flush()
            Return New ValidationResult2026(False, StwException.ToString)
        End Using

    End Function

    ''' <summary>
    ''' Collapses the result to its IsValid flag; any exception from the check becomes False instead
    ''' of propagating.
    ''' </summary>
    Public Shared Function IsValid(paramTexto As String) As Boolean
        Dim lout As Boolean
        Try
            lout = RealizarLaComprobación(paramTexto).IsValid
        Catch ex As Exception
            lout = False
            ' No hagas nada, si IsTrue, ya ha informado suficiente, y el solo
            ' ha sabido dar una respuesta. Sea cual sea, la que haya dado
        End Try
        Return lout
    End Function

    Public Function Validate(value As Object,
                             cultureInfo As CultureInfo) As ValidationResult2026
        Dim lResult As ValidationResult2026

        ' Nothing is rejected before conversion; an empty converted string is later rejected by
        ' the whitespace rule in RealizarLaComprobación.
        If value Is Nothing Then
            Return New ValidationResult2026(False, "Problema - Parámetro 'Value' con valor Nothing")
        End If

        Dim lTmpCadenaEntrada As String = String.Empty
        Try
            ' Convert.ToString lets non-string values such as numbers be validated by their text
            ' form.
            lTmpCadenaEntrada = Convert.ToString(value)
            lResult = RealizarLaComprobación(lTmpCadenaEntrada)

            Return lResult
        Catch ex As Exception
            ' The writer uses the caller's culture; lTmpCadenaEntrada still holds the converted
            ' text, or an empty string if conversion itself failed.
            Using stw As New StringWriter(cultureInfo)
                stw.WriteLine("El Nombre de Dominio de NivelSuperior, no tiene un formato correcto")
                stw.WriteLine(ex.Message)
                stw.WriteLine("Cadena recibida: [{0}] ", lTmpCadenaEntrada)
                stw.Flush()
                Return New ValidationResult2026(False, stw.ToString)
            End Using
        End Try

    End Function

#Region "IDisposable"
    ''' <summary>
    ''' Only a flag: Dispose holds no resources to release, and the shared methods stay usable
    ''' afterwards.
    ''' </summary>
    Private _disposedValue As Boolean
    Public Overloads ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ' IDisposable
    Protected Sub Dispose(quienMeLLama As Boolean)
        ' The flag makes repeated Dispose calls harmless.
        If _disposedValue = False Then
            _disposedValue = True
            If quienMeLLama Then
            End If
        End If
    End Sub

    ' IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(disposing As Boolean) arriba.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
