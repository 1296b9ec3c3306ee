Namespace Util.Ensamblado

    ''' <summary>
    ''' Wrapper de la funciçon de Version del ensamblado en Runtime
    ''' </summary>
    Public Class WrapperEnsambladoGetVersion
        Implements IDisposable
        Implements IWrapperEnsambladoGetVersion

#Region "Campos de datos"
        ''' <summary>
        ''' Cache for the file version. It stays Nothing until Version is first read, and Dispose
        ''' sets it back to Nothing.
        ''' </summary>
        Private CampoVersion As Version = Nothing

#End Region
#Region "Propiedades"

        Public ReadOnly Property Version As Version Implements IWrapperEnsambladoGetVersion.Version
            Get
                ' The version loads lazily, once. Later reads return the cached value without
                ' touching the file again.
                If CampoVersion Is Nothing Then
                    Using localClase As New WrapperEnsambladoGetNombre
                        ' The assembly name from WrapperEnsambladoGetNombre is passed to
                        ' GetVersionInfo, which treats it as a file path.
                        Dim localNombreCompleto As String = localClase.NombreCompletoDelEnsambladoString
                        Dim localFileVersion As FileVersionInfo = FileVersionInfo.GetVersionInfo(localNombreCompleto)
                        CampoVersion = New Global.System.Version(localFileVersion.FileVersion)
                    End Using

                End If
                Return CampoVersion
            End Get
        End Property
#End Region
#Region "Constructor"
        Sub New()
            With Me
                ' Reading Version here forces the load during construction, so a missing or
                ' unreadable file version fails in New rather than on first use.
                Dim local As Global.System.Version = .Version
            End With
        End Sub
#End Region
#Region "Funciones compartidas - Create"
        ''' <summary>
        ''' Crea una instancia de la clase. Creem objecte de la classe
        ''' </summary>
        ''' <returns>Una instancia de la classe</returns>
        Public Shared Function CreateNew() As WrapperEnsambladoGetVersion
            ' Equivalent to New, so this factory also loads the version eagerly.
            Return New WrapperEnsambladoGetVersion
        End Function
#End Region

#Region "ToStringVersionDosCifras"
        Public Function ToStringVersionDosCifras() As String Implements IWrapperEnsambladoGetVersion.ToStringVersionDosCifras
            Dim localResultado As String
            ' Formatting is delegated to WrapperClaseVersionInfo, which is built from the cached
            ' Version and disposed as soon as its text is taken. The two sibling methods below
            ' follow the same pattern.
            Using objetoVersion As New WrapperClaseVersionInfo(Version)
                localResultado = objetoVersion.ToStringVersionDosCifras
            End Using
            Return localResultado
        End Function
#End Region
#Region "ToStringVersionCuatroCifras"
        Public Function ToStringVersionCuatroCifras() As String Implements IWrapperEnsambladoGetVersion.ToStringVersionCuatroCifras
            Dim localResultado As String
            Using objetoVersion As New WrapperClaseVersionInfo(Version)
                localResultado = objetoVersion.ToStringVersionCuatroCifras
            End Using
            Return localResultado
        End Function

#End Region
#Region "ToStringVersionParaRutaFicherosCuatroCifras"

        ''' <summary>
        ''' Este método muestra la versión completa en un string para renombrar los ficheros destino
        '''  cuando hay que preservar los anteriores y sol se debe modificar la versión en cuatro cifras no en dos
        ''' </summary>
        ''' <returns></returns>
        Public Function ToStringVersionParaRutaFicherosCuatroCifras() As String Implements IWrapperEnsambladoGetVersion.ToStringVersionParaRutaFicherosCuatroCifras
            Dim localResultado As String
            Using objetoVersion As New WrapperClaseVersionInfo(Version)
                localResultado = objetoVersion.ToStringVersionParaRutaFicherosCuatroCifras
            End Using
            Return localResultado
        End Function
#End Region
#Region "IDisposable Support"
        ''' <summary>
        ''' Only Dispose(True) sets this flag. It does not stop Version from reloading the cache
        ''' after disposal.
        ''' </summary>
        Private campoDisposedValue As Boolean = False ' Per detectar crides redundants

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property


        ' IDisposable
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    ' The flag is set first, so a second Dispose call skips the whole block.
                    Me.campoDisposedValue = True
                    If CampoVersion IsNot Nothing Then
                        CampoVersion = Nothing
                    End If
                Else

                End If

            End If

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' No canviar aquest codi. Posau el codi de neteja a Dispose(disposing As Boolean).
            Dispose(True)
            ' No finalizer is declared and the False branch does nothing, so all cleanup runs
            ' through this call.
            GC.SuppressFinalize(Me)

        End Sub
#End Region
    End Class
End Namespace
