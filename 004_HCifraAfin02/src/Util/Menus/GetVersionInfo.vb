' Collects display metadata for the running program once, when the object is constructed: a window
' title, the entry assembly's file name without extension, a two-part and a four-part version
' string, and a date label. Both constructors blank every field and then hand off to CalculosNew,
' so every value is settled when New returns. The read-only properties only return those stored
' strings, and the two Get... properties join them for a title bar or status line. Dispose sets
' the disposed flag and sets most of the stored strings to Nothing.
Option Explicit On
Option Strict On

Namespace Util.Menus
<Serializable>
Public Class GetVersionInfo
    Implements IDisposable

    Private _TituloVentana As String
    Private _NombreEnsamblado As String

    Private _VersionDosCifras As String
    Private _VersionCuatroCifras As String
    Private _FechaCompilacion As String

    Public ReadOnly Property TituloVentana As String
        Get
            Return _TituloVentana
        End Get
    End Property


    Public ReadOnly Property NombreEnsamblado As String
        Get
            Return _NombreEnsamblado
        End Get
    End Property

    Public ReadOnly Property VersionDosCifras As String
        Get
            Return _VersionDosCifras
        End Get
    End Property

    Public ReadOnly Property VersionCuatroCifras As String
        Get
            Return _VersionCuatroCifras
        End Get
    End Property

    Public ReadOnly Property FechaCompilacion As String
        Get
            Return _FechaCompilacion
        End Get
    End Property

    Public Sub New()
        MyBase.New()

        _TituloVentana = String.Empty
        _NombreEnsamblado = String.Empty

        _VersionDosCifras = String.Empty
        _VersionCuatroCifras = String.Empty
        _FechaCompilacion = String.Empty

        ' An empty title makes CalculosNew fall back to the assembly name.
        CalculosNew(String.Empty)
    End Sub

    Public Sub New(tituloVentana As String)
        MyBase.New()

        _TituloVentana = String.Empty
        _NombreEnsamblado = String.Empty

        _VersionDosCifras = String.Empty
        _VersionCuatroCifras = String.Empty
        _FechaCompilacion = String.Empty

        CalculosNew(tituloVentana)
    End Sub


    ''' <summary>
    ''' The file name comes from the entry assembly's location, but the version numbers come from
    ''' the executing assembly. The two describe different assemblies when this code sits in a
    ''' library loaded by another program.
    ''' </summary>
    Private Sub CalculosNew(tituloVentana As String)

        Dim miAssemblyGetEntryAssembly As System.Reflection.Assembly
        Dim finfo As System.IO.FileInfo
        Dim miVersion As System.Version


        miAssemblyGetEntryAssembly = Reflection.Assembly.GetEntryAssembly
        finfo = New IO.FileInfo(miAssemblyGetEntryAssembly.Location)
        _NombreEnsamblado = IO.Path.GetFileNameWithoutExtension(finfo.Name)

        miVersion = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version

        ' A title that is Nothing, empty or only whitespace is replaced by the assembly name; for
        ' example, a file named App.exe gives the title App.
        If String.IsNullOrWhiteSpace(tituloVentana) Then
            _TituloVentana = Me.NombreEnsamblado
        Else
            _TituloVentana = tituloVentana
        End If

        ' Now is only a default, kept when no file exists at the entry assembly's location.
        Dim mydate As DateTime = DateTime.Now
        ' First, fall back to FileIO if project info is unavailable.

        If (System.IO.File.Exists(finfo.FullName)) Then
            ' The creation time is read as UTC, unlike the local Now default, so the two fallbacks
            ' can differ by the time-zone offset.
            mydate = System.IO.File.GetCreationTimeUtc(finfo.FullName)
        End If
        ' The custom formats zero-pad each part, so month 3 and minute 5 print as 03 and 05, and
        ' the label ends with a trailing space.
        _FechaCompilacion = String.Format("Instalada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ", mydate.Year, mydate.Month, mydate.Day, mydate.Hour, mydate.Minute)


        ' Si el ensamblado lleva el atributo de fecha de compilación, se usa esa fecha.
        If (System.Attribute.IsDefined(miAssemblyGetEntryAssembly, GetType(Util.Menus.FechaCompilacionAttribute))) Then
            Dim BuildDateC As System.Attribute
            BuildDateC = System.Attribute.GetCustomAttribute(miAssemblyGetEntryAssembly, GetType(Util.Menus.FechaCompilacionAttribute))
            Dim xParam As Util.Menus.FechaCompilacionAttribute
            If (BuildDateC IsNot Nothing) And (TypeOf BuildDateC Is Util.Menus.FechaCompilacionAttribute) Then
                xParam = CType(BuildDateC, Util.Menus.FechaCompilacionAttribute)

                mydate = xParam.FechaDeCompilacion
                _FechaCompilacion = String.Format("Compilada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ", mydate.Year, mydate.Month, mydate.Day, mydate.Hour, mydate.Minute)
            End If
        End If

        _VersionDosCifras = String.Format("Versión: {0}.{1}", miVersion.Major, miVersion.Minor)
        _VersionCuatroCifras = String.Format("Versión: {0}.{1}.{2}.{3}", miVersion.Major, miVersion.Minor, miVersion.Build, miVersion.MinorRevision)


    End Sub


    Public ReadOnly Property GetNombreVersionFechaCompilacion As String
        Get
            Dim txt As String

            ' Example: title App, "Versión: 1.2" and a Compilada label give "App - Versión: 1.2 -
            ' Compilada: ...".
            txt = String.Format("{0} - {1} - {2}", Me.TituloVentana, Me.VersionDosCifras, Me.FechaCompilacion)


            Return txt
        End Get
    End Property

    Public ReadOnly Property GetVersionFechaCompilacion As String
        Get

            Dim txt As String

            txt = String.Format("{0} - {1}", Me.VersionDosCifras, Me.FechaCompilacion)

            Return txt
        End Get
    End Property

#Region "implementación de la interfaz IDisposable"

    Private _disposedValue As Boolean

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag is set before any field is cleared, so a repeated call does nothing, whatever
        ' its argument.
        If Not _disposedValue Then
            _disposedValue = True

            _FechaCompilacion = Nothing
            _NombreEnsamblado = Nothing
            _TituloVentana = Nothing

            _VersionDosCifras = Nothing
        End If
    End Sub

    ' Este código se agrega para implementar correctamente el patrón descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en el método Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
