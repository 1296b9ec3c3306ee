Imports System.Globalization
Imports System.IO
Imports Dll_Infraestructura2026.Util.NomFic

Namespace Util.IO.Varios

    ''' <summary>
    ''' Trabajando con una Exception propia
    ''' Excepciones síncronas:
    '''   Los métodos síncronos notifican errores a través de excepciones. 
    '''   Existen muchas excepciones estandar integradas en el sistema. 
    '''   Utilizar la existente salvo en casos que probablemente requiera gestionar la excepción de forma distinta a todas las demás. 
    '''   Por ejemplo, se utilizarían excepciones distintas para tratar una entrada de usuario no válida y para intentar guardar un archivo 
    '''   que no se puede escribir. En el primer caso, puede que la aplicación simplemente indique al usuario que escriba de nuevo los datos. 
    '''   En el segundo, puede que sea necesario notificar al administrador del problema. 
    '''   Estas excepciones darían lugar a dos clases excepción, 
    '''   InvalidUserInputException and CannotSaveException.
    '''   Una buena regla general es que se debe tener que optar entre gestionarlas de forma distinta o 
    '''   notificarlas por separado. Si una excepción es lo verdaderamente anormal y necesita tomar medidas específicas, 
    '''   estaremos ante una candidata perfecta para una excepción personalizada.
    '''   Diseñar una clase de excepción que contenga la información relevante. 
    '''   Ejemplo: La clase FileNotFoundException tiene la propiedad FileName que almacena el nombre del archivo que no se puede encontrar.
    ''' </summary>
    ''' http://msdn.microsoft.com/es-es/library/ms229014.aspx
    <Serializable()>
    Public Class FileRenameException
        Inherits Exception

        Private campoNombreFicheroOriginal As NombreDeFichero2020
        Public Property NombreFicheroOriginal() As NombreDeFichero2020
            Get
                ' The getter hands out the result of Clone, never the field itself.
                Return campoNombreFicheroOriginal.Clone
            End Get
            Set(ByVal value As NombreDeFichero2020)
                ' Nothing is replaced by an empty instance from CreateNew. Otherwise the field is
                ' replaced only when the new value differs under NombreDeFichero2020.Equals.
                If value Is Nothing Then
                    campoNombreFicheroOriginal = NombreDeFichero2020.CreateNew
                Else
                    If NombreDeFichero2020.Equals(campoNombreFicheroOriginal, value) = False Then
                        campoNombreFicheroOriginal = value.Clone
                    End If
                End If
            End Set
        End Property

        Private campoNuevoNombreDeFichero As NombreDeFichero2020
        Public Property NuevoNombreDeFichero() As NombreDeFichero2020
            Get
                Return campoNuevoNombreDeFichero.Clone
            End Get
            Set(ByVal value As NombreDeFichero2020)
                If value Is Nothing Then
                    campoNuevoNombreDeFichero = NombreDeFichero2020.CreateNew
                Else
                    If NombreDeFichero2020.Equals(campoNuevoNombreDeFichero, value) = False Then
                        campoNuevoNombreDeFichero = value.Clone
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' ' Utilización de WriteLine en lugar de Write
        ''' https://stackoverflow.com/questions/13424520/streamwriter-newline
        ''' </summary>
        ''' <returns></returns>
        Private Shared Function ComponerMensajeERROR(ByVal paramNombreFicheroOriginal As NombreDeFichero2020, ByVal paramNuevoNombreDeFichero As NombreDeFichero2020, ByVal paramMessageDeError As String, ByVal paramExcepcion As Exception) As String

            ' Shared because it runs inside the MyBase.New call, before the instance exists.
            ' Exception.Message can only be set through the base constructor. Null or empty names
            ' and a blank user message are replaced by fixed placeholder lines.
            Dim textoFinal As String
            Using stringWriter As New StringWriter(CultureInfo.CurrentCulture)
                stringWriter.WriteLine("----")
                stringWriter.WriteLine("Error [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                ' "{0,-16}" left-aligns the label in 16 characters. "F" gives the full date and
                ' time pattern of the current culture.
                stringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                stringWriter.WriteLine("ERROR al realizarse el cambio de nombres (rename) de ficheros.")
                stringWriter.WriteLine("FileRenameCqs2021.Rename(Original, Nuevo)")
                stringWriter.WriteLine("----")
                stringWriter.WriteLine("Valores de trabajo de la clase")
                If paramNombreFicheroOriginal Is Nothing OrElse paramNombreFicheroOriginal.IsEmpty = True Then
                    stringWriter.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
                Else
                    stringWriter.WriteLine("Nombre original [{0}]", paramNombreFicheroOriginal.FullName)
                End If
                If paramNuevoNombreDeFichero Is Nothing OrElse paramNuevoNombreDeFichero.IsEmpty = True Then
                    stringWriter.WriteLine("Nombre nuevo [{0}]", "Nombre de destino tiene un valor NULL")
                Else
                    stringWriter.WriteLine("Nombre nuevo [{0}]", paramNuevoNombreDeFichero.FullName)
                End If

                stringWriter.WriteLine("----")
                If String.IsNullOrWhiteSpace(paramMessageDeError) = False Then
                    stringWriter.WriteLine("Mensaje de error:")
                    stringWriter.WriteLine(paramMessageDeError)
                Else
                    stringWriter.WriteLine("Sin mensaje de error del usuario")
                End If

                stringWriter.WriteLine("----")
                If paramExcepcion IsNot Nothing Then
                    stringWriter.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType Is Nothing Then
                        stringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        stringWriter.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If

                    stringWriter.WriteLine("Message del sistema:")
                    stringWriter.WriteLine("{0}", paramExcepcion.Message)
                Else
                    stringWriter.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If
                stringWriter.WriteLine("/ Eof")
                stringWriter.Flush()
                textoFinal = stringWriter.ToString()
            End Using
            Return textoFinal
        End Function

        ''' <summary>
        ''' Evitamos que puedan crear una instancia vacía 
        ''' </summary>
        Protected Sub New()
            ' Both names start as empty instances rather than Nothing.
            MyBase.New("Se ha producido un error al cambiar de nombre un fichero")
            Me.NombreFicheroOriginal = NombreDeFichero2020.CreateNew
            Me.NuevoNombreDeFichero = NombreDeFichero2020.CreateNew
        End Sub


        Public Sub New(ByVal paramNombreFicheroOriginal As NombreDeFichero2020, ByVal paramNuevoNombreDeFichero As NombreDeFichero2020, ByVal paramMessageDeError As String, ByVal paramExcepcion As Exception)
            ' The message is fixed at construction. Changing the name properties later does not
            ' update Message.
            MyBase.New(ComponerMensajeERROR(paramNombreFicheroOriginal, paramNuevoNombreDeFichero, paramMessageDeError, paramExcepcion), paramExcepcion)
            Me.NombreFicheroOriginal = paramNombreFicheroOriginal
            Me.NuevoNombreDeFichero = paramNuevoNombreDeFichero
        End Sub

        Public Sub New(ByVal paramInnerException As Exception)
            ' paramInnerException must not be Nothing, because its Message is read here. Both
            ' names start as empty instances rather than Nothing.
            MyBase.New(ComponerMensajeERROR(Nothing, Nothing, paramInnerException.Message, paramInnerException), paramInnerException)
            Me.NombreFicheroOriginal = NombreDeFichero2020.CreateNew
            Me.NuevoNombreDeFichero = NombreDeFichero2020.CreateNew
        End Sub

    End Class
End Namespace
