Imports System.Security.Principal

Namespace Util.Net
''' <summary>
''' Gets if the current user is a member of the Administrator group.
''' </summary>
Public Class IsAdministrador

    ''' <summary>
    ''' The private constructor means the class is used only through its Shared function.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Gets if the current user is a member of the Administrator group.
    ''' </summary>
    ''' <returns>True if the user as a member of the admin group, false otherwise</returns>
    ''' <remarks>No funciona al seleccionar el menú contextual con el botón
    ''' derecho del ratón y elegir la opción "Ejecutar como Administrador"
    ''' </remarks>
    Public Shared Function IsRunningAsLocalAdmin() As Boolean
        Dim lout As Boolean
        Dim id As WindowsIdentity = Nothing
        Try
            id = WindowsIdentity.GetCurrent()

            ' The groups of the current token are checked. The loop stops at the first SID that is
            ' the account administrator or the built-in Administrators group, and returns False if
            ' none matches. Exceptions propagate unchanged.
            For Each group As IdentityReference In id.Groups
                If group.IsValidTargetType(GetType(SecurityIdentifier)) Then
                    Dim sid As SecurityIdentifier = TryCast(group.Translate(GetType(SecurityIdentifier)), SecurityIdentifier)

                    If sid.IsWellKnown(WellKnownSidType.AccountAdministratorSid) OrElse sid.IsWellKnown(WellKnownSidType.BuiltinAdministratorsSid) Then
                        lout = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        Finally
            If id IsNot Nothing Then
                id.Dispose()
            End If
        End Try

        Return lout
    End Function

End Class
End Namespace
