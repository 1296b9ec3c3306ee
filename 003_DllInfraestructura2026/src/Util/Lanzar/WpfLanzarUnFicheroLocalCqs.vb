Imports System.IO

Namespace Util.Lanzar
    ''' <summary>
    ''' Vamos a hacer la versión CQS de esta clase. 
    ''' </summary>
    Public Class WpfLanzarUnFicheroLocalCqs
        Implements IDisposable

        ''' <summary>
        ''' Shared by all instances. It is reset to empty by every instance constructor and set to
        ''' Nothing by Dispose, and either way the getter rebuilds it on the next read.
        ''' </summary>
        Private Shared campoRutaDelEnsamblado As String

        ''' <summary>
        ''' Devuelve la ruta completa del
        ''' Ensamblado que lanzó la aplicación
        ''' en la que estamos ejecutandonos.
        ''' 
        ''' La ruta la devuelve con el <see cref="System.IO.Path.DirectorySeparatorChar"/> con el nombre del 
        ''' PATH del ensamblado. 
        '''     
        ''' </summary>
        ''' <value>
        ''' String actual de la Ruta del ensamblado
        ''' </value>
        ''' <remarks></remarks>
        Public Shared ReadOnly Property RutaDelEnsamblado As String
            Get
                '---- Compruebo si es la primera vez que pregunto 
                If String.IsNullOrWhiteSpace(campoRutaDelEnsamblado) Then
                    ' GetCurrentMethod().Module is the module that contains this getter, so the
                    ' folder is the one holding this library's file.
                    Try
                        '-- Es la primera vez que paso por aquí 
                        Dim rutaNombreEnsamblado = Reflection.MethodBase.GetCurrentMethod().Module.FullyQualifiedName
                        Dim laRuta As String

                        laRuta = Path.GetDirectoryName(rutaNombreEnsamblado)

                        '-- obtenemos la ruta del ensamblado
                        If (laRuta.EndsWith(Path.DirectorySeparatorChar) = False AndAlso
                        laRuta.EndsWith(Path.AltDirectorySeparatorChar) = False) Then
                            ' Guarantees a trailing separator, e.g. "C:\App" becomes "C:\App\".
                            laRuta = $"{laRuta}{Path.DirectorySeparatorChar}"
                        End If

                        campoRutaDelEnsamblado = laRuta
                    Catch ex As Exception
                        ' Failure caches an empty string. Because the check above uses
                        ' IsNullOrWhiteSpace, the next read tries again.
                        campoRutaDelEnsamblado = String.Empty
                    End Try
                End If
                Return campoRutaDelEnsamblado
            End Get
        End Property
        Private campoRutaRelativaDelFicheroLocal As String
        ''' <summary>
        ''' Es la ruta relativa del Fichero Local.
        ''' 
        ''' La ruta relativa es completamente 
        ''' equivalente a la ruta del ensamblado. 
        ''' 
        ''' Si se pone algo en esta propiedad se puede
        ''' cambiar por ejemplo: Si el parámetro empezara
        ''' por '\' se le quita para que sea relativa
        ''' 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RutaRelativaDelFicheroLocal As String
            Get
                Return campoRutaRelativaDelFicheroLocal
            End Get
            Set(value As String)
                ' Null or blank input is stored as an empty string, never as Nothing.
                If String.IsNullOrWhiteSpace(value) Then
                    campoRutaRelativaDelFicheroLocal = String.Empty
                    Exit Property
                End If
                '---- Evalúo si hay que quitar el separador Inicial 
                If (value.StartsWith(Path.DirectorySeparatorChar) = True OrElse
                value.StartsWith(Path.AltDirectorySeparatorChar)) Then
                    ' Only the first character is removed: "\docs\a.html" becomes "docs\a.html",
                    ' while a value that starts with two separators keeps one.
                    value = value.Remove(0, 1)
                End If

                '--- Asigno el valor (Si fuera diferente)
                If String.Equals(campoRutaRelativaDelFicheroLocal.ToUpper,
                         value.ToUpper) = False Then
                    campoRutaRelativaDelFicheroLocal = value
                End If
            End Set
        End Property
        Private campoRutaAbsolutaCalculadaDelFicheroLocal As String
        ''' <summary>
        ''' Una vez totalmente calculado tenemos la ruta
        ''' 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RutaAbsolutaCalculadaDelFicheroLocal As String
            Get
                ' Stays empty until ExecuteOperacion has run with a non-empty relative path.
                Return campoRutaAbsolutaCalculadaDelFicheroLocal
            End Get
        End Property

        ''' <summary>
        ''' Protected, so outside code creates instances through CreateNew, Create or the public
        ''' constructor.
        ''' </summary>
        Protected Sub New()
            campoRutaDelEnsamblado = String.Empty
            campoRutaRelativaDelFicheroLocal = String.Empty
            campoRutaAbsolutaCalculadaDelFicheroLocal = String.Empty
        End Sub
        Public Shared Function CreateNew() As WpfLanzarUnFicheroLocalCqs
            Dim myNewObj = New WpfLanzarUnFicheroLocalCqs
            Return myNewObj
        End Function

        Public Shared Function Create(ByVal paramRutaRelativaDelFicheroLocal As String) As WpfLanzarUnFicheroLocalCqs
            ' The object initializer goes through the property setter, so the leading separator is
            ' stripped here as well.
            Dim myNewObj = New WpfLanzarUnFicheroLocalCqs With {.RutaRelativaDelFicheroLocal = paramRutaRelativaDelFicheroLocal}
            Return myNewObj
        End Function
        Public Sub New(ByVal paramRutaRelativaDelFicheroLocal As String)
            ' Runs the parameterless constructor first so the field is empty, not Nothing, before
            ' the setter calls ToUpper on it.
            MyClass.New()
            RutaRelativaDelFicheroLocal = paramRutaRelativaDelFicheroLocal
        End Sub
        ''' <summary>
        ''' Tarea privada que lanza un fichero local 
        ''' en el navegador por defecto.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LanzarUnFicheroLocal()
            '---- Obtenemos el valor de la ruta relativa 
            If String.IsNullOrWhiteSpace(RutaRelativaDelFicheroLocal) = True Then
                ' An empty path launches nothing and raises no error.
                Exit Sub
            End If


            Dim unFichero As String
            unFichero = RutaRelativaDelFicheroLocal

            '---- Leo la ruta del ensamblado
            Dim RutaDelEnsambladoVieja = RutaDelEnsamblado
            Try

                '----- Super Importantisimo 
                '----- Si Combino Path.Combine(AAA, "\CCC) => "CCC
                '----- Si combino Path.combine(aaa,"CCC) => AAA\CCC

                '---- Leo la ruta completa 
                Dim nuevaRuta As New Uri(Path.Combine(RutaDelEnsambladoVieja, unFichero),
                                     UriKind.RelativeOrAbsolute)
                '--- La asigno la propiedad que recoge .... 
                campoRutaAbsolutaCalculadaDelFicheroLocal = nuevaRuta.LocalPath
                '---- Lanzo el fichero
                Using send = New Util.Command.InternetProcessStartUrlCommnad()
                    send.Execute(nuevaRuta.AbsoluteUri)
                End Using
            Catch ex As Exception
                ' Throw without an argument keeps the original stack trace.
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' CanExecuteChanged interface 
        '''  
        ''' </summary>
        ''' <remarks></remarks>
        Public Event CanExecuteChanged As EventHandler


        ''' <summary>
        ''' Método protegido QUE NADIE consume directamente
        ''' 
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Friend Sub OnCanExecuteChanged(sender As Object, e As EventArgs)
            '--- Si no está suscrito a Nothing Lanzo el evento de Cambios 
            '    como agumentos sencillos (No explico cuales han sido los cambios 
            '    solo aviso que APRENDA a Llamarme a ver si hay algún cambio.
            RaiseEvent CanExecuteChanged(sender, e)
        End Sub
        ''' <summary>
        ''' Método protegido QUE NADIE consume directamente
        ''' 
        ''' </summary>
        ''' <remarks></remarks>
        Protected Friend Sub OnCanExecuteChanged()
            '--- Si no está suscrito a Nothing Lanzo el evento de Cambios 
            '    como agumentos sencillos (No explico cuales han sido los cambios 
            '    solo aviso que APRENDA a Llamarme a ver si hay algún cambio.
            RaiseEvent CanExecuteChanged(Me, New EventArgs())
        End Sub

        ''' <summary>
        ''' Este valor solo altera el evento:
        ''' CanExecuteChanged
        ''' </summary>
        ''' <remarks></remarks>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Esta función nos devuelve el Valor de 
        ''' CanExecute
        ''' 
        ''' Es una propiedad PURA. Es TOTALMENTE equivalente a una propiedad 
        ''' de Lectura pura
        ''' 
        ''' CAMBIO: No va a modificar en ningún momento
        '''         '_canExecuteAnterior
        '''         el valor de Este valor solo modificará el comportamiento
        '''         del evento: CanExecuteChanged
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CanExecute() As Boolean
            '---- Inicialmente verdadero
            Dim CoExistente As Boolean = True

            If String.IsNullOrWhiteSpace(RutaRelativaDelFicheroLocal) Then
                CoExistente = False
            End If
            ' The event fires only when the result differs from the previous call. The stored
            ' value starts as True, so the first call on an object with an empty path raises it.
            If Object.Equals(Me.campoCanExecuteAnterior, CoExistente) = False Then
                Me.campoCanExecuteAnterior = CoExistente
                OnCanExecuteChanged()
            End If
            Return CoExistente
        End Function

        ''' <summary>
        ''' Exceptions from the launch reach the caller unchanged.
        ''' </summary>
        Public Sub ExecuteOperacion()
            '----- NUNCA olvidar ésto.
            Try
                LanzarUnFicheroLocal()
            Catch ex As Exception
                '----- Según las reglas .. La pasamos al consumidor
                Throw
            End Try
        End Sub
#Region "IDisposable Support"
        ''' <summary>
        ''' Lee el Valor de la Propiedad 'IsDisposed'
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property
        ''' <summary>
        ''' Indica si la clase ya ha sido desechada
        ''' </summary>
        ''' <remarks></remarks>
        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

        ''' <summary>
        ''' Método AUXILIAR para desechar la Clase.
        ''' Permite contolar - los objetos cedidos
        ''' las interfaces cedidas y otras excetuaciones
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            'RECORDAR QUE ES UNA CLASE AUXILIAR. 
            '---- Evaluo si ya está desechado
            If campoDisposedValue Then Exit Sub
            '---- Es mi primera vez -- Me están llamando 
            If paramQuienMeLLama = True Then
                '----- Indico que me han libararo de datos
                campoDisposedValue = True
                '----------- LIBERANDO recurso propios -------
                '------- Las variables de la clase son 
                '------- todas de tipo cadena. Las paso a nothing 
                '------- de forma que la dejo tal cual la dejó el Sistema 
                campoRutaDelEnsamblado = Nothing
                ' The shared assembly path, cleared just above, affects every instance, and the
                ' getter rebuilds it on the next read. With the relative path now Nothing, setting
                ' RutaRelativaDelFicheroLocal to a non-blank value throws.
                campoRutaRelativaDelFicheroLocal = Nothing
                campoRutaAbsolutaCalculadaDelFicheroLocal = Nothing
            Else
            End If
        End Sub

        ''' <summary>
        ''' Si el Manager utilizase un Objeto que fuera IDisposable
        ''' aquí se se desecharía ese Objetivo en caso de haberlo utilizado 
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza Dispose(disposing As Boolean) arriba en el método.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region


    End Class
End Namespace
