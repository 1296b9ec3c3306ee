Namespace Util.IO.Varios

  ''' <summary>
  ''' Base de los comandos que trabajan con dos ficheros, el viejo (origen) y el nuevo (destino):
  ''' FileCopy2024Cqs, FileCopy2024Cqs_Bak y FileRename2024Cqs. El resultado de Validate y del
  ''' trabajo queda en ResultadoValidacion, heredado de ImplementacionValidationResult.
  ''' </summary>
  Public Class UnaParejaFicherosFI
    Inherits Util.Interfaces.ImplementacionValidationResult

    Public Property FicheroViejoFI As System.IO.FileInfo
    Public Property FicheroNuevoFI As System.IO.FileInfo

    ''' <summary>
    ''' Sin ficheros y con el resultado en estado Reset (no válido) hasta que se llame a Validate.
    ''' </summary>
    Protected Sub New()
      MyBase.New()
    End Sub

    Public Sub New(paramFicheroViejoFI As System.IO.FileInfo, paramFicheroNuevoFI As System.IO.FileInfo)
      MyBase.New()
      Me.FicheroViejoFI = paramFicheroViejoFI
      Me.FicheroNuevoFI = paramFicheroNuevoFI
    End Sub

    ''' <summary>
    ''' La pareja vale cuando tiene los dos ficheros y el viejo existe en el disco. El resultado
    ''' queda guardado y también se devuelve.
    ''' </summary>
    Public Function Validate() As ValidationResult2026
      Dim errores As New List(Of String)
      If Me.FicheroViejoFI Is Nothing Then
        errores.Add("El fichero VIEJO tiene un valor null")
      ElseIf Not System.IO.File.Exists(Me.FicheroViejoFI.FullName) Then
        errores.Add("El fichero VIEJO no existe en el disco")
      End If
      If Me.FicheroNuevoFI Is Nothing Then
        errores.Add("El fichero NUEVO tiene un valor null")
      End If
      errores.Add(Me.ToInforme())
      Me.SetResultadoValidacion = New ValidationResult2026(errores.Count = 1, String.Join(Environment.NewLine, errores))
      Return Me.ResultadoValidacion
    End Function

    ''' <summary>
    ''' Informe con la clase y los nombres completos de los dos ficheros.
    ''' </summary>
    Public Function ToInforme() As String
      Using sw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
        sw.WriteLine("Clase.. [{0}]", Me.GetType().Name)
        sw.WriteLine(" Viejo... [{0}]", If(Me.FicheroViejoFI Is Nothing, "NULL", Me.FicheroViejoFI.FullName))
        sw.WriteLine(" Nuevo... [{0}]", If(Me.FicheroNuevoFI Is Nothing, "NULL", Me.FicheroNuevoFI.FullName))
        sw.Flush()
        Return sw.ToString()
      End Using
    End Function

  End Class

End Namespace
