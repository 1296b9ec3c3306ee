Imports Dll_Infraestructura2026.Util.Log
Imports Microsoft.Win32

Namespace Util.Registro
    ''' <summary>
    ''' Clase para crear o actualizar valores en el registro
    ''' Escribe los datos en la clave:
    ''' HKEY_CURRENT_USER
    ''' Si no existe la clave 'HKEY_CURRENT_USER\Landavel32' se crea se crea una y dentro de ella una subclave con el nombre del aplicativo
    ''' Si existe la clave, se recoge la subclave con el nombre del aplicativo y si existe se actualizan los valores. 
    ''' Si no existe la subclave se crea
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Registro2024
        ''' <summary>
        ''' Protected, so outside code cannot create instances; the class is used through its Shared
        ''' members, while a derived class can still call this constructor.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Metodo que se usa para escribir un valor en el registro de windows        
        ''' </summary>
        ''' <param name="paramTexto">El mensaje que queremos registrar</param>
        ''' <returns>True si el mensaje se ha escrito correctamente</returns>
        ''' <remarks>Solo se puede usar en una aplicación que esta ejecutandose con permisos de administrador</remarks>
        Public Shared Function WriteEnRegistro(paramTexto As String) As Boolean
            ' A null, empty or whitespace-only message is rejected here, before the Try, so this
            ' exception goes straight to the caller without passing through the error helpers or
            ' being logged.
            If String.IsNullOrWhiteSpace(paramTexto) Then
                Throw New ArgumentNullException("paramTexto", "El parámetro que contiene la descripción del error es NULL")
            End If
            ' Every failure inside this block ends in the Catch, including the exceptions the
            ' error helpers below throw on purpose. The Catch logs a report and throws an
            ' ArgumentException; on success the method returns True.
            Try
                ' CreateSubKey opens the top-level key if it already exists and creates it
                ' otherwise, so repeated calls reuse the same key. It is opened for writing, which
                ' SetValue below needs.
                Using objClaveLandavel32 As RegistryKey = Registry.CurrentUser.CreateSubKey("Landavel32")
                    '/// Si no se puede crear la clave producimos un error
                    If objClaveLandavel32 Is Nothing Then
                        ' ErrorCreacionClave logs the problem and always throws, so control leaves
                        ' here for the Catch below.
                        ErrorCreacionClave()
                        Return False
                    End If
                    ' The subkey name is the file name of the module that contains this method,
                    ' with its extension removed. GetCurrentMethod refers to this method, so it is
                    ' the module holding this class; for example, a module Lib.dll gives the
                    ' subkey Lib.
                    Dim SoloNombreAplicacionString As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    ' The value name is the local time from a single Date.Now reading to the
                    ' millisecond, in the form yyyy/MM/ddTHH:mm:ss:fff followed by a fixed Z. Two
                    ' messages written in the same millisecond get the same name, and the later
                    ' SetValue replaces the earlier text.
                    Dim Ahora As Date = Date.Now
                    Dim FechaHoraString As String = $"{Ahora.Year:0000}/{Ahora.Month:00}/{Ahora.Day:00}T{Ahora.Hour:00}:{Ahora.Minute:00}:{Ahora.Second:00}:{Ahora.Millisecond:000}Z"
                    ' Default inherits the parent key's permission check mode.
                    ' RegistryOptions.None makes a non-volatile key, so the stored messages
                    ' persist across restarts.
                    Using objSubClave As RegistryKey = objClaveLandavel32.CreateSubKey(SoloNombreAplicacionString,
                                                                                  RegistryKeyPermissionCheck.Default,
                                                                                  RegistryOptions.None)
                        If objSubClave Is Nothing Then
                            ' Reports the subkey name that was used and throws, as in the key case
                            ' above.
                            ErrorCreacionSubClave(SoloNombreAplicacionString)
                            Return False
                        End If
                        ' Each message becomes one string value named by its timestamp, so the
                        ' subkey gathers one value per call.
                        objSubClave.SetValue(FechaHoraString, paramTexto, RegistryValueKind.String)
                        ' Both keys are closed explicitly while still inside the inner Using. The
                        ' Using blocks also dispose them on every other path, including early
                        ' returns and exceptions.
                        objSubClave.Close()
                        objClaveLandavel32.Close()
                    End Using
                    '/// Solo nos queda el valor de retorno 
                End Using
            Catch ex As Exception
                ' Passes the caught exception to the reporting helper, which writes the report and
                ' then throws an ArgumentException carrying it as message. The caller therefore
                ' sees that exception rather than the original one.
                ErrorAlEscribirEnElRegistro(ex)
                Return False
            End Try
            Return True
        End Function
#Region "Errores de infrestructura"

        ''' <summary>
        ''' Genera un error según los paránetros informados
        ''' </summary>
        Private Shared Sub ErrorAlEscribirEnElRegistro(ex As Exception)
            ' Builds a multi-line report in memory using the current culture, then sends it to two
            ' logs and throws it.
            Dim Msg As String
            Using swError As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                swError.WriteLine()
                swError.WriteLine("----")
                ' The label is left-aligned in 16 characters, followed by the local date and time
                ' in the culture's full pattern F.
                swError.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                ' GetCurrentMethod here is this helper, so the line names this module and the
                ' class Registro2024, not the caller of WriteEnRegistro.
                swError.WriteLine("ERROR {0} > {1}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                swError.WriteLine("Esta clase se usa para escribir un valor en el registro HKEY_CURRENT_USER:")
                swError.WriteLine("PROBLEMAS")
                swError.WriteLine("----")
                swError.WriteLine("Datos del error")
                swError.WriteLine("Mensaje de error del sistema:")
                ' A Nothing exception is reported as text, so building the report does not fail on
                ' ex.Message.
                If ex Is Nothing Then
                    swError.WriteLine("Problema, el valor de la [system.Exception] recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        swError.WriteLine("Problema, el valor de la [system.Exception] [ex.GetType] recibida es Null")
                    Else
                        swError.WriteLine("GetType: [{0}]", ex.GetType().ToString)
                        '/// No me gustó el codigo propuesto por VisualStudio
                        '/// Portado de https://docs.microsoft.com/en-us/dotnet/framework/winforms/advanced/app-settings-and-user-config-files
                        '/// Si cambiamos a Option strict on dará error en tiempo de compilación
                        Select Case ex.GetType()
                            ' Select Case on Type values matches only the exact runtime type. A
                            ' FileNotFoundException, derived from IOException, falls to Case Else,
                            ' and GetType(Exception) matches only a plain System.Exception. The
                            ' ArgumentNullException thrown by ErrorCreacionClave or
                            ' ErrorCreacionSubClave inside WriteEnRegistro lands in the first
                            ' case.
                            Case GetType(ArgumentNullException)
                                swError.WriteLine("La Clave o la SubClave tiene le valor NULL")
                            Case GetType(System.Security.SecurityException)
                                swError.WriteLine(" El usuario no tiene los permisos necesarios para crear o abrir la clave del Registro")
                            Case GetType(UnauthorizedAccessException)
                                swError.WriteLine("No se puede escribir en el objeto RegistryKey,")
                                swError.WriteLine("porque, por ejemplo, no se abrió como una clave de escritura")
                                swError.WriteLine("o el usuario no tiene los derechos de acceso necesarios")
                            Case GetType(System.IO.IOException)
                                swError.WriteLine(" El nivel de anidamiento es superior a 510.")
                            Case GetType(Exception)
                                swError.WriteLine("Error del sistema, como la eliminación de la clave")
                                swError.WriteLine("o el intento de crear una clave en la raíz de LocalMachine.")
                            Case Else
                                swError.WriteLine("Error del sistema, no controlado")
                        End Select
                    End If
                    ' The system message is added whichever case matched.
                    swError.WriteLine("Message: [{0}]", ex.Message)
                End If
                swError.WriteLine()
                swError.WriteLine("/ Eof")
                swError.Flush()
                Msg = swError.ToString
            End Using
            '/// Grabamos un registro para permitir hacer seguimiento 
            LogErrorEnInfraestructura2024.WriteError(Msg)
            ' Besides the infrastructure error log above, the report goes to the application log
            ' only when reflection returns the current method.
            Dim qMetodoActual As Reflection.MethodBase
            qMetodoActual = Reflection.MethodBase.GetCurrentMethod
            If qMetodoActual IsNot Nothing Then
                ' The log is named after this module, and the String constructor of
                ' LogAplicacion2020 adds its default extension. The Using disposes the log when
                ' the entry has been handed over.
                Using sglE As New Util.Log.LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    sglE.WriteEntryError(Msg, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_38_UtilRegistro\Registro2024.vb")
                End Using
            End If
            ' Always throws, so this helper never returns normally; the exception message is the
            ' full report built above.
            Throw New ArgumentException(Msg)
        End Sub

        ''' <summary>
        ''' Genera un error según los paránetros informados
        ''' </summary>
        Private Shared Sub ErrorCreacionClave()
            ' Uses the same report layout as the helper above, with a fixed description of the
            ' failed key creation and no exception details.
            Dim Msg As String
            Using swError As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                swError.WriteLine()
                swError.WriteLine("----")
                swError.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                swError.WriteLine("ERROR {0} > {1}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                swError.WriteLine("Esta clase se usa para escribir un valor en el registro HKEY_CURRENT_USER:")
                swError.WriteLine("PROBLEMAS")
                swError.WriteLine("No se ha podido crear la [Clave], se devuelve un valor NULL")
                swError.WriteLine()
                swError.WriteLine("/ Eof")
                swError.Flush()
                Msg = swError.ToString
            End Using
            '/// Grabamos un registro para permitir hacer seguimiento 
            LogErrorEnInfraestructura2024.WriteError(Msg)
            Dim qMetodoActual As Reflection.MethodBase
            qMetodoActual = Reflection.MethodBase.GetCurrentMethod
            If qMetodoActual IsNot Nothing Then
                ' Unlike the other two helpers, this one writes to a log named
                ' ErroresEnInfraestructura instead of one named after the module.
                Using sglE As New Util.Log.LogAplicacion2020("ErroresEnInfraestructura")
                    sglE.WriteEntryError(Msg, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_38_UtilRegistro\Registro2024.vb")
                End Using
            End If
            ' Always throws. Inside WriteEnRegistro this exception is caught there and reported a
            ' second time through ErrorAlEscribirEnElRegistro.
            Throw New ArgumentNullException(Msg)
        End Sub

        ''' <summary>
        ''' Genera un error según los paránetros informados
        ''' </summary>
        ''' <param name="paramSoloNombreAplicacionString"> El nombre del aplicativo que usaremos para crear la subclave</param>
        Private Shared Sub ErrorCreacionSubClave(paramSoloNombreAplicacionString As String)
            ' Uses the same report layout, adding the application name that was used for the
            ' subkey.
            Dim Msg As String
            Using swError As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                swError.WriteLine()
                swError.WriteLine("----")
                swError.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                swError.WriteLine("ERROR {0} > {1}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                swError.WriteLine("Esta clase se usa para escribir un valor en el registro HKEY_CURRENT_USER:")
                swError.WriteLine("PROBLEMAS")
                swError.WriteLine("No se ha podido crear la [Sub Clave], se devuelve un valor NULL")
                swError.WriteLine("El único dato usado es el nombre de la aplicación")
                ' A blank name is shown as NULL so the report line is never left empty.
                If String.IsNullOrWhiteSpace(paramSoloNombreAplicacionString) Then
                    swError.WriteLine(" PROBLEMA - Valor SoloNombreAplicacionString [{0}]", "NULL")
                Else
                    swError.WriteLine("Valor SoloNombreAplicacionString [{0}]", paramSoloNombreAplicacionString)
                End If
                swError.WriteLine()
                swError.WriteLine("/ Eof")
                swError.Flush()
                Msg = swError.ToString
            End Using
            '/// Grabamos un registro para permitir hacer seguimiento 
            LogErrorEnInfraestructura2024.WriteError(Msg)
            Dim qMetodoActual As Reflection.MethodBase
            qMetodoActual = Reflection.MethodBase.GetCurrentMethod
            If qMetodoActual IsNot Nothing Then
                Using sglE As New Util.Log.LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    sglE.WriteEntryError(Msg, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_38_UtilRegistro\Registro2024.vb")
                End Using
            End If
            ' Always throws, and WriteEnRegistro's Catch follows up the same way as in the key
            ' case.
            Throw New ArgumentNullException(Msg)
        End Sub
#End Region
    End Class

End Namespace
