Imports System.IO

Imports Dll_Infraestructura2026.Util.Extension

Namespace Util.NomFic
''' <summary>
''' Adds accessors over NombreFicheroFI. They read it without a null check, so a file must be held
''' before calling them. This includes FullName, which hides the base property that returns
''' String.Empty.
''' </summary>
Public Class UtilFichero
    Inherits UnFicheroFI

#Region "Constructores y otras sobrecargas"
    ''' <summary>
    ''' The implicit base constructor has already run Reset. The file is already Nothing, so this
    ''' assignment raises no event.
    ''' </summary>
    Protected Sub New()
        Me.NombreFicheroFI = Nothing
    End Sub

    Public Sub New(ByVal paramNombreFicheroFileInfo As FileInfo)
        MyBase.New(paramNombreFicheroFileInfo)
    End Sub

    ''' <summary>
    ''' Hides the base factory so the result is typed as UtilFichero; UnFicheroFI.CreateNew still
    ''' returns the base type.
    ''' </summary>
    Public Shared Shadows Function CreateNew() As UtilFichero
        Dim resultado As UtilFichero = New UtilFichero
        Return resultado
    End Function

    Public Shared Shadows Function Create(ByVal paramNombreFicheroFileInfo As FileInfo) As UtilFichero
        Dim resultado As UtilFichero = New UtilFichero
        resultado.NombreFicheroFI = paramNombreFicheroFileInfo
        Return resultado
    End Function
#End Region

#Region "Ampliaciones a la clase UnFicheroFI"

    ''' Retorna la ruta completa del fichero (Directorio + Nombre del fichero + Extensión)
    Public Shadows Function FullName() As String

        'Directorio + Nombre del fichero + Extensión
        Return NombreFicheroFI.FullName

    End Function

    ''' Retorna la Ruta
    Public Function Ruta() As String

        Return NombreFicheroFI.DirectoryName

    End Function

    ''' Retorna el nombre del fichero y la extensión
    Public Function NombreMasExtension() As String

        Return NombreFicheroFI.Name

    End Function

    ''' Retorna La extensión de fichero con EL PUNTO antes de las tres letras reservadas para la extensión 
    Public Function ExtensionConPunto() As String

        Return NombreFicheroFI.Extension

    End Function

    ''' Retorna La extensión de fichero SIN EL PUNTO antes de las tres letras reservadas para la extensión
    Public Function ExtensionSinPunto() As String

        Dim resultado As String = NombreFicheroFI.Extension

        Return UtilExtension.ExtensionQuitarElPuntoInicial(resultado)

    End Function

    ''' <summary>
    ''' Devuelve el nombre del archivo de ruta especificada, omitiendo la extensión.
    ''' </summary>
    ''' <returns>
    ''' Si la última apariencia de un carácter de punto (.) en la cadena de ruta tiene lugar antes del 
    ''' último separador de directorio, el método retorna la cadena completa sin modificar.  Puede ser una cadena vacía.
    ''' Si el último punto está al principio del último nombre de directorio, el método retorna Empty.
    ''' En otro caso, el método retorna el nombre de archivo sin la última extensión.
    ''' </returns>
    Public Function FileNameWithoutExtension() As String

        ' Returns the same value as NombreSinExtension.
        Return Path.GetFileNameWithoutExtension(Me.NombreFicheroFI.FullName)

    End Function

    ''' <summary>
    ''' Devuelve el nombre del archivo de ruta especificada, omitiendo la extensión.
    ''' </summary>
    ''' <returns>
    ''' Si la última apariencia de un carácter de punto (.) en la cadena de ruta tiene lugar antes del 
    ''' último separador de directorio, el método retorna la cadena completa sin modificar.  Puede ser una cadena vacía.
    ''' Si el último punto está al principio del último nombre de directorio, el método retorna Empty.
    ''' En otro caso, el método retorna el nombre de archivo sin la última extensión.
    ''' </returns>
    Public Function NombreSinExtension() As String

        Return Path.GetFileNameWithoutExtension(Me.NombreFicheroFI.FullName)

    End Function

#End Region

#Region "Métodos de comparación compartidos"
    ''' <summary>
    ''' Compara dos nombres completos de archivos que contienen información de archivo y, a continuación, indica si son iguales
    ''' </summary>
    ''' <returns>
    ''' Devuelve TRUE si son iguales, en caso contrario FALSE.  
    ''' No distingue entre mayúsculas y minúsculas en el nombre, ruta o extensión.
    ''' Devuelve TRUE si el Primer Nombre de fichero y el Segundo Nombre de fichero son iguales.  Ambos con un valor [NOTHING]
    ''' </returns>
    Overloads Shared Function Equals(ByVal item1 As FileInfo, ByVal item2 As FileInfo) As Boolean

        ' Hides the base FileInfo overload and applies the same rule. FileInfo.FullName is already
        ' absolute, so the comparison is between full paths.
        Dim resultado As Boolean = False

        Try
            If item1 Is Nothing AndAlso item2 Is Nothing Then
                Return True
            ElseIf item1 Is Nothing AndAlso item2 IsNot Nothing Then
                Return False
            ElseIf item1 IsNot Nothing AndAlso item2 Is Nothing Then
                Return False
            End If

            resultado = String.Equals(item1.FullName, item2.FullName, StringComparison.OrdinalIgnoreCase)

        Catch ex As Exception

            'NOTA: No debería generar ninguna excepción ...
            resultado = False
        End Try

        Return resultado

    End Function

    ''' <summary>
    ''' Compara dos nombres completos de archivos que contienen información de archivo y, a continuación, indica si son iguales
    ''' </summary>
    ''' <returns>
    ''' Devuelve TRUE si son iguales, en caso contrario FALSE.  
    ''' No distingue entre mayúsculas y minúsculas en el nombre, ruta o extensión.
    ''' </returns>
    Overloads Shared Function Equals(ByVal item1 As FileInfo, ByVal item2 As String) As Boolean

        Dim resultado As Boolean = False

        Try

            ' A relative item2 is resolved against the current directory before comparing. A
            ' Nothing or empty item2 makes the constructor throw and the result is False, even
            ' when item1 is Nothing.
            Dim tmpItem2 As FileInfo = New FileInfo(fileName:=item2)

            resultado = UtilFichero.Equals(item1, tmpItem2)

        Catch ex As Exception

            'NOTA: No debería generar ninguna excepción ...
            resultado = False
        End Try

        Return resultado

    End Function

#End Region

End Class
End Namespace
