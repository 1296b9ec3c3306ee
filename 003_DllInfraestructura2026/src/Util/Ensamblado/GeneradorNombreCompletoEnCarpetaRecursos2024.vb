Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports Dll_Infraestructura2026.Util.Errores
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Log

Namespace Util.Ensamblado

    ''' <summary>
    ''' Genera el nombre completo de un fichero dentro de la carpeta de Recursos
    ''' de la aplicación.
    ''' </summary>
    Public Class GeneradorNombreCompletoEnCarpetaRecursos2024 ' RecursosGeneradorNombreCompletoEnCarpetaRecursos2024
        Implements ICommandSencilla, IDisposable

        ''' <summary>
        ''' Folder name, under the application folder, where the full path is built.
        ''' </summary>
        Private Const CARPETA_RECURSOS As String = "05_Recursos"
        Public ReadOnly Property ValorSalidaNombreCompletoFicheroString As String
        Public Property ValorDeEntradaSoloNombreFicheroConExtension As String


        ''' <summary>
        ''' Leaves both names empty, so an instance from CreateNew reports CanExecute as False until
        ''' the input name is set.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            ValorDeEntradaSoloNombreFicheroConExtension = String.Empty
            _ValorSalidaNombreCompletoFicheroString = String.Empty
        End Sub

        Public Shared Function CreateNew() As GeneradorNombreCompletoEnCarpetaRecursos2024
            Dim rdo As New GeneradorNombreCompletoEnCarpetaRecursos2024

            Return rdo
        End Function
        ''' <summary>
        ''' Goes through the protected constructor, so the name is not checked here. A blank value
        ''' is only rejected when Execute runs.
        ''' </summary>
        Public Shared Function Create(paramValorDeEntradaSoloNombreFicheroConExtension As String) As GeneradorNombreCompletoEnCarpetaRecursos2024
            Dim rdo As New GeneradorNombreCompletoEnCarpetaRecursos2024 With
                {.ValorDeEntradaSoloNombreFicheroConExtension = paramValorDeEntradaSoloNombreFicheroConExtension}
            Return rdo
        End Function

        Public Sub New(paramValorDeEntradaSoloNombreFicheroConExtension As String)
            Me.New
            ' Only a null value throws here. An empty or whitespace name is stored and later makes
            ' CanExecute return False.
            If String.IsNullOrWhiteSpace(paramValorDeEntradaSoloNombreFicheroConExtension) Then
                ArgumentNullException.ThrowIfNull(paramValorDeEntradaSoloNombreFicheroConExtension, NameOf(paramValorDeEntradaSoloNombreFicheroConExtension))
            End If

            ValorDeEntradaSoloNombreFicheroConExtension = paramValorDeEntradaSoloNombreFicheroConExtension
        End Sub

        ''' <summary>
        ''' realiza la creación del nombre del fichero 
        ''' con la ruta ya completa 
        ''' </summary>
        ''' <param name="paramNombreMasExtension"></param>
        ''' <returns></returns>
        Public Function GenerarNombre(paramNombreMasExtension As String) As String
            ' Any directory part is dropped, so the result is placed in the resources folder. For
            ' example, "img\logo.png" becomes "logo.png".
            Dim auxCarpePadre = Path.GetDirectoryName(paramNombreMasExtension)
            If Not String.IsNullOrWhiteSpace(auxCarpePadre) Then
                paramNombreMasExtension = Path.GetFileName(paramNombreMasExtension)
            End If

            'realizando el control del valorParamtro
            Dim auxControlParametro As AuxRespuestaControlParametro = ControlDelParametro(paramNombreMasExtension)
            If Not auxControlParametro.IsValid Then

                ' The error is logged before throwing, so the log keeps the full text even if the
                ' caller swallows the exception.
                Using Log As New LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                    Log.WriteEntryError(auxControlParametro.MensajeError, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_48_Ensamblado\GeneradorNombreCompletoEnCarpetaRecursos2024.vb")
                End Using
                ' NumeroError 1 maps to ArgumentNullException. Any other failed check maps to
                ' ArgumentException.
                Select Case auxControlParametro.NumeroError
                    Case 0
                    Case 1 : Throw New ArgumentNullException(NameOf(paramNombreMasExtension), auxControlParametro.MensajeError)
                    Case Else : Throw New ArgumentException(auxControlParametro.MensajeError, NameOf(paramNombreMasExtension))
                End Select
            End If ' Not auxControlParametro.IsValid

            'Primero: La carpeta de la ruta 
            Dim strCarpetaRecursos As String
            Using auxgrta As IGeneradorRutaFichero2024 = New GeneradorRutaFichero2024
                'learemos la carpeta de la aplicacion
                Dim auxCarpetaAplicacion As String = auxgrta.GetRutaEnCarpetaAplicacion
                strCarpetaRecursos = Path.Combine(auxCarpetaAplicacion, CARPETA_RECURSOS)
                strCarpetaRecursos = auxgrta.PonerSeparadorFinalRuta(strCarpetaRecursos)
            End Using 'auxgrta As IGeneradorRutaFichero2024 = New GeneradorRutaFichero2024

            ' Example: if the application folder is "C:\App", then "logo.png" gives
            ' "C:\App\05_Recursos\logo.png".
            Dim strSalida As String = Path.Combine(strCarpetaRecursos, paramNombreMasExtension)

            'Cargamos las propiedades
            Me.ValorDeEntradaSoloNombreFicheroConExtension = paramNombreMasExtension
            ' Written through the backing field because the property is ReadOnly. Outside the
            ' constructor, this is the only place that sets it.
            Me._ValorSalidaNombreCompletoFicheroString = strSalida

            Return strSalida

        End Function

        ''' <summary>
        ''' realiza el control del parametro de entrada 
        ''' </summary>
        ''' <param name="paramNombreMasExtension">esperamos el nombre mas la extension</param>
        ''' <returns></returns>
        ''' 
        Private Shared Function ControlDelParametro(paramNombreMasExtension As String) As AuxRespuestaControlParametro
            ' Starts valid. Each failing check below overwrites NumeroError, so the last failing
            ' check decides its value (a null name always keeps 1), while the lines of every
            ' failed check pile up in the text.
            ' For example, ".png" ends with 3 (empty name, extension found), and "logo." ends with
            ' 4 (GetExtension returns empty for a trailing dot).
            Dim rdo As New AuxRespuestaControlParametro
            Dim strSalida As String

            Using sw As New StringWriter

                sw.WriteLine()
                sw.WriteLine("----")
                'datos personales desde los que se llama
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))

                'valores desde los que se llama
                sw.WriteLine("ERROR {0} > {1} > {2}",
                             MethodBase.GetCurrentMethod().Module.Name,
                             MethodBase.GetCurrentMethod().DeclaringType.Name,
                             "GeneraNombre")


                sw.WriteLine(" la tarea de esta clase es la de generar un nombre completo")
                sw.WriteLine(" (ruta + nombre + extension)de un fichero en la carpeta  [05_Recursos]")
                sw.WriteLine(" que cuelga directamente de donde esta el ejecutable (Exe)")
                sw.WriteLine("")
                sw.WriteLine(" el objeto de la misma es poder leer imágenes y mostrarlas en los forms")
                sw.WriteLine(" porque con Net 8.0 no puedo cargarlas de recursos")
                sw.WriteLine(" o aun no he encontrado al manera de hacerlo")
                sw.WriteLine("")
                sw.WriteLine("PROBLEMAS")

                'rutina salida
                If paramNombreMasExtension Is Nothing Then
                    'cambiamos la respuesta del objeto de salida'
                    rdo.IsValid = False
                    rdo.NumeroError = 1
                    sw.WriteLine("Regla de negocio - La cadena esperada debe tener el formato [Nombre.Extensión].")
                    sw.WriteLine("PROBLEMA: La cadena recibida  no puede ser NULL")
                End If
                ' This is also true for Nothing, so a null name fails this check too.
                If String.IsNullOrWhiteSpace(paramNombreMasExtension) Then
                    'cambiamos la respuesta del objeto de salida'
                    rdo.IsValid = False
                    rdo.NumeroError = 2
                    sw.WriteLine("Regla de negocio - La cadena esperada debe tener el formato [Nombre.Extensión].")
                    sw.WriteLine("PROBLEMA: La cadena recibida no puede ser EMPTY")
                End If

                ' For ".png" this returns an empty string, since the whole name is taken as the
                ' extension.
                Dim AuxNombreFichero = Path.GetFileNameWithoutExtension(paramNombreMasExtension)
                If String.IsNullOrWhiteSpace(AuxNombreFichero) Then
                    'cambiamos la respuesta del objeto de salida'
                    rdo.IsValid = False
                    rdo.NumeroError = 3
                    sw.WriteLine("Regla de negocio - La cadena esperada debe tener el formato [Nombre.Extensión].")
                    sw.WriteLine("Valor recibido: [{0}].", paramNombreMasExtension)
                    sw.WriteLine("PROBLEMA: No se encuentra el nombre.")
                End If

                Dim AuxExtensionFichero = Path.GetExtension(paramNombreMasExtension)
                If String.IsNullOrWhiteSpace(AuxExtensionFichero) Then
                    'cambiamos la respuesta del objeto de salida'
                    rdo.IsValid = False
                    rdo.NumeroError = 4
                    sw.WriteLine("Regla de negocio - La cadena esperada debe tener el formato [Nombre.Extensión].")
                    sw.WriteLine("Valor recibido: [{0}].", paramNombreMasExtension)
                    sw.WriteLine("PROBLEMA: No se encuentra la Extension.")
                End If
                If paramNombreMasExtension Is Nothing Then rdo.NumeroError = 1

                sw.WriteLine()
                sw.WriteLine("/ Eof")
                sw.Flush()
                strSalida = sw.ToString

            End Using ' Dim sw As New StringWriter

            If Not rdo.IsValid Then
                rdo.MensajeError = strSalida
            End If

            Return rdo

        End Function ' GeneraNombre()


        ''' <summary>
        ''' Indicador que nos usara el Disparador pare saber si el Disparador es 
        ''' functional
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' campoCanExecuteAnterior starts True, so this event fires the first time CanExecute finds
        ''' a blank name, and after that only when the result changes.
        ''' </summary>
        Public Event CanExecuteChanged As EventHandler
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim rdo As Boolean = True

            ' A name made only of whitespace counts as blank.
            If String.IsNullOrWhiteSpace(Me.ValorDeEntradaSoloNombreFicheroConExtension) Then rdo = False

            'control para informar al disparador
            If Not Object.Equals(campoCanExecuteAnterior, rdo) Then
                ' Stored before raising, so a handler that calls CanExecute again finds no change
                ' and the event is not raised a second time.
                campoCanExecuteAnterior = rdo
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If

            Return rdo
        End Function


        ''' <summary>
        ''' Genera el nombre completo a partir del valor de entrada.
        ''' </summary>
        ''' <remarks>Renombrado de executeTrabajo a Execute</remarks>
        Public Sub Execute() Implements ICommandSencilla.Execute

            ' CanExecute is False only for a blank name, which always fails ControlDelParametro,
            ' so this path ends in an exception.
            If Not CanExecute() Then
                DisparararErrorExecute()
            Else
                ' The return value is dropped. Read ValorSalidaNombreCompletoFicheroString for the
                ' result.
                GenerarNombre(ValorDeEntradaSoloNombreFicheroConExtension)
            End If

        End Sub
        ''' <summary>
        ''' Same behaviour as Execute.
        ''' </summary>
        <Obsolete("Usar en su lugar Execute")>
        Public Sub ExecuteTrabajo()

            If Not CanExecute() Then
                DisparararErrorExecute()
            Else
                GenerarNombre(ValorDeEntradaSoloNombreFicheroConExtension)
            End If

        End Sub

        ''' <summary>
        ''' Runs the same checks as GenerarNombre on the stored name, logging before throwing.
        ''' </summary>
        Private Sub DisparararErrorExecute()
            'realizando el control del valorParamtro
            Dim auxControlParametro As AuxRespuestaControlParametro = ControlDelParametro(ValorDeEntradaSoloNombreFicheroConExtension)
            If Not auxControlParametro.IsValid Then

                Using Log As New LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                    Log.WriteEntryError(auxControlParametro.MensajeError, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_48_Ensamblado\GeneradorNombreCompletoEnCarpetaRecursos2024.vb")
                End Using
                Select Case auxControlParametro.NumeroError
                    Case 0
                    Case 1 : Throw New ArgumentNullException(auxControlParametro.MensajeError)
                    Case Else : Throw New ArgumentException(auxControlParametro.MensajeError)
                End Select
            End If ' Not auxControlParametro.IsValid

        End Sub

#Region "IDisposable Support"
        Private campoDisposedValue As Boolean 'Para detectar llamadas redundantes

        ''' <summary>
        ''' Obtiene un valor que indica si el objeto ha sido eliminado.
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property
        ''' <summary>
        ''' Metodo Interno
        ''' </summary>
        ''' <param name="paramQuienMeLLama">Si es 
        ''' <c>True</c> libera los recursos 
        ''' administrados (Managed) 
        ''' y sin administrar (Unmanaged).</param>
        ''' <remarks>Cuando paramQuienMeLLama es 
        ''' <c>false</c>, el elemento se ejecuta 
        ''' desde el finalizador. No debe hacer 
        ''' referencia a otros objetos.
        ''' Solo los recursos no administrados 
        ''' deben liberarse.</remarks>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' Only the flag is set. This class holds nothing else to release.
            If Not campoDisposedValue Then

                If paramQuienMeLLama Then

                    campoDisposedValue = True

                Else

                End If 'If paramQuienMeLLama Then
            End If 'If Not campoDisposedValue Then
        End Sub

        ''' <summary>
        ''' Este código se agrega para implementar correctamente el patrón descartable.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            'No cambie este código.  Ponga el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
            Dispose(True)

            GC.SuppressFinalize(Me)
        End Sub

#End Region


        ''' <summary>
        ''' Clase protegida
        ''' </summary>
        Private Class AuxRespuestaControlParametro

            ''' <summary>
            ''' Indicamos si el parametro de control tiene errores 
            ''' que denuncien su invalidez para seguir trabajando con el 
            ''' </summary>
            Public Property IsValid As Boolean
            ''' <summary>
            ''' 0 when valid. Otherwise 1 null, 2 blank, 3 no name, 4 no extension, as set in
            ''' ControlDelParametro.
            ''' </summary>
            Public Property NumeroError As Integer
            Public Property MensajeError As String

            Public Sub New()
                MyBase.New()
                IsValid = True
                NumeroError = 0
                MensajeError = "Todo correcto"
            End Sub
        End Class 'Private Class auxRespuestaControlParametro 

    End Class ' GeneradorNombreCompletoEnCarpetaRecursos2024


End Namespace 'Namespace Global.Dll_Infraestructura2026.Util.Ensamblado
