Imports System.ComponentModel
Imports System.Security.Principal
Imports Dll_Infraestructura2026.Util

Namespace Util.Net
''' <summary>
''' Creación personalizada de un objeto WindowsIdentity con el nombre del equipo y el nombre de usuario actual
''' </summary>
Public NotInheritable Class EquipoUsuario
    Implements IDisposable

    ''' <summary>
    ''' Both fields are filled once in the constructor and never refreshed; after Dispose they are
    ''' Nothing.
    ''' </summary>
    Private _nombreEquipo As String
    Private _nombreUsuario As String

#Region "Constructor"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        _nombreEquipo = String.Empty
        _nombreUsuario = String.Empty

        ' Each of these calls reads the current identity on its own, so it is fetched twice during
        ' construction.
        _nombreEquipo = EquipoUsuario.GetNombreEquipo()
        _nombreUsuario = EquipoUsuario.GetNombreUsuario()
    End Sub
#End Region

#Region "Propiedades"
    Public ReadOnly Property WindowsIdentityNombreEquipo As String
        Get
            Return _nombreEquipo
        End Get
    End Property

    Public ReadOnly Property WindowsIdentityNombreUsuario As String
        Get
            Return _nombreUsuario
        End Get
    End Property

    ''' <summary>
    ''' Permite obtener el nombre del equipo donde está corriendo el programa y el usaurio que está actualmente logueado, como un String
    ''' </summary>
    Public ReadOnly Property WindowsIdentityNombreEquipoMasNombreUsuario As String
        Get
            ' Unlike the other two properties, this reads the current identity on every access
            ' instead of the stored values.
            Return GetCadenaEquipoMasNombreUsuario()
        End Get
    End Property
#End Region

#Region "Metodos Compartidos"
    ''' <summary>
    ''' Permite obtener el usuario actual de Windows como un objeto WindowsIdentity
    ''' </summary>
    ''' <returns>WindowsIdentity</returns>
    <Description("Permite obtener el usuario actual de Windows como un objeto WindowsIdentity")>
    Public Shared Function GetWindowsIdentity() As WindowsIdentity
        ' GetCurrent returns a new WindowsIdentity, which the caller then holds and disposes.
        ' Exceptions are rethrown unchanged.
        Dim laClaseWindowsIdentity As WindowsIdentity = Nothing
        Try
            laClaseWindowsIdentity = WindowsIdentity.GetCurrent()
        Catch ex As Exception
            Throw
        End Try
        Return laClaseWindowsIdentity
    End Function

    ''' <summary>
    ''' Permite obtener el equipo y el usuario actual de Windows como una cadena
    ''' </summary>
    <Description("Permite obtener el equipo y el usuario actual de Windows como una cadena")>
    Public Shared Function GetCadenaEquipoMasNombreUsuario() As String
        Dim laClaseWindowsIdentity As WindowsIdentity = Nothing
        Dim lNombreEquipoMasNombreUsuario As String = String.Empty

        Try
            laClaseWindowsIdentity = WindowsIdentity.GetCurrent()
            lNombreEquipoMasNombreUsuario = laClaseWindowsIdentity.Name.ToString
        Catch ex As Exception
            Throw
        Finally
            If laClaseWindowsIdentity IsNot Nothing Then
                laClaseWindowsIdentity.Dispose()
                laClaseWindowsIdentity = Nothing
            End If
        End Try

        Return lNombreEquipoMasNombreUsuario
    End Function

    ''' <summary>
    ''' Permite obtener el usuario actual de Windows como una cadena
    ''' </summary>
    ''' <returns>String</returns>
    <Description("Permite obtener el usuario actual de Windows como una cadena")>
    Public Shared Function GetNombreUsuario() As String
        Dim lNombreEquipoMasNombreUsuario As String = String.Empty
        Dim lNombreUsuario As String = String.Empty
        Dim lIntIndexBackslash As Integer = 0
        Try
            lNombreEquipoMasNombreUsuario = EquipoUsuario.GetCadenaEquipoMasNombreUsuario()
            lIntIndexBackslash = lNombreEquipoMasNombreUsuario.IndexOf("\"c)
            ' "EQUIPO01\juan" has length 13 with the backslash at 8, so 13 - 8 - 1 = 4 characters
            ' give "juan". No backslash, or one at position 0, returns String.Empty.
            If lIntIndexBackslash > 0 Then
                Dim lIntLongitudRestante As Integer = 0
                lIntLongitudRestante = lNombreEquipoMasNombreUsuario.Length - lIntIndexBackslash - 1
                lNombreUsuario = lNombreEquipoMasNombreUsuario.Substring(lIntIndexBackslash + 1, lIntLongitudRestante)
            End If
        Catch ex As Exception
            Throw
        End Try
        Return lNombreUsuario
    End Function

    ''' <summary>
    ''' Permite obtener el nombre del equipo actual como una cadena
    ''' </summary>
    ''' <returns>String</returns>
    <Description("Permite obtener el nombre del equipo actual como una cadena")>
    Public Shared Function GetNombreEquipo() As String
        Dim lNombreEquipoMasNombreUsuario As String = String.Empty
        Dim lNombreEquipo As String = String.Empty
        Dim lIntIndexBackslash As Integer = 0
        Try
            lNombreEquipoMasNombreUsuario = EquipoUsuario.GetCadenaEquipoMasNombreUsuario()
            lIntIndexBackslash = lNombreEquipoMasNombreUsuario.IndexOf("\"c)
            ' "EQUIPO01\juan" gives "EQUIPO01". No backslash, or one at position 0, returns
            ' String.Empty.
            If lIntIndexBackslash > 0 Then
                lNombreEquipo = lNombreEquipoMasNombreUsuario.Substring(0, lIntIndexBackslash)
            End If
        Catch ex As Exception
            Throw
        End Try
        Return lNombreEquipo
    End Function
#End Region

#Region "IDisposable Support"
    Private _disposedValue As Boolean

    Public Overloads ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ' IDisposable
    Protected Sub Dispose(ByVal quienMeLLama As Boolean)
        If _disposedValue = False Then
            _disposedValue = True
            If quienMeLLama Then
            End If
            _nombreEquipo = Nothing
            _nombreUsuario = Nothing
        End If
    End Sub

    ' IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(disposing As Boolean) arriba.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
