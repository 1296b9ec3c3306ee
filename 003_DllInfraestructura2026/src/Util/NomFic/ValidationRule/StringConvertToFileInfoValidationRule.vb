Imports System.Globalization
Imports System.IO

Namespace Util.NomFic.ValidationRule

    ''' <summary>
    ''' Comprueba si un string/cadena tiene ruta, nombre y extensión válida 
    ''' </summary>
    ''' <remarks></remarks>
    Public Class StringConvertToFileInfoValidationRule
        Implements IDisposable


        ''' <summary>
        ''' Accepts only text, and passes only when the text names an existing file on disk whose
        ''' length is above zero. Even a passing result carries a message with the full path, so
        ''' callers must read IsValid rather than test for empty error text.
        ''' </summary>
        Public Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult2026

            Dim vResultado As ValidationResult2026

            If paramCultureInfo Is Nothing Then
                paramCultureInfo = CultureInfo.CurrentCulture
            End If


            'Evitar que el fichero no contenga ningún valor
            If (paramValue Is Nothing) Then

                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [system.string]")
                    sw.WriteLine("y en realidad contiene un valor [Nothing] ")
                    sw.Flush()

                    vResultado = New ValidationResult2026(False, sw.ToString())
                    Return vResultado
                End Using


            End If

            Dim vNombreFicheroCompleto As String

            ' CType from Object uses the Visual Basic runtime conversion. Numbers and other
            ' primitive values become their text, while a FileInfo or other non-convertible object
            ' throws InvalidCastException and is reported here.
            Try
                'Intentar convertir en un string/cadena
                vNombreFicheroCompleto = CType(paramValue, String)

            Catch ex As System.Exception

                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine("Problemas de conversión")
                    sw.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [ system.string]")
                    sw.WriteLine("Problema: {0}", ex.Message)
                    sw.Flush()

                    vResultado = New ValidationResult2026(False, sw.ToString())
                    Return vResultado
                End Using

            End Try

            'Lista de [string/cadena] que contendrá los textos cuando haya problemas en la validación
            Dim vListaMensajeProblemas As New List(Of String)


            ' Each check below runs only while vEsValida is still True, and every failure sets it
            ' to False. At most one message ever reaches the list.
            Dim vEsValida As Boolean = True

            If vNombreFicheroCompleto Is Nothing Then
                vListaMensajeProblemas.Add("La cadena que contiene un Nombre fichero completo, tiene un valor NULL.")
                vEsValida = False
            End If

            If vEsValida Then
                If String.IsNullOrWhiteSpace(vNombreFicheroCompleto) Then
                    vListaMensajeProblemas.Add("La cadena que contiene un Nombre fichero completo, Tiene un valor EMPTY o  WhiteSpace.")
                    vEsValida = False
                End If
            End If


            'Convertir el nombre completo del fichero a un objeto [fileInfo]

            Dim vFicheroInfo As FileInfo = Nothing

            If vEsValida Then

                ' The FileInfo constructor rejects malformed paths by throwing. Such a failure is
                ' reported without the exception text.
                Try

                    vFicheroInfo = New FileInfo(vNombreFicheroCompleto)

                    'Para poner la propiedad Exists en el estado actual del disco...
                    'hay que llamar al mpetodo Refresh
                    vFicheroInfo.Refresh()

                Catch ex As System.Exception
                    vListaMensajeProblemas.Add("La cadena que contiene un Nombre fichero completo, no ha podido ser convertida en un objeto FileInfo.")
                    vEsValida = False
                    'La variable [vEsValida] vale False, por lo cual el siguiente bloque
                    'no será ejecutado

                End Try

            End If


            ' Exists is False for a folder as well as for a missing file, so a path naming a
            ' directory fails here.
            If (vEsValida) Then

                'Si no existe el fichero... se añade un mensaje de problema
                If vFicheroInfo.Exists = False Then
                    vListaMensajeProblemas.Add(String.Format("El Fichero No existe en el disco. [{0}]", vFicheroInfo.FullName))
                    vEsValida = False
                    'La variable [vEsValida] vale False, por lo cual el siguiente bloque
                    'no será ejecutado
                End If

            End If

            ' A zero-byte file is rejected even though it exists on disk.
            If (vEsValida) Then

                'Comprobar de que el tamaño del fichero es mayor que CERO
                'No se permiten ficheros VACÍOS
                If vFicheroInfo.Length = 0 Then
                    vListaMensajeProblemas.Add(String.Format("El Fichero Esta VACIO. [{0}]", vFicheroInfo.FullName))
                    vEsValida = False
                    'La variable [vEsValida] vale False, por lo cual el siguiente bloque
                    'no será ejecutado
                End If
            End If


            'Si el fichero no es válido... componer un texto con todos los mensajes y devolverlo
            Dim cadenaResultado As String
            If (vEsValida = False) Then

                If (vListaMensajeProblemas.Count > 0) Then

                    Using sw As New StringWriter(paramCultureInfo)

                        For Each cadenas As String In vListaMensajeProblemas
                            sw.WriteLine(cadenas)
                        Next
                        sw.Flush()

                        cadenaResultado = sw.ToString()

                    End Using
                Else
                    cadenaResultado = "Hay un error, pero no hay un texto asociado - es un problema de programación"
                End If

            Else
                cadenaResultado = String.Format("La cadena con el nombre completo de fichero es CORRECTA. [{0}].", vFicheroInfo.FullName)
            End If


            vResultado = New ValidationResult2026(vEsValida, cadenaResultado)

            Return vResultado

        End Function


#Region "Implementar IDisposable"

        ''' <summary>
        ''' Para detectar llamadas redundantes
        ''' </summary>
        ''' <remarks></remarks>
        Private campoDisposedValue As Boolean


        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ' IDisposable
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' Only a call with True marks the instance as disposed. With False the flag stays
            ' unset, and a later call runs the release step again.
            If (Me.campoDisposedValue = False) Then

                If (paramQuienMeLLama) Then
                    'Llamada desde Me.Dispose
                    Me.campoDisposedValue = True
                    Me.LiberarRecursosNoAdministrados()
                Else
                    Me.LiberarRecursosNoAdministrados()
                    'Llamada desde el Finalize() + GC
                    '
                    'Si llega a ser llamada por el recolector de basura en su proceso de
                    'destrucción del objeto. 
                    'Be aquí llamar a un método que CIERRE O LIBERE RECURSOS NO ADMINISTRADOS 
                    'Y destruir cualquier referencia a este objeto

                    'NO LLAMAR EL BLOQUE de liberar recursos administrados
                    'esto debido a que el recolector 
                    '   1-no tiene tiempo de estar llamando a objetos de este objeto
                    '   2-algún objeto que es importante para calcular la liberación de recursos
                    '       podría haber sido destruido con anterioridad por el GC

                End If

            End If
            ' Liberados recursos propios del objeto que está siendo destruido

        End Sub

        ''' <summary>
        ''' En esta región están todos los Dispose de los elementos que contiene esta clase
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LiberarRecursosNoAdministrados()


        End Sub


        ' Código agregado por Visual Basic para implementar correctamente el modelo descartable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambiar este código. Ponga el código de limpieza en Dispose(que disposing As Boolean). 
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


#End Region


    End Class


End Namespace
