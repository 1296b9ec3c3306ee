Imports System.IO
Imports Dll_Infraestructura2026.Util.Converter.NombreFichero
Imports Dll_Infraestructura2026.Util.Extension
Imports Dll_Infraestructura2026.Util.Directorios

Namespace Util.IO.Generadores

    ''' <summary>
    ''' Clase base para poder generar más ficheros derivados 
    ''' </summary>
    Public MustInherit Class GeneradorPropiedadesComunesBase
        Implements IDisposable

        ''' <summary>
        ''' Campo obtenido en el proceso
        ''' </summary>
        Protected campoFicheroGeneradoString As String = String.Empty

        ''' <summary>
        ''' Como <see cref="System.IO.FileInfo"/>
        ''' </summary>
        Public ReadOnly Property NombreCompletoFicheroGeneradoFileInfo As System.IO.FileInfo
            Get
                ' Returns Nothing while no name has been generated, and again after Dispose clears
                ' the field. Otherwise each read converts the stored path.
                If String.IsNullOrWhiteSpace(Me.campoFicheroGeneradoString) Then
                    Return Nothing
                Else
                    Return StringToFileInfoConverter.Convert(Me.campoFicheroGeneradoString)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Set only by GenerarNombreFicheroConUnFileInfo; the route-name-extension method leaves
        ''' any earlier value in place.
        ''' </summary>
        Protected campoNombreDeFicheroOriginalFI As System.IO.FileInfo = Nothing
        Public ReadOnly Property NombreCompletoFicheroOriginalFileInfo As System.IO.FileInfo
            Get
                Return Me.campoNombreDeFicheroOriginalFI
            End Get
        End Property


        ''' <summary>
        ''' Constructor
        ''' </summary>
        Protected Sub New()
            MyBase.New()
        End Sub


        ''' <summary>
        ''' Each call replaces the generated path, built from a folder, a bare name and an extension
        ''' after all three are checked for null, empty or whitespace.
        ''' </summary>
        Public Sub GenerarNombreFicheroConRutaMasNombreMasExtension(ByVal paramRuta As String,
                                                                    ByVal paramSoloNombreSinExtension As String,
                                                                    ByVal paramExtension As String)
            If String.IsNullOrWhiteSpace(paramRuta) Then
                Throw New ArgumentException("Ruta no válida. Es [Null], [Empty ], o [WhiteSpace]", "paramRuta")
            End If
            If String.IsNullOrWhiteSpace(paramSoloNombreSinExtension) Then
                Throw New ArgumentException("El nombre, sin extensión no válido. Es [Null], [Empty ], o [WhiteSpace]", "paramSoloNombreSinExtension")
            End If
            If String.IsNullOrWhiteSpace(paramExtension) Then
                Throw New ArgumentException("La extensión no es válida. Es [Null], [Empty ], o [WhiteSpace]", "paramExtension")
            End If

            ' The folder gets a trailing separator from the shared helper; Path.Combine yields the
            ' same result with or without it.
            paramRuta = AñadirAlFinalDeLaRutaElCaracterDirectorySeparatorChar(paramRuta)
            ' GetFileNameWithoutExtension drops any folder part and the last extension, so
            ' "C:\a\informe.txt" becomes "informe" and "datos.v2" becomes "datos".
            paramSoloNombreSinExtension = Path.GetFileNameWithoutExtension(paramSoloNombreSinExtension)
            ' The extension is passed through the dot helper before being appended directly after
            ' the name, with no separator added here.
            paramExtension = AñadirElPuntoInicialExtension(paramExtension)


            ' The name and extension are concatenated as given, so the extension's dot must come
            ' from the helper; for example "informe" and ".pdf" in "C:\tmp\" give
            ' "C:\tmp\informe.pdf".
            campoFicheroGeneradoString = Path.Combine(paramRuta, String.Format("{0}{1}", paramSoloNombreSinExtension, paramExtension))
        End Sub

        ''' <summary>
        ''' Takes the desired file as it stands: it is kept as the original and its FullName becomes
        ''' the generated path. Both properties therefore point at the same file until a derived
        ''' class changes the generated one.
        ''' </summary>
        Public Sub GenerarNombreFicheroConUnFileInfo(ByVal NombreCompletoFicheroDeseadoFileInfo As System.IO.FileInfo)

            If NombreCompletoFicheroDeseadoFileInfo Is Nothing Then
                Throw New ArgumentNullException("NombreCompletoFicheroDeseadoFileInfo", "El objeto FileInfo tiene un valor [Null]")
            End If
            campoNombreDeFicheroOriginalFI = NombreCompletoFicheroDeseadoFileInfo

            campoFicheroGeneradoString = NombreCompletoFicheroDeseadoFileInfo.FullName


        End Sub

        ''' <summary>
        ''' These helpers are Shared and Protected Friend, so derived generators and the rest of the
        ''' assembly can call them without an instance.
        ''' </summary>
        Protected Friend Shared Function AñadirAlFinalDeLaRutaElCaracterDirectorySeparatorChar(paramUnaRuta As String) As String
            Return UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(paramUnaRuta)
        End Function

        Protected Friend Shared Function QuitarElPuntoInicialExtension(ByVal paramUnaExtension As String) As String
            Return UtilExtension.ExtensionQuitarElPuntoInicial(paramUnaExtension)
        End Function

        Protected Friend Shared Function AñadirElPuntoInicialExtension(ByVal paramUnaExtension As String) As String
            Return UtilExtension.ExtensionAñadirElPuntoInicial(paramUnaExtension)
        End Function

#Region "Dispose y Finalize"

        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Devuelve un Booleano si se ha hecho <see cref="Dispose()"/>
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Solo libera la memoria no gestiona hace el clean
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' The flag is set first, so any later call returns at once. The FileInfo reference is
            ' dropped only on the explicit path, while the generated path is cleared on both.
            If Not Me.campoDisposedValue Then
                Me.campoDisposedValue = True                                    'Marco que ha sido liberado
                If paramQuienMeLLama Then
                    If Me.campoNombreDeFicheroOriginalFI IsNot Nothing Then
                        Me.campoNombreDeFicheroOriginalFI = Nothing
                    End If
                End If

                ' With this field Nothing, NombreCompletoFicheroGeneradoFileInfo returns Nothing
                ' after disposal.
                Me.campoFicheroGeneradoString = Nothing
            End If
        End Sub

#Disable Warning BC42105 ' La función no puede devolver un valor, porque no devuelve un valor en todas las vías de acceso del código
#Disable Warning BC42106 ' Salida de Sub prematura: no puede devolver un valor
        Public Sub Dispose() Implements IDisposable.Dispose
#Enable Warning BC42106 ' Salida de Sub prematura: no puede devolver un valor
#Enable Warning BC42105 ' La función no puede devolver un valor, porque no devuelve un valor en todas las vías de acceso del código
            ' No cambie este código, ponga el código de limpieza en el Dispose(ByVal disposing As Boolean).

            Me.Dispose(True)

            ' This class declares no finalizer, so SuppressFinalize only has effect for a derived
            ' type that declares one.
            System.GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
