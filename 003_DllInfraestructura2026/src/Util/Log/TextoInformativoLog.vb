Imports System.IO

Namespace Util.Log

    ''' <summary>
    ''' Textos informativos comunes a los LOG y a los resultados de validación
    ''' </summary>
    Public NotInheritable Class TextoInformativoLog

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Compone el texto del ErrorContent de un ValidationResult2026 con la forma
        ''' " ** {proceso} {IsValid,-5} | {error} | {nombre} | {descripción} ".
        ''' Las partes Null, Empty o WhiteSpace se omiten junto con su separador.
        ''' </summary>
        Public Shared Function ComponerMensajeParaErrorContent(paramIsValid As Boolean,
                                                               Optional paramIdentificacionDelProceso As String = Nothing,
                                                               Optional paramNombreOriginalFicheroDirectorio As String = Nothing,
                                                               Optional paramNombreDelError As String = Nothing,
                                                               Optional paramTextoConLaDescripcionDelProblema As String = Nothing) As String
            Using sr As New StringWriter()
                sr.Write(" **")
                If Not String.IsNullOrWhiteSpace(paramIdentificacionDelProceso) Then
                    sr.Write(" {0}", paramIdentificacionDelProceso)
                End If
                sr.Write(" {0,-5} |", Convert.ToString(paramIsValid))
                If Not String.IsNullOrWhiteSpace(paramNombreDelError) Then
                    sr.Write(" {0} |", paramNombreDelError)
                End If
                If Not String.IsNullOrWhiteSpace(paramNombreOriginalFicheroDirectorio) Then
                    sr.Write(" {0} |", paramNombreOriginalFicheroDirectorio)
                End If
                If Not String.IsNullOrWhiteSpace(paramTextoConLaDescripcionDelProblema) Then
                    sr.Write(" {0} ", paramTextoConLaDescripcionDelProblema)
                End If
                sr.Write(" ")
                sr.Flush()
                Return sr.ToString()
            End Using
        End Function

    End Class
End Namespace
