Option Explicit On
Option Strict On

Imports System
Imports System.Diagnostics

Namespace Util.Ensamblado
    ''' 
    ''' <summary>
    ''' Clase WrapperEnsambladoGetVersion para WrapperEnsambladoGetVersion - Información del ensamblado actual
    ''' </summary>
    ''' <remarks>
    ''' La llamada a la propiedad Version, devuelve un objeto de la Clase <see cref="Version">System.Version</see>
    ''' que almacena la versión de los ensambladores de esta aplicación</remarks>
    Public Class WrapperEnsambladoGetVersion
            Implements IDisposable,
                       IWrapperEnsambladoGetVersion

#Region "Campos privados"
        ''' <summary>
        ''' Almacena los campos de la versión del ensamblador actual
        ''' </summary>
        Private CampoVersion As Version

        '''' <summary>
        '''' Campo diferenciador de llamada a Dispose
        '''' </summary>
        Private campoDisposedValue As Boolean

#End Region
#Region "Propiedades públicos"
        ''' <summary>
        ''' Obtiene la versión del ensamblado actual
        ''' </summary>
        ''' <value></value>
        ''' <returns>Especificación de la versión del ensamblado, compuesto por cuatro segmentos:
        ''' mayor, menor, compilación y revisión.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Version() As Version Implements IWrapperEnsambladoGetVersion.Version
            Get
                Dim nombreCompletoDelEnsamblado As String
                Dim versionDelEnsamblador As FileVersionInfo

                ' The version is read from the file only once per instance, and later reads return
                ' the cached object.
                If CampoVersion Is Nothing Then
                    Using ensamblador = New WrapperEnsambladoGetNombre
                        nombreCompletoDelEnsamblado = ensamblador.NombreCompletoDelEnsambladoString
                        ' This is the file version resource of the file at the assembly's full
                        ' path, not the assembly version attribute. The two can differ.
                        versionDelEnsamblador = FileVersionInfo.GetVersionInfo(nombreCompletoDelEnsamblado)
                        CampoVersion = New Version(versionDelEnsamblador.FileVersion)
                    End Using
                End If
                Return CampoVersion
            End Get
        End Property

#End Region
#Region "Constructor and create factory methods"
        ''' <summary>
        ''' Constructor por defecto de la Clase <c>WrapperEnsambladoGetVersion</c>
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
            ' The forced read below makes any error from reading or parsing the file version
            ' surface in the constructor, not at first use.
            CampoVersion = Nothing

            ' Forzamos la carga de la versión
            Dim info As Version = Version
        End Sub

        ''' <summary>
        ''' Forma estándar de crear nuevas intancias de la Clase WrapperEnsambladoGetVersion
        ''' </summary>
        Public Shared Function CreateNew() As WrapperEnsambladoGetVersion
            Return New WrapperEnsambladoGetVersion()
        End Function
#End Region
#Region "Métodos públicos"
        ''' <summary>
        ''' Devuelve la versión de la clase en formato cinco dígitos
        ''' <example>
        ''' Si WrapperEnsambladoGetVersion.Version.Mayor = 1
        '''   WrapperEnsambladoGetVersion.Version.Menor = 2
        '''   WrapperEnsambladoGetVersion.Version.Compilación = 1
        '''   WrapperEnsambladoGetVersion.Version.Revisión = 1
        ''' Devuelve el string 1.21.11
        ''' </example>
        ''' </summary>
        ''' <returns></returns>
        Public Function ToStringVersionDosCifras() As String Implements IWrapperEnsambladoGetVersion.ToStringVersionDosCifras
            Dim resultado As String
            ' Each formatting call wraps the cached Version in a new helper that is disposed right
            ' after use. Reading Version first reloads it if Dispose has cleared it.
            Using classInfoVersion = New WrapperClaseVersionInfo(Version)
                resultado = classInfoVersion.ToStringVersionDosCifras
            End Using
            Return resultado
        End Function

        ''' <summary>
        ''' Devuelve la versión de la clase en formato cuatro dígitos
        ''' <example>
        ''' Si WrapperEnsambladoGetVersion.Version.Mayor = 1
        '''   WrapperEnsambladoGetVersion.Version.Menor = 2
        '''   WrapperEnsambladoGetVersion.Version.Compilación = 1
        '''   WrapperEnsambladoGetVersion.Version.Revisión = 1
        ''' Devuelve el string 1.2.1.1
        ''' </example>
        ''' </summary>
        ''' <returns></returns>
        Public Function ToStringVersionCuatroCifras() As String Implements IWrapperEnsambladoGetVersion.ToStringVersionCuatroCifras
            Dim resultado As String
            Using classInfoVersion = New WrapperClaseVersionInfo(Version)
                resultado = classInfoVersion.ToStringVersionCuatroCifras
            End Using
            Return resultado
        End Function

        ''' <summary>
        ''' Devuelve la versión de la clase en formato cuatro dígitos
        ''' <example>
        ''' Si WrapperEnsambladoGetVersion.Version.Mayor = 1
        '''   WrapperEnsambladoGetVersion.Version.Menor = 2
        '''   WrapperEnsambladoGetVersion.Version.Compilación = 1
        '''   WrapperEnsambladoGetVersion.Version.Revisión = 1
        ''' Devuelve el string 1_02_01_01
        ''' </example>
        ''' </summary>
        ''' <returns></returns>
        Public Function ToStringVersionParaRutaFicherosCuatroCifras() As String Implements IWrapperEnsambladoGetVersion.ToStringVersionParaRutaFicherosCuatroCifras
            Dim resultado As String
            Using classInfoVersion = New WrapperClaseVersionInfo(Version)
                resultado = classInfoVersion.ToStringVersionParaRutaFicherosCuatroCifras
            End Using
            Return resultado
        End Function
#End Region
#Region "Dispose Pattern"
        ''' <summary>
        ''' Libera los recursos de la Clase
        ''' </summary>
        ''' <remarks>
        ''' Dispose(disposing As Boolean) se ejecuta en dos contextos distintos. Si disposing
        ''' es igual a true, el método fue invocado directamente o indirectamente por
        ''' el código de usuario. Se pueden liberar con seguridad los recursos administrados
        ''' y no administrados.
        ''' Si disposing es igual a false, el método fue invocado por el finalizador en
        ''' tiempo de ejecución, desde dentro de un objeto que finaliza. No debe tener
        ''' acceso a ningún otro objeto que se finaliza. Sólo se deben liberar los recursos
        ''' no administrados.
        ''' </remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Comprobar si ya se ha llamado a Dispose
            If campoDisposedValue = False Then
                ' Only an explicit Dispose clears the cache. The False branch does nothing.
                If paramQuienMeLLama = True Then
                    ' liberar otros estados (objetos administrados)
                    Me.campoDisposedValue = True

                    ' liberar sus propios estados (objetos no administrados)
                    ' establecer campos grandes como null

                    If Me.CampoVersion IsNot Nothing Then
                        ' Dispose does not block further use. A later Version read finds Nothing,
                        ' reads the file again and caches it again, while IsDisposed stays True.
                        Me.CampoVersion = Nothing
                    End If

                Else ' paramQuienMeLLama = False, se ha llamado desde el finalizador
                    ' liberar recursos no administrados compartidos a los que hacen referencia
                    ' estados derivados. No realices ninguna llamada a otros objetos derivados
                    ' que hagan referencia a este método.

                End If
            End If
        End Sub

        ''' <summary>
        ''' Este código se agrega para implementar correctamente el patrón descartable.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose(disposing As Boolean).
            Dispose(True)
            ' Dispose(True) has already released the cached Version, so finalization has nothing
            ' left to do.
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Identifica cuando el sistema ha pasado por el método Dispose
        ''' </summary>
        ''' <returns>Verdadero si ya se ha ejecutado Dispose, Falso en caso contrario.</returns>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property
#End Region
    End Class
End Namespace
