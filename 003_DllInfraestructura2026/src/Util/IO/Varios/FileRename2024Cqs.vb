Imports Dll_Infraestructura2026.Util.IO
Imports Dll_Infraestructura2026.Util.IO.Internal
Imports System.IO
Imports Dll_Infraestructura2026.Util.NomFic
Namespace Util.IO.Varios

    ''' <summary>
    ''' Renombrar un fichero por otro nombre. Lo hacemos enseguida y garantizamos que se territorial=False
    ''' Con esa garantia podemos hacer una copia de seguridad territotial
    ''' </summary>
    Public Class FileRename2024Cqs
        Inherits UnaParejaFicherosFI


        Public ReadOnly Property Key() As String
            Get
                ' Always yields the declaring type name, "FileRename2024Cqs". It is used only to
                ' label the failure report.
                Return System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name
            End Get
        End Property


        ' ------------ Implementación patrón Factory --------------
        ' ------------ constructor vacio protegido ----------------

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Shared Function CreateNew() As FileRename2024Cqs
            Dim nuevaInstancia As FileRename2024Cqs
            nuevaInstancia = New FileRename2024Cqs
            Return nuevaInstancia
        End Function
        ' ------------ Implementación patrón Factory --------------

        ''' <summary>
        ''' Ejecuta la orden de Trabajo.
        ''' La única salida de datos: Result.Message  lleva cualquier error interior qu etuviera
        ''' </summary>
        Public Sub ExecuteTrabajo()
            ' When validation fails no rename is attempted. The outcome is an invalid result
            ' carrying a report plus ToInforme().
            If Me.IsValid Then
                ProcesoCambioNombre()
            Else
                Dim resultado As String
                Using stringWriter As New StringWriter
                    stringWriter.WriteLine("PROBLEMAS")
                    stringWriter.WriteLine("Clase.. [{0}]", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                    stringWriter.WriteLine("Función [{0}]", System.Reflection.MethodInfo.GetCurrentMethod.Name)
                    stringWriter.WriteLine("Proceso de copia de ficheros [{0}]", Me.Key)
                    stringWriter.WriteLine("Los datos necesarios para realizar una copia de ficheros no son correctos")
                    stringWriter.WriteLine("Proceso de validación ha dado [False]")
                    stringWriter.WriteLine(Me.ToInforme())
                    stringWriter.Flush()
                    resultado = stringWriter.ToString()
                End Using
                Me.SetResultadoValidacion = New ValidationResult2026(False, resultado)
            End If
        End Sub


        ''' <summary>
        ''' Every exception from the rename is caught and turned into an invalid result holding only
        ''' ex.Message. Nothing propagates to the caller.
        ''' </summary>
        Private Function ProcesoCambioNombre() As ValidationResult2026

            Dim textoFinal As String
            Dim resultado As ValidationResult2026

            Try
                ' Forzar a que relea los datos del Fichero de entrada
                Me.FicheroViejoFI.Refresh()
                ' RenameFile takes a bare name, not a path, so only FicheroNuevoFI.Name is used.
                ' The file stays in its original folder: C:\A\x.txt with a new C:\B\y.txt becomes
                ' C:\A\y.txt.
                Microsoft.VisualBasic.FileIO.FileSystem.RenameFile(Me.FicheroViejoFI.FullName, Me.FicheroNuevoFI.Name)
                textoFinal = String.Format("Ok. Nombre cambiado por: [{0}] ", Me.FicheroNuevoFI.Name)
                resultado = New ValidationResult2026(True, textoFinal)
            Catch ex As Exception
                textoFinal = ex.Message
                resultado = New ValidationResult2026(False, textoFinal)
            End Try

            Me.SetResultadoValidacion = resultado

            Return resultado
        End Function

    End Class
End Namespace
