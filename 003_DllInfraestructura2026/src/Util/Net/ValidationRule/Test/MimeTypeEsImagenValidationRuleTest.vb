Imports System
Imports System.IO

Namespace Util.Net.ValidationRule.Test
''' <summary>
''' Pruebas de la clase que comprueba si un fichero corresponde a una imagen
''' </summary>    
Friend Class MimeTypeEsImagenValidationRuleTest
#Region "Test"
    ''' <summary>
    ''' Comprueba que funciona la clase
    ''' </summary>    
    Public Shared Function Test() As String
        ' The paths need not exist, because only the extension is examined. The report therefore
        ' does not depend on what is on disk.
        Using strWriter As New StringWriter
            Dim rstTest As String

            ' Nothing exercises the ArgumentNullException path of the FileInfo overload.
            rstTest = AuxTest(paramFichero:=Nothing)
            strWriter.WriteLine(rstTest)


            ' The file does not exist but has an image extension.
            Dim nombre As String = "F:\PruebasClaseImage\noExiste.JPG"
            Dim FicheroPrueba As New System.IO.FileInfo(nombre)

            rstTest = AuxTest(paramFichero:=FicheroPrueba)
            strWriter.WriteLine(rstTest)

            'Compruebo un nombre de fichero que no tiene extensión
            nombre = "F:\PruebasClaseImage\SinExtension"
            FicheroPrueba = New System.IO.FileInfo(nombre)

            rstTest = AuxTest(paramFichero:=FicheroPrueba)
            strWriter.WriteLine(rstTest)

            'Tengo una extensión que no esta registrada en la clase MimeType
            nombre = "F:\PruebasClaseImage\noRegistrada.xxx"
            FicheroPrueba = New System.IO.FileInfo(nombre)

            rstTest = AuxTest(paramFichero:=FicheroPrueba)
            strWriter.WriteLine(rstTest)

            'Compruebo un nombre de imagen (Directamente con el MimeType nos quitaria los documentos de imagen)
            nombre = "F:\PruebasClaseImage\Imagen01.JPG"
            FicheroPrueba = New System.IO.FileInfo(nombre)

            rstTest = AuxTest(paramFichero:=FicheroPrueba)
            strWriter.WriteLine(rstTest)

            'Compruebo un nombre de imagen (Directamente con el MimeType nos quitaria los documentos de imagen)
            nombre = "F:\PruebasClaseImage\LicenciaCreativeCommon.png"
            FicheroPrueba = New System.IO.FileInfo(nombre)

            rstTest = AuxTest(paramFichero:=FicheroPrueba)
            strWriter.WriteLine(rstTest)

            'Compruebo un nombre de documento (Directamente con el MimeType nos quitaria los documentos de imagen)            
            nombre = "F:\PruebasClaseImage\books.xml"
            ' This is a document extension, so the result is expected to be "not an image".
            FicheroPrueba = New System.IO.FileInfo(nombre)

            rstTest = AuxTest(paramFichero:=FicheroPrueba)
            strWriter.WriteLine(rstTest)


            strWriter.Flush()
            Return strWriter.ToString()
        End Using
    End Function

    ''' <summary>
    ''' A new rule is created for each call, so no result carries over between cases. Only the
    ''' message is returned, not a pass or fail verdict.
    ''' </summary>
    Private Shared Function AuxTest(ByVal paramFichero As System.IO.FileInfo) As String

        Using strWriter As New StringWriter
            Dim ClaseImagen As Global.Dll_Infraestructura2026.Util.Net.ValidationRule.MimeTypeEsImagenValidationRule
            ClaseImagen = New MimeTypeEsImagenValidationRule

            Dim rst As ValidationResult2026
            rst = ClaseImagen.Validate(paramFichero)
            strWriter.Write(rst.ErrorContent.ToString())

            strWriter.Flush()
            Return strWriter.ToString()
        End Using
    End Function
#End Region
End Class
End Namespace
