Imports System.IO

Namespace Util.IO

    ''' <summary>
    ''' Interface para implementar el objeto 
    ''' Su rol es : Cargar un fichero de disco completo como un string
    ''' </summary>
    ''' <remarks>
    ''' Creada : 31/03/2025
    ''' Modificada : 04/01/2024 // 06/01/2025 // 31/03/2025
    ''' - 01) INTERFACE DE LECTURA DE FICHERO
    ''' - -----------------------------------------------
    ''' - Version asíncrona y síncrona
    ''' - IMplementa interface CQS (no retorno vuelta en los métodos)
    ''' - Es decir que en lugar de una función retornando el valor, es un método void que retronar A UNA PROPIEDAD 
    ''' - Implementa interface de estado Dispose, de cambio de valor de la propiedad que contiene el valor a buscar y de Cambio de valor de la Salida :D
    ''' </remarks>
    Public Interface IFileLoadTxtCqs

        Event NombreFicheroChanged As EventHandler(Of EventArgs)
        Event CanExecuteChanged As EventHandler ' Para Interface [ICommand]
        ''' <summary>
        ''' Unlike IFileSaveTxtCqs, this interface does not inherit IDisposable, so Dispose and
        ''' IsDisposed are declared here and a Using block cannot take a variable of this type.
        ''' </summary>
        ReadOnly Property IsDisposed As Boolean

        ''' <summary>
        ''' Propiedad de entrada para recibir todos los valores necesarios
        ''' </summary>
        ''' <remarks>No poner validación de datos</remarks>
        Property Codificacion As Text.Encoding
        ''' <summary>
        ''' File that ExecuteTrabajo reads, decoded with Codificacion, before the text lands in
        ''' ValorSalidaTextoLeidoDelFichero.
        ''' </summary>
        Property ValorEntradaNombreFicheroFI As FileInfo

        ''' <summary>
        ''' Propiedad de retorno de todos los valores de salida
        ''' </summary>
        ''' <remarks>No poner validación de datos</remarks>
        Property ValorSalidaTextoLeidoDelFichero As String

        Sub Dispose()
        ''' <summary>
        ''' Método que implementa el proceso principal del objeto
        ''' </summary>
        ''' <remarks>El código que proceso delante de este único método</remarks>
        Sub ExecuteTrabajo()
        ''' <summary>
        ''' Reports whether ExecuteTrabajo may run, following the ICommand pattern together with
        ''' CanExecuteChanged.
        ''' </summary>
        Function CanExecute() As Boolean
        ''' <summary>
        ''' Direct alternative to the CQS path: it returns the text instead of storing it, and
        ''' this overload leaves the encoding to the implementation.
        ''' </summary>
        Function LoadFile(paramNombreFicheroFileInfo As FileInfo) As String
        Function LoadFile(paramNombreFicheroFileInfo As FileInfo, paramCodificacion As System.Text.Encoding) As String
        ''' <summary>
        ''' The asynchronous forms return Task(Of String); the caller awaits them to get the
        ''' text.
        ''' </summary>
        Function LoadFileAsync(paramNombreFicheroFileInfo As FileInfo) As Task(Of String)
        Function LoadFileAsync(paramNombreFicheroFileInfo As FileInfo, paramCodificacion As System.Text.Encoding) As Task(Of String)


    End Interface
End Namespace
