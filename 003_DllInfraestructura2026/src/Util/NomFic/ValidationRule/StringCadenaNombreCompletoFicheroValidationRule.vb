Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace Util.NomFic.ValidationRule


    ''' <summary>
    ''' Checks a full file reference by reducing it to one string and splitting it into folder, name
    ''' without extension and extension. A separate rule checks each part. Unlike the rules it
    ''' calls, it keeps going after a failed part, so the report lists every problem found.
    ''' </summary>
    Public NotInheritable Class StringCadenaNombreCompletoFicheroValidationRule
        Implements IDisposable


        ''' <summary>
        ''' Accepts a NombreDeFichero2020, a FileInfo or any other object that can be turned into
        ''' text. Nothing, an empty string and a string of only blanks are rejected before any
        ''' splitting. When paramCultureInfo is Nothing, the current culture is used for these early
        ''' messages.
        ''' </summary>
        Public Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult2026

            Dim vResultado As New ValidationResult2026(True, Nothing)


            If paramCultureInfo Is Nothing Then
                paramCultureInfo = CultureInfo.CurrentCulture
            End If


            If (paramValue Is Nothing) Then

                Dim vMensaje As String
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine()
                    ' The class name heads each report. Once reports from several rules are
                    ' joined, the reader can tell which rule produced each part.
                    sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine("Reglas de un nombre completo de fichero (ruta + nombre + extensión) ")
                    sw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [String] con la ruta de un fichero")
                    sw.WriteLine("y en realidad contiene un valor [Nothing] ")
                    sw.WriteLine("/Eof")
                    sw.Flush()
                    vMensaje = sw.ToString()
                End Using


                vResultado = New ValidationResult2026(False, vMensaje)
                Return vResultado

            End If

            'Declarar y asignar un valor inicial a la ruta 
            Dim vNombreCompletoFichero As String = String.Empty


            Try

                'Definir y asignar un valor inicial a la variable
                'Esto para aumentar el rendimiento en tiempo de ejecución
                'Ya que se lee... antes de ser utilizada... y se recorre el arbol de objetos en busca del valor
                Dim vTrabajoEncontrado As Boolean = False

                If (vTrabajoEncontrado = False) Then
                    ' The test compares exact types, so a type derived from NombreDeFichero2020 is
                    ' not taken here and falls through to Convert.ToString.
                    If paramValue.GetType() Is GetType(NombreDeFichero2020) Then
                        vNombreCompletoFichero = CType(paramValue, NombreDeFichero2020).FullName
                        vTrabajoEncontrado = True
                    Else
                        'No se hace nada... porque prosigue la valoración
                    End If
                End If

                If (vTrabajoEncontrado = False) Then
                    If paramValue.GetType() Is GetType(FileInfo) Then
                        vNombreCompletoFichero = CType(paramValue, FileInfo).FullName
                        vTrabajoEncontrado = True
                    Else
                        'No se hace nada... porque prosigue la valoración
                    End If
                End If

                ' vNombreCompletoFichero is still empty whenever no earlier branch matched. Every
                ' other non-Nothing input is therefore converted here, and a String passes through
                ' as it is.
                If (vTrabajoEncontrado = False) Then
                    If String.IsNullOrWhiteSpace(vNombreCompletoFichero) Then
                        vNombreCompletoFichero = Convert.ToString(paramValue)
                        vTrabajoEncontrado = True
                    Else
                        'No se hace nada... porque prosigue la valoración
                    End If
                End If

                'Si no se han encontrado valores válidos para convertir en una cadena
                'si no se ha calculado ninguna cadena (ni vacían, ni válida)
                If (vTrabajoEncontrado = False) Then
                    Dim vMensaje As String
                    Using sw As New StringWriter(paramCultureInfo)
                        sw.WriteLine()
                        sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                        sw.WriteLine(" Reglas de la RUTA de un nombre de fichero ")
                        sw.WriteLine(" Ha habido problemas con el proceso de conversion del objeto en una cadena")
                        sw.WriteLine(" Objeto recibido del tipo [{0}] ", paramValue.GetType())
                        sw.WriteLine(" /Eof")
                        sw.Flush()
                        vMensaje = sw.ToString()
                    End Using


                    vResultado = New ValidationResult2026(False, vMensaje)
                    Return vResultado
                End If

            Catch ex As Exception

                ' Any exception while reading FullName or converting ends validation here. The
                ' report shows whatever name had been obtained so far, which may be empty.
                Dim vMensaje As String
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine()
                    sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine(" Reglas de la RUTA de un nombre de fichero ")
                    sw.WriteLine(" El nombre de fichero no tiene un formato correcto")
                    sw.WriteLine(ex.Message)
                    sw.WriteLine(" Nombre del fichero recibido.: [{0}] ", vNombreCompletoFichero)
                    sw.WriteLine(" Objeto recibido del tipo....: [{0}] ", paramValue.GetType())
                    sw.WriteLine(" /Eof")
                    sw.Flush()
                    vMensaje = sw.ToString()
                End Using


                vResultado = New ValidationResult2026(False, vMensaje)
                Return vResultado

            End Try

            'El String.Empty en una cadena vacía "" (sin ningún carácter)
            If vNombreCompletoFichero.Length = 0 Then

                Dim vMensaje As String
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine()
                    sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine(" Reglas de un nombre completo de fichero (ruta + nombre + extensión) ")
                    sw.WriteLine(" La cadena que contiene el nombre completo del fichero, esta vacía.")
                    sw.WriteLine(" No se admiten cadenas vacías")
                    sw.WriteLine(" /Eof")
                    sw.Flush()
                    vMensaje = sw.ToString()
                End Using


                vResultado = New ValidationResult2026(False, vMensaje)
                Return vResultado

            End If

            'Si la cadena tiene datos, recortar posibles espacios en blanco
            'para que LTRIM() o RTRIM() (en otros lenguajes) funcione y
            'se valide un verdadero texto
            vNombreCompletoFichero = vNombreCompletoFichero.Trim()

            'Si se quitan los espacios en blanco y se queda la cadena vacía es porque
            'es incorrecta
            If vNombreCompletoFichero.Length = 0 Then

                ' Reached for input made only of blanks, such as "   ", which passed the empty
                ' check but is empty after Trim. Any other input is split in its trimmed form, so
                ' " C:\Docs\a.txt " is checked as "C:\Docs\a.txt".
                Dim vMensaje As String
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine()
                    sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine(" Reglas de un nombre completo de fichero (ruta + nombre + extensión) ")
                    sw.WriteLine(" La cadena que contiene el nombre completo del fichero, son espacios en blanco.")
                    sw.WriteLine(" No se admiten  espacios en blanco")
                    sw.WriteLine(" /Eof")
                    sw.Flush()
                    vMensaje = sw.ToString()
                End Using


                vResultado = New ValidationResult2026(False, vMensaje)
                Return vResultado

            End If

            'Si ha llegado hasta este punto, vamos a definir un string
            'que almacenará los errores para validaciones parciales que se vayan realizando
            'llamando a otras validaciones de una cadena - derivadas
            'de IValidationRule2026
            Dim vMensajeError As String = String.Empty


            'Comprobar la información del fichero evaluando cada uno de sus 
            'componentes por separado
            Try

                'Separar los componentes de un nombre de fichero
                Dim vRuta As String = System.IO.Path.GetDirectoryName(vNombreCompletoFichero)


                ' Example: "C:\Docs\informe.v2.pdf" gives folder "C:\Docs", name "informe.v2" and
                ' extension ".pdf", because only the last dot starts the extension. A name with no
                ' dot gives an empty extension. The extension rule rejects an empty extension, so
                ' such names never pass.
                Dim vNombreSinExtension As String = System.IO.Path.GetFileNameWithoutExtension(vNombreCompletoFichero)
                Dim vExtension As String = System.IO.Path.GetExtension(vNombreCompletoFichero)


                'Por cada parte del nombre del fichero, llamar a otras regla
                'y añadir los mensajes de error a un Stringvariable únicamente
                'que sirva de variable de acumulación de errores 
                'El último valor del [string/cadena] vMensajeError, 
                'se asignará al resultado final

                '------------ RUTA
                Using p0 As New StringRutaValidationRule()
                    ' Each sub-rule gets CultureInfo.CurrentCulture, not paramCultureInfo, and is
                    ' disposed right after its single call.
                    vResultado = p0.Validate(vRuta, CultureInfo.CurrentCulture)
                End Using


                ' vResultado is overwritten by every sub-rule, so after the three calls it
                ' reflects only the extension rule. The final outcome depends on whether
                ' vMensajeError collected any text.
                If vResultado.IsValid = False Then
                    Using strwr As New StringWriter(CultureInfo.CurrentCulture)
                        If Not String.IsNullOrWhiteSpace(vMensajeError) Then
                            strwr.Write(vMensajeError)
                        End If
                        ' Reports are joined without a separator. The extension rule's reports
                        ' open with an empty line and close with an /Eof line, which keeps the
                        ' parts readable.
                        strwr.Write(vResultado.ErrorContent.ToString())
                        strwr.Flush()
                        vMensajeError = strwr.ToString()
                    End Using
                End If
                '---------

                '------------ Nombre
                Using p1 As New StringNombreSinExtensionValidationRule()
                    vResultado = p1.Validate(vNombreSinExtension, CultureInfo.CurrentCulture)
                End Using

                If vResultado.IsValid = False Then
                    Using strwr As New StringWriter(CultureInfo.CurrentCulture)
                        If Not String.IsNullOrWhiteSpace(vMensajeError) Then
                            strwr.Write(vMensajeError)
                        End If
                        strwr.Write(vResultado.ErrorContent.ToString())
                        strwr.Flush()
                        vMensajeError = strwr.ToString()
                    End Using
                End If

                '---------


                '------------ Extension
                Using p2 As New StringExtensionValidationRule()
                    vResultado = p2.Validate(vExtension, CultureInfo.CurrentCulture)
                End Using

                If vResultado.IsValid = False Then
                    Using strwr As New StringWriter(CultureInfo.CurrentCulture)
                        If Not String.IsNullOrWhiteSpace(vMensajeError) Then
                            strwr.Write(vMensajeError)
                        End If
                        strwr.Write(vResultado.ErrorContent.ToString())
                        strwr.Flush()
                        vMensajeError = strwr.ToString()
                    End Using
                End If
                '---------

            Catch ex As Exception
                'Añadir un mensaje de aviso 
                'Está en el bloque catch, y seguirá la ejecución
                Using strwr As New StringWriter(CultureInfo.CurrentCulture)

                    ' An exception from the extension rule also arrives here, since that rule
                    ' rethrows unexpected pattern errors instead of returning a result.
                    strwr.WriteLine("----")
                    strwr.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))

                    strwr.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name,
                                                                MethodBase.GetCurrentMethod().DeclaringType.Name,
                                                                MethodBase.GetCurrentMethod().Name)


                    strwr.WriteLine("Problemas al realizarse la comprobación de un nombre completo de fichero ( ruta + nombre + extension)")
                    strwr.WriteLine("----")
                    strwr.WriteLine("Datos del error")

                    If (String.IsNullOrWhiteSpace(vNombreCompletoFichero)) Then
                        strwr.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
                    Else
                        strwr.WriteLine("Nombre original [{0}]", vNombreCompletoFichero)
                    End If

                    strwr.WriteLine("----")
                    strwr.WriteLine("Mensaje de error del sistema:")
                    If ex Is Nothing Then
                        strwr.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.GetType Is Nothing Then
                            strwr.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            strwr.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                        End If

                        strwr.WriteLine("Message: [{0}]", ex.Message)
                    End If

                    strwr.WriteLine("/ Eof")
                    strwr.Flush()

                    Dim vMensajeExcepcionRecibida As String = strwr.ToString()

                    If Not String.IsNullOrWhiteSpace(vMensajeExcepcionRecibida) Then
                        Using strwr1 As New StringWriter(CultureInfo.CurrentCulture)

                            If Not String.IsNullOrWhiteSpace(vMensajeError) Then
                                strwr1.Write(vMensajeError)
                            End If
                            strwr1.Write(vMensajeExcepcionRecibida)
                            strwr1.Flush()
                            vMensajeError = strwr1.ToString()
                        End Using
                    End If

                End Using
            End Try

            'Componer el resultado final con los diferentes
            'mnsajes de error devueltos en todas las validaciones parciales
            'y que están contenidos en "vMensaje"

            If String.IsNullOrWhiteSpace(vMensajeError) Then
                ' Valid only when no part added text; text made only of blanks counts as none.
                vResultado = New ValidationResult2026(True, String.Empty)
            Else

                ' All collected reports share one heading under a line of 50 '=' characters and
                ' one closing marker. For example, three failed parts still produce a single
                ' heading.
                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine()
                    sw.WriteLine(New String("="c, 50))
                    sw.WriteLine(" Error en la validación del nombre completo fichero")
                    sw.Write(vMensajeError)
                    sw.WriteLine("/ Eof (validación nombre)")
                    sw.Flush()
                    vMensajeError = sw.ToString()
                End Using

                vResultado = New ValidationResult2026(False, vMensajeError)
            End If

            Return vResultado


        End Function


        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me._disposedValue
            End Get
        End Property


        ''' <summary>
        ''' Este método puede ser llamado por este objeto para liberar recursos,
        ''' o desde otro objeto - instancia de esta clase - para liberar recursos 
        ''' </summary>
        ''' <param name="paramQuienMeLLama">Si true, lamada desde este objeto
        ''' false, lamada desde otro objeto</param>
        ''' <remarks></remarks>
        Friend Sub Dispose(paramQuienMeLLama As Boolean)

            ' The flag is set on the first call whatever the argument, so later calls do nothing.
            ' This class holds nothing to release and declares no finalizer.
            If (Me._disposedValue = False) Then

                Me._disposedValue = True 'Debe estar aquí para evitar referencias cíclicas

                If (paramQuienMeLLama = True) Then
                    ''''''liberar otros objetos que implementen IDisposable
                    ''''''que hayan sido instanciados en ESTE objeto

                    'lamada desde este objeto
                    'porque Me.Dispose se invoca a este método

                End If

                ''''''Liberar recursos propios de este objeto,
                ''''''no importa la procedencia de la llamada
                ''''''a este método.

            End If

        End Sub
        Private _disposedValue As Boolean

        ''' <summary>
        ''' Destruir todos los elementos contenidos 
        ''' Paso 1
        ''' Llamar Dispose de todos los objetos que implementen la interfaz Idisposable
        ''' Paso 2
        ''' Liberar todos los recursos no administrados
        ''' Nota: no importa el sitio del código en el que se libere los objetos IDisposable 
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements System.IDisposable.Dispose

            'Llamada al método que procede a la destrucción del objeto

            Dispose(True) 'llamada desde este objeto

            'Proceder a obviar el proceso de destrucción
            'cuando se ha llamado a este objeto.
            GC.SuppressFinalize(Me)
        End Sub


    End Class
End Namespace
