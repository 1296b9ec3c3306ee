' Writes a message to the Windows Application event log when the process runs as local
' administrator, first registering an event source named after the assembly's file name without
' extension if that source is missing. Without administrator rights it instead builds a framed
' text block describing the failed attempt and sends it to the application's file log as an error.
Imports System.IO
Imports System.Reflection

Public Class RegistroEventos2024
  Private Sub New()
  End Sub

  Public Shared Sub WriteEntry(paramMensaje As String, paramEventLogEntryType As EventLogEntryType)
    ' Registering an event source needs administrator rights, so both registration and writing are
    ' tried only on this branch.
    If (Util.Net.IsAdministrador.IsRunningAsLocalAdmin()) Then
      'NombreParaElOrigenDeEvento
      Dim NombreParaElOrigenDeEventoString As String
      'Creo un nuevo contenedor qye luego borro
      Using oWrapperEnsambladoGetNombre = New Util.Ensamblado.WrapperEnsambladoGetNombre()
        NombreParaElOrigenDeEventoString = oWrapperEnsambladoGetNombre.SoloNombreSinExtensionEnsambladoString
      End Using

      'Se crea el nombre del origen
      If Not EventLog.SourceExists(NombreParaElOrigenDeEventoString) Then
        EventLog.CreateEventSource(NombreParaElOrigenDeEventoString, "Application")
      End If

      Using ParaLogEvento As EventLog = New EventLog()
        ParaLogEvento.Source = NombreParaElOrigenDeEventoString
        ' Event ID and category are both 0, so entries from this method differ only by source,
        ' type and text.
        ParaLogEvento.WriteEntry(paramMensaje, paramEventLogEntryType, 0, CType(0, Short))
      End Using
    Else
      Dim sMensaje As String
      ' The block keeps the original message and its entry type between start and end markers, so
      ' the lost event can still be found in the file log.
      Using oStringWriter As New StringWriter()
        oStringWriter.WriteLine("")
        oStringWriter.WriteLine("PROBLEMA")
        oStringWriter.WriteLine("Ha fallado un intento de escribir en el [Registro de eventos]")
        oStringWriter.WriteLine("Porque no se tienen permisos de administrador")
        oStringWriter.WriteLine("Información")
        oStringWriter.WriteLine("El parámetro [EventLog] tiene el valor [{0}]", paramEventLogEntryType.ToString())
        oStringWriter.WriteLine("/Inicio del mensaje")
        oStringWriter.WriteLine(paramMensaje)
        oStringWriter.WriteLine("/Eof mensaje")
        oStringWriter.WriteLine("/Eof problema")
        oStringWriter.WriteLine("")
        oStringWriter.Flush()
        sMensaje = oStringWriter.ToString()
      End Using

      Using oLogAplicacion2020 = New Util.Log.LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
        oLogAplicacion2020.WriteEntryError(sMensaje, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_38_UtilRegistro\RegistroEventos2024.vb")
      End Using
    End If

  End Sub

End Class
