Imports System.IO

Namespace Util.IO

    ''' <summary>
    ''' Interface para implementar el objeto problema que nos ocupa
    ''' Su rol es : Grabar un fichero de texto a disco
    ''' </summary>
    ''' <remarks>
    ''' Creada : 07/08/2022
    ''' Modificada : 31/03/2025
    ''' - 01) SE CRA LA CLASE PARA GRABAR UN FICHERO A DISCO 
    ''' - 02) Creada la interface de SALVAR FICHEROS A DISCO (EN LUGAR DE GRABAR EN LUGAR DE SAVE)
    ''' - -----------------------------------------------
    ''' - Version asíncrona y síncrona
    ''' - IMplementa interface CQS (no retorno vuelta en los métodos)
    ''' - Es decir que en lugar de una función retornando el valor, es un método void que retronar A UNA PROPIEDAD 
    ''' - Implementa interface de estado Dispose, de cambio de valor de la propiedad que contiene el valor a buscar y de Cambio de valor de la Salida :D
    ''' </remarks>
    Public Interface IFileSaveTxtCqs
        Inherits IDisposable

        ''' <summary>
        ''' The interface inherits IDisposable, so a Using block can hold it;
        ''' NombreFicheroChanged signals a new ValorEntradaNombreFicheroFI.
        ''' </summary>
        Event NombreFicheroChanged As EventHandler(Of EventArgs)
        Event CanExecuteChanged As EventHandler ' Para Interface [ICommand]

        ''' <summary>
        ''' Target file and text for the parameterless ExecuteSaveFile and ExecuteTrabajo;
        ''' Codificacion chooses how the text is encoded.
        ''' </summary>
        Property Codificacion As Text.Encoding
        Property ValorEntradaNombreFicheroFI As FileInfo
        Property ValorEntradaTextoQueSeGraba As String

        ''' <summary>
        ''' Tells whether the save can run now; CanExecuteChanged announces when that may have
        ''' changed.
        ''' </summary>
        Function CanExecute() As Boolean
        ''' <summary>
        ''' Método que implementa el proceso principal del objeto
        ''' </summary>
        ''' <remarks>El código que proceso delante de este único método</remarks>
        Sub ExecuteTrabajo()
        ''' <summary>
        ''' Uses the three properties as input; the overloads below take the file and text
        ''' directly, with an optional encoding.
        ''' </summary>
        Sub ExecuteSaveFile()
        Sub ExecuteSaveFile(paramNombreFicheroFileInfo As FileInfo, paramTextoQueSeGrabaEnDisco As String)
        Sub ExecuteSaveFile(paramNombreFicheroFileInfo As FileInfo, paramTextoQueSeGrabaEnDisco As String, paramCodificacion As System.Text.Encoding)
        ''' <summary>
        ''' The Async forms return a Task with no value; awaiting it surfaces any exception from
        ''' the write.
        ''' </summary>
        Function ExecuteSaveFileAsync() As System.Threading.Tasks.Task
        Function ExecuteSaveFileAsync(paramNombreFicheroFileInfo As FileInfo, paramTextoQueSeGrabaEnDisco As String) As System.Threading.Tasks.Task
        Function ExecuteSaveFileAsync(paramNombreFicheroFileInfo As FileInfo, paramTextoQueSeGrabaEnDisco As String, paramCodificacion As System.Text.Encoding) As System.Threading.Tasks.Task

        ReadOnly Property IsDisposed As Boolean


    End Interface
End Namespace
