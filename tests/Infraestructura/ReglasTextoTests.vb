Imports Dll_Infraestructura2026.Util.Net.ValidationRule

Public Class ReglasTextoTests

    <Theory>
    <InlineData("correo", "nombre.apellido@servidor.es", True)>
    <InlineData("correo", "nombre@mi-empresa.es", True)>
    <InlineData("correo", "nombre@@servidor", False)>
    <InlineData("smtp", "smtp.correo.es", True)>
    <InlineData("smtp", "mail.correo.es", False)>
    <InlineData("persona", "María-José (hija)", True)>
    <InlineData("persona", "J. Pérez", False)>
    <InlineData("password", "Kx7#mPq9$2", True)>
    <InlineData("password", "password", False)>
    Public Sub ReglaDeTexto_UnValidoYUnInvalido(regla As String, texto As String, esValido As Boolean)
        ' Each rule has at least one valid and one invalid row. For example, a hyphen and
        ' parentheses pass in a person's name, but the period in "J. Pérez" does not.
        Assert.Equal(esValido, Validar(regla, texto).IsValid)
    End Sub

    Private Shared Function Validar(regla As String, texto As String) As Dll_Infraestructura2026.ValidationResult2026
        Select Case regla
            Case "correo" : Return New CorreoElectronicoValidationRule().Validate(texto, Nothing)
            Case "smtp" : Return New HostSmtpValidationRule().Validate(texto, Nothing)
            Case "persona" : Return New NombrePersonasValidationRule().Validate(texto, Nothing)
            ' "password" reaches PasswordValidationRule through Case Else, as would any other name
            ' not listed above.
            Case Else : Return New PasswordValidationRule().Validate(texto, Nothing)
        End Select
    End Function

End Class
