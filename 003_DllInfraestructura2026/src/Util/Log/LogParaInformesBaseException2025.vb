' Defines the exception raised when writing to the in-memory 2025 report log fails, and builds its
' message from the state of the LogParaInformesBase2025 involved. Both public constructors pass
' their arguments through the shared ComponerMensajeERROR. That function writes a report in dashed
' sections: a header with the local time, a description of the log object's writers, header text
' and counters, then the failing function's name, the caller's message, and the inner exception's
' type and message. The exception given is also attached as InnerException.
Imports System.IO
Imports System.Globalization
Imports System.Reflection


Namespace Util.Log

    <System.Serializable()> Public Class LogParaInformesBaseException2025
        Inherits System.Exception

        ''' <summary>
        ''' Every argument may be Nothing or blank, and each such case writes a fixed fallback line
        ''' instead, so the report keeps the same sections. For example, a Nothing log object yields
        ''' the single null line in the state section and skips every inspection of its members.
        ''' </summary>
        Private Shared Function ComponerMensajeERROR(ByVal ObjetoInformeLogBase2025 As LogParaInformesBase2025, ByVal paramFuncionDondeOcurreElError As String, ByVal paramMessageDeError As String, ByVal paramExcepcion As System.Exception) As String

            Using MiStringWriter As New StringWriter(CultureInfo.CurrentCulture)
                MiStringWriter.WriteLine("----")
                ' GetCurrentMethod runs inside this shared function, so DeclaringType is always
                ' this exception class, not the log class that failed.
                MiStringWriter.WriteLine("Error [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ' The label is left-aligned in a 16-character field, and the time uses the current
                ' culture's full date and time pattern.
                MiStringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                MiStringWriter.WriteLine("Se ha producido un error al realizarse una de escritura en un log (2025) en memoria")
                MiStringWriter.WriteLine("----")

                'Valores de trabajo de la clase
                MiStringWriter.WriteLine("Valores de trabajo de la clase")

                If ObjetoInformeLogBase2025 Is Nothing Then
                    MiStringWriter.WriteLine("El ObjetoInformeLogBase2025 que hace la atrea de escribir un texto en un log en memoria tiene un valor NULL")
                Else

                    'Valores de trabajo de la clase
                    MiStringWriter.WriteLine("Objeto StringWriter estandard en el que escribimos el texto para devolver el informe")
                    If ObjetoInformeLogBase2025.WriterSW Is Nothing Then
                        MiStringWriter.WriteLine("WriterSW tiene un valor NULL")
                    Else
                        MiStringWriter.WriteLine("WriterSW esta definido")
                    End If

                    'BASE
                    MiStringWriter.WriteLine("Objeto [TextWriter.SynchronizedWriter] para escribir un texto en ambientes multihilo")
                    If ObjetoInformeLogBase2025.SafeWriter Is Nothing Then
                        MiStringWriter.WriteLine("SafeWriter tiene un valor NULL")
                    Else
                        MiStringWriter.WriteLine("SafeWriter esta definido")
                        ' The character count line appears only when the text from SafeWriter's
                        ' ToString is non-empty.
                        If ObjetoInformeLogBase2025.SafeWriter.ToString.Length > 0 Then
                            MiStringWriter.WriteLine("SafeWriter tiene [{0}] caracteres", ObjetoInformeLogBase2025.SafeWriter.ToString.Length)
                        End If

                    End If


                    ' MustOverride
                    MiStringWriter.WriteLine(" [MustOverride] El texto que esta en el encabezado del informe y explica brevemente que contiene el informe")
                    ' Header text that is blank or only whitespace counts as missing; otherwise
                    ' its length is reported.
                    If String.IsNullOrWhiteSpace(ObjetoInformeLogBase2025.TextoEncabezadoDelInfome) Then
                        MiStringWriter.WriteLine("El texto del encabezado tiene un valor NULL, esta vacío, o son espacios en blanco")
                    Else
                        If ObjetoInformeLogBase2025.TextoEncabezadoDelInfome.Length > 0 Then
                            MiStringWriter.WriteLine("El texto del encabezado tiene [{0}] caracteres", ObjetoInformeLogBase2025.TextoEncabezadoDelInfome.Length)
                        End If
                    End If


                    ' Contadores 
                    MiStringWriter.WriteLine(" Diccionario para acumular los contadores de aceptados, rechazados, erróneos, etc")
                    If ObjetoInformeLogBase2025.Contadores Is Nothing Then
                        MiStringWriter.WriteLine("el objeto Contadores tiene un valor NULL")
                    Else
                        MiStringWriter.WriteLine("el objeto Contadores esta definido")
                    End If
                End If

                MiStringWriter.WriteLine("----")

                'Función donde se produce el error
                If Not String.IsNullOrWhiteSpace(paramFuncionDondeOcurreElError) Then
                    MiStringWriter.WriteLine("Función donde se produce el error: [{0}] ", paramFuncionDondeOcurreElError)
                Else
                    MiStringWriter.WriteLine("No esta definida la situación del error")
                End If

                'Mensaje texto del error
                If Not String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    MiStringWriter.WriteLine("Mensaje de error:")
                    MiStringWriter.WriteLine(paramMessageDeError)
                Else
                    MiStringWriter.WriteLine("Sin mensaje de error del usuario")
                End If

                MiStringWriter.WriteLine("----")

                ' The exception's type and Message are written here, and the constructors also
                ' pass the same exception on as InnerException.
                If paramExcepcion IsNot Nothing Then
                    MiStringWriter.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType Is Nothing Then
                        MiStringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        MiStringWriter.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If
                    MiStringWriter.WriteLine("Message del sistema:")
                    MiStringWriter.WriteLine("{0}", paramExcepcion.Message)
                Else
                    MiStringWriter.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If
                MiStringWriter.WriteLine("/ Eof")

                MiStringWriter.Flush()
                ' The text is taken before the Using block disposes the writer.
                Return MiStringWriter.ToString
            End Using


        End Function


        ''' <summary>
        ''' Fixed message with no inner exception, usable only by derived classes.
        ''' </summary>
        Protected Sub New()
            MyBase.New("Se ha producido un error al realizarse una operación de escritura en memoria del LOG 2025")
        End Sub

        Public Sub New(ByVal ObjetoInformeLogBase2025 As LogParaInformesBase2025, ByVal paramFuncionDondeOcurreElError As String, ByVal paramMessageDeError As String, ByVal paramExcepcion As System.Exception)
            ' The composed report becomes Message, and paramExcepcion, which may be Nothing,
            ' becomes InnerException.
            MyBase.New(ComponerMensajeERROR(ObjetoInformeLogBase2025, paramFuncionDondeOcurreElError, paramMessageDeError, paramExcepcion), paramExcepcion)
        End Sub

        Public Sub New(paramInnerException As System.Exception)
            ' paramInnerException must not be Nothing, because its Message is read while the base
            ' arguments are built. Given an exception whose Message is "x", the report shows the
            ' null-log line and the undefined-location line, then "x" as the user message, then
            ' the exception's type and "x" again as the system message.
            MyBase.New(ComponerMensajeERROR(Nothing, Nothing, paramInnerException.Message, paramInnerException), paramInnerException)
        End Sub


    End Class
End Namespace
