Imports System.IO
Imports System.Reflection

Namespace Util.Ensamblado
    ''' <summary>
    ''' Nombre y ruta del fichero del ensamblado en ejecución (Assembly.GetExecutingAssembly), en
    ''' lugar de la clase obsoleta WrapperEnsamblado.
    ''' </summary>
    Public Class WrapperEnsambladoGetNombre
        Implements IWrapperEnsambladoGetNombre

        ''' <summary>
        ''' Set once in the constructor and read by every property; after Dispose it is Nothing, so
        ''' the properties must be read before disposing.
        ''' </summary>
        Private campoNombreCompletoDelEnsambladoFI As FileInfo

        Public Sub New()
            ' GetExecutingAssembly is the assembly that contains this class, so this is the path
            ' of this library's file.
            Dim nombreCompleto As String = Assembly.GetExecutingAssembly.Location
            ' Location está vacío para un ensamblado cargado desde memoria o incluido en un único fichero.
            If String.IsNullOrWhiteSpace(nombreCompleto) Then
                ' Failing here means that every property of a constructed object can rely on the
                ' field being set.
                Throw New FileNotFoundException("No he podido cargar el nombre del ensamblado")
            End If
            ' FileInfo only parses the path; the file is not opened and its existence is not
            ' checked.
            campoNombreCompletoDelEnsambladoFI = New FileInfo(nombreCompleto)
        End Sub

        Public ReadOnly Property NombreCompletoDelEnsambladoFI As FileInfo Implements IWrapperEnsambladoGetNombre.NombreCompletoDelEnsambladoFI
            Get
                Return campoNombreCompletoDelEnsambladoFI
            End Get
        End Property

        Public ReadOnly Property NombreCompletoDelEnsambladoString As String Implements IWrapperEnsambladoGetNombre.NombreCompletoDelEnsambladoString
            Get
                Return campoNombreCompletoDelEnsambladoFI.FullName
            End Get
        End Property

        ''' <summary>
        ''' Por ejemplo [Wpf_Dll_Infraestructura2026] para ...\Wpf_Dll_Infraestructura2026.dll
        ''' </summary>
        Public ReadOnly Property SoloNombreSinExtensionEnsambladoString As String Implements IWrapperEnsambladoGetNombre.SoloNombreSinExtensionEnsambladoString
            Get
                ' Name is the file name alone, so only the extension is removed; "Lib.v2.dll"
                ' gives "Lib.v2".
                Return Path.GetFileNameWithoutExtension(campoNombreCompletoDelEnsambladoFI.Name)
            End Get
        End Property

        ''' <summary>
        ''' Carpeta del ensamblado, sin el separador final.
        ''' </summary>
        Public ReadOnly Property SoloRutaDelEnsamblado As String Implements IWrapperEnsambladoGetNombre.SoloRutaDelEnsamblado
            Get
                ' For example "C:\Prog\Lib.dll" gives "C:\Prog".
                Return campoNombreCompletoDelEnsambladoFI.DirectoryName
            End Get
        End Property

#Region "IDisposable Support"
        Private campoDisposedValue As Boolean

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' The flag makes a repeated Dispose do nothing; it is set before the field is cleared.
            If Not campoDisposedValue Then
                campoDisposedValue = True
                If paramQuienMeLLama Then
                    ' Only the call from Dispose() (True) drops the reference to the FileInfo.
                    campoNombreCompletoDelEnsambladoFI = Nothing
                End If
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' Dispose(True) marks the object as disposed and drops the FileInfo; SuppressFinalize
            ' keeps the finalizer from running afterwards.
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
