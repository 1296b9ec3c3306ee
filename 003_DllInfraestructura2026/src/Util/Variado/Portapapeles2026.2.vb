Option Explicit On
Option Strict On
Imports System.Diagnostics.CodeAnalysis
Imports System.IO
Imports System.Windows

Namespace Util.Variado


    ''' <summary>
    ''' Permite copiar y pegar un texto
    ''' </summary>
    Public NotInheritable Class Portapapeles2026
#Region "Propiedades"

        ''' <summary>
        ''' Indica si se muestran mensajes de ayuda cuando hay problemas
        ''' </summary>
        Public Shared Property VerMensajesDeProblemas As Boolean = False
#End Region
#Region "Constructors & Factory"
        '''' <summary>
        '''' Constructor por defecto (sin parámetros) y como protegido
        '''' </summary>
        Protected Sub New()
            ' Creating any instance resets this shared flag, so a CreateNew call turns help
            ' messages off for every caller in the process, including any earlier setting of True.
            VerMensajesDeProblemas = False
        End Sub

        ''' <summary>
        ''' Forma estándar de crear nuevas intancias de la Clase "Portapapeles2026" 
        ''' </summary>
        Public Shared Function CreateNew() As Portapapeles2026
            Return New Portapapeles2026()
        End Function
#End Region
#Region "Métodos Públicos"
        ''' <summary>
        ''' Muestra un mensaje de ayuda para el usuario
        ''' </summary>
        ''' <paramref name="paramMensaje">Mensaje a mostrar</paramref>
        Private Shared Sub MostrarMensajeAyuda(ByVal paramMensaje As String)
            ' The flag is shared, so one True setting enables messages for every clipboard call in
            ' the process.
            If VerMensajesDeProblemas = False Then Exit Sub

            ' A null or blank message shows nothing, even when messages are enabled.
            If Not String.IsNullOrWhiteSpace(paramMensaje) Then
                ' Mostramos el mensaje
                MessageBox.Show(paramMensaje, "Ayuda - Portapapeles", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
            End If
        End Sub

        ''' <summary>
        ''' Trata los errores generados por algunas funcionalidades. 
        ''' </summary>
        ''' <paramref name="paramNombreDeLaFuncion">Nombre de la función donde se ha generado el error</paramref>
        ''' <paramref name="paramEx">Exception generada por el problema</paramref>
        ''' <remarks>Devuelve un string con datos relacionados con la incidencia del problema.</remarks>
        Private Shared Function TratarSystemException(ByVal paramNombreDeLaFuncion As String, paramEx As Exception) As String
            Dim resultadoString As String = String.Empty
            ' The current culture decides how the date on the "Fecha local" line is written.
            Using sw = New StringWriter(Globalization.CultureInfo.CurrentCulture)

                sw.WriteLine()
                sw.WriteLine("----")
                ' The label is left-aligned and padded to 16 characters. "F" is the full long date
                ' and time pattern.
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                ' GetCurrentMethod here always names this helper's module and Portapapeles2026, so
                ' the failing function comes only from paramNombreDeLaFuncion.
                sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name, Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, paramNombreDeLaFuncion)
                sw.WriteLine("Clase Útil Portapapeles")
                sw.WriteLine("La función [{0}] ha generado un error inesperado", paramNombreDeLaFuncion)
                sw.WriteLine("PROBLEMAS")
                sw.WriteLine("")
                sw.WriteLine("Mensaje de error del sistema:")
                If (paramEx Is Nothing) Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (paramEx.GetType() Is Nothing) Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", paramEx.GetType.ToString)
                    End If
                    sw.WriteLine("Message: [{0}]", paramEx.Message)
                End If

                sw.WriteLine()
                sw.WriteLine("/ Eof")

                sw.Flush()
                resultadoString = sw.ToString
            End Using

            ' The same text goes to two logs, and a system sound plays. Callers ignore the
            ' returned string and rethrow.
            Util.Log.LogErrorEnInfraestructura2024.WriteError(resultadoString)
            Using log = New Util.Log.LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().Module.Name)
                log.WriteEntryError(resultadoString, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_50_Portapapeles\Portapapeles2026.vb")
            End Using
            System.Media.SystemSounds.Asterisk.Play()

            Return resultadoString
        End Function

        ''' <summary>
        ''' Limpia el portapapeles
        ''' </summary>
        Public Shared Sub Clear()
            Try
                Clipboard.Clear()
            Catch sysEx As Exception
                ' GetCurrentMethod().Name gives "Clear" here. The exception is logged first and
                ' then rethrown unchanged, so callers still see it.
                TratarSystemException(Reflection.MethodBase.GetCurrentMethod().Name, sysEx)
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Copia el texto indicado en el portapapeles
        ''' </summary>
        ''' <paramref name="unTexto">Texto a copiar en el portapapeles</paramref>
        Public Shared Sub SetTexto(ByVal unTexto As String)

            Dim datosAguardar As New DataObject()

            ' Null, empty or whitespace-only text never touches the clipboard, so its previous
            ' contents stay. At most a help message is shown.
            If Not String.IsNullOrWhiteSpace(unTexto) Then
                ' With autoConvert False the text is stored only in the Text format and is not
                ' offered as other formats.
                datosAguardar.SetData(DataFormats.Text, unTexto, False)

                Try
                    ' With copy True the text stays on the clipboard after the application exits.
                    Clipboard.SetDataObject(datosAguardar, True)
                Catch sysEx As Exception
                    TratarSystemException(Reflection.MethodBase.GetCurrentMethod().Name, sysEx)
                    Throw
                End Try
            Else
                MostrarMensajeAyuda("No hay datos - (de texto) - para copiar en el portapapeles")
            End If
        End Sub

        ''' <summary>
        ''' Obtiene el texto almacenado en el portapapeles del sistema
        ''' </summary>
        Public Shared Function GetTexto() As String
            Dim textoSalida As String = String.Empty
            Dim iData = Clipboard.GetDataObject()

            If iData.GetDataPresent(DataFormats.Text) Then
                Try
                    ' If GetData returns Nothing, ToString throws. That error is logged and
                    ' rethrown like any other.
                    textoSalida = iData.GetData(DataFormats.Text, True).ToString
                Catch sysEx As Exception
                    TratarSystemException(Reflection.MethodBase.GetCurrentMethod().Name, sysEx)
                    Throw
                End Try
            End If

            ' Only an exactly empty result shows the help message. Whitespace-only clipboard text
            ' is returned without a message.
            If textoSalida = String.Empty Then
                MostrarMensajeAyuda("El portapapeles está vacío. No hay nada que pegar.")
            End If

            Return textoSalida
        End Function
#End Region
    End Class
End Namespace
