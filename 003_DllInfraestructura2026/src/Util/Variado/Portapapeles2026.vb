Imports System.Windows
Imports System.IO
Imports Dll_Infraestructura2026.Util.Log




Namespace Util.Variado
    ''' <summary>
    ''' Utilidades compartidas para copiar y pegar texto en el portapapeles
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class Portapapeles2026

#Region "MENSAJES"
        ''' <summary>
        ''' Boleano que indica si se muestran los mensajes generador por el sistema, por defecto No se muestran - VALOR = FALSO
        ''' </summary>
        Public Shared Property VerMensajesDeProblemas As Boolean = False

        ''' <summary>
        ''' Muestra la ayuda de la clase útil
        ''' </summary>
        ''' <param name="paramMensaje">Nessage a mostrar en la ayuda de la Clase Util.</param>
        ''' <remarks></remarks>
        Private Shared Sub MostrarMensajeAyuda(ByVal paramMensaje As String)
            ' A message appears only when the shared VerMensajesDeProblemas flag is True and the
            ' text has non-blank content. Otherwise the call does nothing.
            If VerMensajesDeProblemas Then
                If Not String.IsNullOrWhiteSpace(paramMensaje) Then
                    MessageBox.Show(paramMensaje, "Ayuda - Portapapeles", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
                End If
            End If
        End Sub

#Region "Tratamiento de problemas"
        ''' <summary>
        ''' Función de tratamiento de errores del sistema. Recoge los datos, genera el mensaje, crea un cuadro de mensaje, 
        ''' un log en la aplicación y un log en el Visor de aplicaciones - Eventos de Windows
        ''' </summary>
        ''' <param name="paramNombreDeLaFuncion">Nombre de la funcion que ha generado el error interno de la Clase útil</param>
        ''' <param name="paramEx">Excepción a tratar</param>
        ''' <returns>Devuelve un valor string con el mensaje de error del sistema</returns>
        Private Shared Function TratarSystemException(ByVal paramNombreDeLaFuncion As String,
                                                   ByVal paramEx As Exception) As String
            Dim localMensaje As String = String.Empty
            ' Builds a multi-line report in the current culture. It holds a separator, the local
            ' date, the module, class and function names, and then the exception type and message.
            Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine()
                sw.WriteLine("----")
                ' The format item {0,-16} left-aligns the label in a 16-character field, so the
                ' bracketed date always starts in the same column.
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                ' GetCurrentMethod here refers to TratarSystemException itself, so the module and
                ' type names point to this class. The name of the failing member comes only from
                ' paramNombreDeLaFuncion.
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, paramNombreDeLaFuncion)
                sw.WriteLine("Clase Útil Portapapeles")
                sw.WriteLine("La función [{0}] ha generado un error inesperado", paramNombreDeLaFuncion)
                sw.WriteLine("PROBLEMAS")
                sw.WriteLine("")
                sw.WriteLine("Mensaje de error del sistema:")
                ' A null exception still produces a complete report instead of throwing.
                If paramEx Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If paramEx.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", paramEx.GetType.ToString)
                    End If
                    sw.WriteLine("Message: [{0}]", paramEx.Message)
                End If
                sw.WriteLine()
                sw.WriteLine("/ Eof")
                sw.Flush()
                localMensaje = sw.ToString
            End Using

            ' Creació de Log intern de l'aplicació
            LogErrorEnInfraestructura2024.WriteError(localMensaje)

            Dim metodoActual As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
            ' The same report is also written through LogAplicacion2020, which is created with
            ' this module's name as its source.
            If metodoActual IsNot Nothing Then
                Using objetoLogEstandar As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    objetoLogEstandar.WriteEntryError(localMensaje, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_50_Portapapeles\Portapapeles2026.vb")
                End Using
            End If


            ' Every reported failure plays the asterisk sound, whatever the message flag says.
            System.Media.SystemSounds.Asterisk.Play()

            ' Returns the same text that was written to both logs.
            Return localMensaje
        End Function

#End Region
#End Region
        ''' <summary>
        ''' VerMensajesDeProblemas is Shared, so creating any instance resets the flag to False for
        ''' every caller.
        ''' </summary>
        Protected Sub New()
            With Me
                VerMensajesDeProblemas = False
            End With
        End Sub
        ''' <summary>
        ''' All the other working members are Shared, so an instance carries no state of its own.
        ''' </summary>
        Public Shared Function CreateNew() As Portapapeles2026
            Return New Portapapeles2026
        End Function
#Region "Funciones compartidas"

        Public Shared Sub Clear()
            Try
                Clipboard.Clear()
            Catch ex As Exception
                Dim localMensaje As String = TratarSystemException(Reflection.MethodBase.GetCurrentMethod().Name, ex)
                ' Throw with no operand rethrows the original exception with its stack trace,
                ' after the report has been logged. Clear, SetTexto and GetTexto all follow this
                ' log-then-rethrow pattern.
                Throw
            End Try

        End Sub
#Region "Funciones de texto"
        Public Shared Sub SetTexto(ByVal unTexto As String)
            Dim localDataObject As New System.Windows.DataObject
            ' Null, empty or whitespace-only text is never put on the clipboard. Instead the call
            ' shows a help message, if messages are enabled.
            If Not String.IsNullOrWhiteSpace(unTexto) Then
                ' With autoConvert set to False, the text is stored only under DataFormats.Text
                ' and no converted formats are offered.
                localDataObject.SetData(System.Windows.DataFormats.Text, unTexto, False)
                Try
                    ' The True argument asks WPF to keep the data on the clipboard after the
                    ' application exits.
                    Clipboard.SetDataObject(localDataObject, True)
                Catch ex As Exception
                    Dim localMensaje As String = TratarSystemException(Reflection.MethodBase.GetCurrentMethod().Name, ex)
                    Throw
                End Try

            Else
                Portapapeles2026.MostrarMensajeAyuda("No hay datos - (de texto) - para copiar en el portapapeles")
            End If
        End Sub

        Public Shared Function GetTexto() As String
            Dim localResultado As String = String.Empty

            Dim iData As IDataObject = System.Windows.Clipboard.GetDataObject()
            ' Only text content is read. A clipboard that holds other formats leaves the result
            ' empty.
            If iData.GetDataPresent(System.Windows.DataFormats.Text) Then
                Try
                    ' With autoConvert set to True, WPF may convert compatible data to text.
                    localResultado = iData.GetData(System.Windows.DataFormats.Text, True).ToString()
                Catch ex As Exception
                    Dim localMensaje As String = TratarSystemException(Reflection.MethodBase.GetCurrentMethod().Name, ex)
                    Throw
                End Try
            End If

            'Comprovar el valor que hija de la funció
            If localResultado = String.Empty Then
                ' An empty result, from an empty clipboard or from non-text data, returns
                ' String.Empty and optionally shows the help message.
                Portapapeles2026.MostrarMensajeAyuda("El portapapeles está vacío. No hay nada que pegar.")
            End If
            Return localResultado
        End Function
#End Region

#End Region

    End Class
End Namespace
