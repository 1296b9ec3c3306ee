Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports Dll_Infraestructura2026.Util.Ensamblado
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Net

''' <summary>
''' Exposes only a shared method; the private constructor prevents instances.
''' </summary>
Public Class RegistroEventos2024

    Private Sub New()
    End Sub

    '
    ' Extraigo las Dll ... con ello ya no tengo que declarar la Dll ni en el proyecto ni en la consola...
    ' Esto ha hecho que el programa sea autosuficiente, no porque este integrada en el propio ejecutable, no.

    Public Shared Sub WriteEntry(paramMensaje As String, paramEventLogEntryType As EventLogEntryType)
        ' No se tiene que definir porque no debe estar en la [Clase Main],
        ' Tiene que estar aqui, para que el proyecto que use la librería ya tenga definido
        ' el nombre asociado al EventLog a utilizar
        If IsAdministrador.IsRunningAsLocalAdmin() Then
            ' The event source is named after the assembly name without extension returned by
            ' WrapperEnsambladoGetNombre.
            Dim loSoloNombreSinExtensionEnsambladoString As String
            Using CWrapperEnsambladoGetNombreSoloNombreString As New WrapperEnsambladoGetNombre
                loSoloNombreSinExtensionEnsambladoString = CWrapperEnsambladoGetNombreSoloNombreString.SoloNombreSinExtensionEnsambladoString
            End Using
            ' Registering a new source needs administrator rights, which is why this branch is
            ' guarded; the source is attached to the Application log.
            If Not EventLog.SourceExists(loSoloNombreSinExtensionEnsambladoString) Then
                EventLog.CreateEventSource(loSoloNombreSinExtensionEnsambladoString, "Application")
            End If
            ' Writes with event ID 0 and category 0; disposing the EventLog releases it.
            Using log = New EventLog()
                log.Source = loSoloNombreSinExtensionEnsambladoString
                log.WriteEntry(paramMensaje, paramEventLogEntryType, 0, 0)
            End Using ''log As EventLog
        Else
            ' Without administrator rights the entry goes to a text log instead: the message is
            ' framed with the entry type and start and end markers, so an Error entry adds a line
            ' ending in [Error].
            Dim loMensaje As String
            Using loSW As StringWriter = New StringWriter
                loSW.WriteLine("")
                loSW.WriteLine("PROBLEMA")
                loSW.WriteLine("Ha fallado un intento de escribir en el [Registro de eventos]")
                loSW.WriteLine("Porque no se tienen permisos de administrador")
                loSW.WriteLine("Información")
                loSW.WriteLine("El parámetro [EventLog] tiene el valor [{0}]", paramEventLogEntryType.ToString)
                loSW.WriteLine("/Inicio del mensaje")
                loSW.WriteLine(paramMensaje)
                loSW.WriteLine("/Eof mensaje")
                loSW.WriteLine("/Eof problema")
                loSW.WriteLine("")
                loSW.Flush()
                loMensaje = loSW.ToString
            End Using
            ' Puedo poner el fichero o no ponerlo...
            ' No creo que me sirva poner un mensaje a un fichero de log ya que no podre leerlo
            ' Entonces creamos un nuevo método que lanze la escritura en el fichero de texto de log
            Dim loMetodo As MethodBase = MethodBase.GetCurrentMethod
            ' Skips the file write if reflection returns no current method; the module name is
            ' passed to LogAplicacion2020.
            If loMetodo IsNot Nothing Then
                ' WriteEntryError receives a fixed source file path as its second argument.
                Using loLogAplicacion2020 As New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                    ' En [System.Reflection.MethodBase.GetCurrentMethod]
                    loLogAplicacion2020.WriteEntryError(loMensaje, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_38_UtilRegistro\RegistroEventos2024.vb")
                End Using
            End If
        End If
    End Sub

End Class
