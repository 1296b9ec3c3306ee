Namespace Util.IO

  ''' <summary>
  ''' Grabar en disco un texto completo en un fichero; gemela de <see cref="FileLoadTxtCqs2024"/>.
  ''' El fichero se crea o se machaca entero. La carpeta debe existir (la crean los llamadores).
  ''' </summary>
  Public Class FileSaveTxtCqs2024
    Implements IFileSaveTxtCqs

#Region " Eventos "

    Public Event NombreFicheroChanged As EventHandler(Of EventArgs) Implements IFileSaveTxtCqs.NombreFicheroChanged
    Public Event CanExecuteChanged As EventHandler Implements IFileSaveTxtCqs.CanExecuteChanged

#End Region

#Region " Propiedades públicas "

    Private campoNombreFicheroFI As System.IO.FileInfo
    ''' <summary>
    ''' Como en la gemela: nunca comparte el FileInfo con el llamador, y NombreFicheroChanged salta
    ''' cuando llega otra ruta (no al poner Nothing).
    ''' </summary>
    Public Property ValorEntradaNombreFicheroFI As System.IO.FileInfo Implements IFileSaveTxtCqs.ValorEntradaNombreFicheroFI
      Get
        If Me.campoNombreFicheroFI Is Nothing Then Return Nothing
        Return New System.IO.FileInfo(Me.campoNombreFicheroFI.FullName)
      End Get
      Set(paramValor As System.IO.FileInfo)
        If paramValor Is Nothing Then
          Me.campoNombreFicheroFI = Nothing
        ElseIf Me.campoNombreFicheroFI Is Nothing OrElse Not String.Equals(Me.campoNombreFicheroFI.FullName, paramValor.FullName) Then
          Me.campoNombreFicheroFI = New System.IO.FileInfo(paramValor.FullName)
          RaiseEvent NombreFicheroChanged(Me, New EventArgs)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Texto que se graba en disco.
    ''' </summary>
    Public Property ValorEntradaTextoQueSeGraba As String Implements IFileSaveTxtCqs.ValorEntradaTextoQueSeGraba

    ''' <summary>
    ''' Codificación con la que se graba el texto; por defecto Encoding.Default (UTF-8 sin BOM en .NET).
    ''' </summary>
    Public Property Codificacion As System.Text.Encoding Implements IFileSaveTxtCqs.Codificacion

#End Region

#Region " Constructores "

    Public Sub New()
      Me.Codificacion = System.Text.Encoding.Default
    End Sub

#End Region

#Region " ICommand "

    Private campoCanExecuteAnterior As Boolean = True

    ''' <summary>
    ''' Se puede grabar con un fichero y una codificación; CanExecuteChanged salta cuando la
    ''' respuesta cambia respecto a la última publicada.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements IFileSaveTxtCqs.CanExecute
      Dim auxCanExecute As Boolean = Me.campoNombreFicheroFI IsNot Nothing AndAlso Me.Codificacion IsNot Nothing
      If Me.campoCanExecuteAnterior <> auxCanExecute Then
        Me.campoCanExecuteAnterior = auxCanExecute
        RaiseEvent CanExecuteChanged(Me, New EventArgs)
      End If
      Return auxCanExecute
    End Function

    ''' <summary>
    ''' TRABAJO: graba ValorEntradaTextoQueSeGraba en ValorEntradaNombreFicheroFI. Si no se puede
    ''' ejecutar, o falla la grabación, lanza <see cref="FileSaveException"/>.
    ''' </summary>
    Public Sub ExecuteTrabajo() Implements IFileSaveTxtCqs.ExecuteTrabajo
      If Not Me.CanExecute() Then
        Throw New FileSaveException(Me.ValorEntradaNombreFicheroFI, Me.ValorEntradaTextoQueSeGraba, Me.Codificacion,
                                    "No se puede ejecutar: falta el nombre del fichero o la codificación", Nothing)
      End If
      Me.ExecuteSaveFile()
    End Sub

#End Region

#Region " Grabar, modo síncrono "

    Public Sub ExecuteSaveFile() Implements IFileSaveTxtCqs.ExecuteSaveFile
      Me.ExecuteSaveFile(Me.ValorEntradaNombreFicheroFI, Me.ValorEntradaTextoQueSeGraba, Me.Codificacion)
    End Sub

    Public Sub ExecuteSaveFile(paramNombreFicheroFileInfo As System.IO.FileInfo, paramTextoQueSeGrabaEnDisco As String) Implements IFileSaveTxtCqs.ExecuteSaveFile
      Me.ExecuteSaveFile(paramNombreFicheroFileInfo, paramTextoQueSeGrabaEnDisco, Me.Codificacion)
    End Sub

    ''' <summary>
    ''' Crea o machaca el fichero con el texto (Nothing graba un fichero vacío). Tras grabar, las
    ''' propiedades de entrada quedan con el fichero y el texto grabados.
    ''' </summary>
    Public Sub ExecuteSaveFile(paramNombreFicheroFileInfo As System.IO.FileInfo, paramTextoQueSeGrabaEnDisco As String, paramCodificacion As System.Text.Encoding) Implements IFileSaveTxtCqs.ExecuteSaveFile
      ControlParametros(paramNombreFicheroFileInfo, paramTextoQueSeGrabaEnDisco, paramCodificacion)
      Try
        Using fsFichero As New System.IO.FileStream(paramNombreFicheroFileInfo.FullName, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
          Using streamDeWriter As New System.IO.StreamWriter(fsFichero, paramCodificacion)
            streamDeWriter.Write(paramTextoQueSeGrabaEnDisco)
          End Using
        End Using
      Catch ex As Exception
        Throw New FileSaveException(paramNombreFicheroFileInfo, paramTextoQueSeGrabaEnDisco, paramCodificacion, ex.Message, ex)
      End Try
      Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
      Me.ValorEntradaTextoQueSeGraba = paramTextoQueSeGrabaEnDisco
    End Sub

    Private Shared Sub ControlParametros(paramNombreFicheroFileInfo As System.IO.FileInfo, paramTextoQueSeGrabaEnDisco As String, paramCodificacion As System.Text.Encoding)
      If paramNombreFicheroFileInfo Is Nothing OrElse paramCodificacion Is Nothing Then
        Throw New FileSaveException(paramNombreFicheroFileInfo, paramTextoQueSeGrabaEnDisco, paramCodificacion, "Los parámetros de entrada no pasan el control",
                                    New ArgumentNullException(If(paramNombreFicheroFileInfo Is Nothing, NameOf(paramNombreFicheroFileInfo), NameOf(paramCodificacion))))
      End If
    End Sub

#End Region

#Region " Grabar, modo asíncrono "

    Public Function ExecuteSaveFileAsync() As System.Threading.Tasks.Task Implements IFileSaveTxtCqs.ExecuteSaveFileAsync
      Return Me.ExecuteSaveFileAsync(Me.ValorEntradaNombreFicheroFI, Me.ValorEntradaTextoQueSeGraba, Me.Codificacion)
    End Function

    Public Function ExecuteSaveFileAsync(paramNombreFicheroFileInfo As System.IO.FileInfo, paramTextoQueSeGrabaEnDisco As String) As System.Threading.Tasks.Task Implements IFileSaveTxtCqs.ExecuteSaveFileAsync
      Return Me.ExecuteSaveFileAsync(paramNombreFicheroFileInfo, paramTextoQueSeGrabaEnDisco, Me.Codificacion)
    End Function

    ''' <summary>
    ''' Igual que ExecuteSaveFile; los errores llegan por la Task al esperarla.
    ''' </summary>
    Public Async Function ExecuteSaveFileAsync(paramNombreFicheroFileInfo As System.IO.FileInfo, paramTextoQueSeGrabaEnDisco As String, paramCodificacion As System.Text.Encoding) As System.Threading.Tasks.Task Implements IFileSaveTxtCqs.ExecuteSaveFileAsync
      ControlParametros(paramNombreFicheroFileInfo, paramTextoQueSeGrabaEnDisco, paramCodificacion)
      Try
        Using fsFichero As New System.IO.FileStream(paramNombreFicheroFileInfo.FullName, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
          Using streamDeWriter As New System.IO.StreamWriter(fsFichero, paramCodificacion)
            Await streamDeWriter.WriteAsync(paramTextoQueSeGrabaEnDisco)
          End Using
        End Using
      Catch ex As Exception
        Throw New FileSaveException(paramNombreFicheroFileInfo, paramTextoQueSeGrabaEnDisco, paramCodificacion, ex.Message, ex)
      End Try
      Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
      Me.ValorEntradaTextoQueSeGraba = paramTextoQueSeGrabaEnDisco
    End Function

#End Region

#Region " IDisposable "

    Private campoDisposedValue As Boolean

    Public ReadOnly Property IsDisposed As Boolean Implements IFileSaveTxtCqs.IsDisposed
      Get
        Return Me.campoDisposedValue
      End Get
    End Property

    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
      If Not Me.campoDisposedValue AndAlso paramQuienMeLLama Then
        Me.campoDisposedValue = True
        Me.campoNombreFicheroFI = Nothing
        Me.ValorEntradaTextoQueSeGraba = Nothing
        Me.Codificacion = Nothing
      End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#End Region

  End Class

End Namespace
