' Runs a fixed series of checks against HostSmtpValidationRule and returns a text report. Each
' case prints a label followed by "... Ok" when the outcome matches what the case expects, or by
' "----" and "Error - <input>" when it does not. One validator instance is reused for every case,
' so its length limits carry over from one case to the next. The first three cases set explicit
' limits; Reset is then called, and every later case runs under whatever limits Reset leaves.
' Accepted host names are checked first, then rejected ones, and a failed expectation is only
' written into the report, never thrown, so the caller must read the returned text to know whether
' anything went wrong.
Namespace Util.Net.ValidationRule
''' <summary>
''' Pendiente pasar a TESt
''' </summary>
Friend NotInheritable Class HostSmtpValidationRuleTest
    ''' <summary>
    ''' Private and empty, so instances can only be created from within the class itself.
    ''' </summary>
    Private Sub New()

    End Sub
    ''' <summary>
    ''' Builds the report in a StringWriter that uses the current culture. The outer Using disposes
    ''' the writer only after ToString has captured its content, and the inner Using disposes the
    ''' validator before the text is returned.
    ''' </summary>
    Private Function Test() As String

        Using sw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
            sw.WriteLine("")
            sw.WriteLine("Test datos internos")
            ' The validator is disposable, so it lives in its own Using block. Every Validate call
            ' below goes through this single instance and therefore sees any limit changes made
            ' earlier in the method.
            Using miObjetoHostSmtp As New HostSmtpValidationRule

                ' Minimum 10 and maximum 20: "aa.aa.es" is 8 characters, below the minimum, so the
                ' first case expects IsValid to be False.
                miObjetoHostSmtp.CarateresMinimosPermitidos = 10
                miObjetoHostSmtp.CarateresMaximosPermitidos = 20

                ' rstValidate and cadenaPrueba are reassigned for every case, so each check reads
                ' only the result of the Validate call just before it.
                Dim rstValidate As ValidationResult2026
                Dim cadenaPrueba As String = "aa.aa.es"

                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando: clase tamaño mínimo")
                ' In this first group an accepted result is the failure: IsValid True prints the
                ' error block, and False prints "... Ok".
                If rstValidate.IsValid Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                ' "host.uno.dos.tres.cuatro.es" is 27 characters, above the maximum of 20, so
                ' rejection is expected.
                cadenaPrueba = "host.uno.dos.tres.cuatro.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando: clase tamaño máximo")
                If rstValidate.IsValid Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                ' The limits are inverted here (minimum 20, maximum 10), so no length is both at
                ' least 20 and at most 10. The test expects "aa.aa.es" to be rejected under these
                ' bounds.
                miObjetoHostSmtp.CarateresMinimosPermitidos = 20
                miObjetoHostSmtp.CarateresMaximosPermitidos = 10
                cadenaPrueba = "aa.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando: clase tamaños  máximo > mínimo")
                If rstValidate.IsValid Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                ' Reset must come before the positive cases, because the inverted 20/10 limits set
                ' above would otherwise still be in force for every case that follows.
                miObjetoHostSmtp.Reset()

                sw.WriteLine("")
                sw.WriteLine("Test SI permitidas")
                cadenaPrueba = "smtp.gmail.com"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando:[{0}] ", cadenaPrueba)
                ' From here the expectation flips: these names must be accepted, so it is IsValid
                ' False that prints the error block.
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                ' The same host in lower case, capitalised and upper case: the test expects the
                ' letter case of the first label not to affect acceptance.
                cadenaPrueba = "Smtp.gmail.com"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando:[{0}] ", cadenaPrueba)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                cadenaPrueba = "SMTP.gmail.com"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando:[{0}] ", cadenaPrueba)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                ' The pop3 and imap prefixes are also expected to pass, so acceptance is not tied
                ' to the first label being "smtp".
                cadenaPrueba = "pop3.gmail.com"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando:[{0}] ", cadenaPrueba)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                cadenaPrueba = "imap.gmail.com"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando:[{0}] ", cadenaPrueba)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                ' A host followed by two colon-separated numeric parts is listed among the names
                ' that must be accepted.
                cadenaPrueba = "smtp.gmail.com:465:1"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando:[{0}] ", cadenaPrueba)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                ' Longer names with extra labels, in lower case and capitalised, are expected to
                ' pass under the limits restored by Reset.
                cadenaPrueba = "smtp.gmail.uno.dos.com"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando:[{0}] ", cadenaPrueba)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                cadenaPrueba = "Smtp.gmail.uno.dos.com"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando:[{0}] ", cadenaPrueba)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                ' Here the label is written before Validate runs, unlike in the other cases, which
                ' does not change the outcome. An underscore inside a label is expected to be
                ' accepted.
                cadenaPrueba = "pop3.usuario.nombre.nombre1.nombre_2.name"
                sw.Write("Probando:[{0}] ", cadenaPrueba)
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If


                ' Each accented-vowel case appends its marker with Write, so all five results
                ' share one report line and only the "ú" case ends it with WriteLine. If one of
                ' them fails, its "----" block starts on that same line.
                cadenaPrueba = "smtp.aáa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando: vocal acentuadas )")
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.Write("...[á] Ok")
                End If

                cadenaPrueba = "smtp.aéa.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.Write("...[é] Ok")
                End If

                cadenaPrueba = "smtp.aía.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.Write("...[í] Ok")
                End If

                cadenaPrueba = "smtp.aóa.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.Write("...[ó] Ok")
                End If

                cadenaPrueba = "smtp.aúa.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("...[ú] Ok")
                End If


                ' Lower-case and upper-case ñ are expected to pass, with both results chained on
                ' one line as in the accented-vowel group.
                cadenaPrueba = "smtp.aña.sa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando: letra ñ )")
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.Write("...[ñ] Ok")
                End If

                cadenaPrueba = "smtp.aÑa.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                If rstValidate.IsValid = False Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("...[Ñ] Ok")
                End If


                sw.WriteLine("")
                ' Negative cases: from here IsValid True prints the error block, because every
                ' string below must be rejected.
                sw.WriteLine("Test NO permitidas")

                ' "smtp.a.aa.es" has a single-character label, and the test reports its rejection
                ' as a size below the allowed one.
                cadenaPrueba = "smtp.a.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando: tamaño menor del permitido")
                If rstValidate.IsValid = True Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                ' A space, a comma and a hyphen each sit inside the label "a?a", and each is
                ' expected to make the name invalid.
                cadenaPrueba = "smtp.a a.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando: espacios")
                If rstValidate.IsValid = True Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If


                cadenaPrueba = "smtp.a,a.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando: comas")
                If rstValidate.IsValid = True Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If


                cadenaPrueba = "smtp.a-a.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando: guiones ")
                If rstValidate.IsValid = True Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("... Ok")
                End If

                ' Opening and closing parentheses, and then angle brackets, are checked in pairs
                ' whose results share one report line.
                cadenaPrueba = "smtp.a(a.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando: paréntesis")
                If rstValidate.IsValid = True Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.Write("...[(] Ok")
                End If

                cadenaPrueba = "smtp.a)a.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                If rstValidate.IsValid = True Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("...[)] Ok")
                End If


                cadenaPrueba = "smtp.a<a.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                sw.Write("Probando: angulitos")
                If rstValidate.IsValid = True Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.Write("...[<] Ok")
                End If

                cadenaPrueba = "smtp.a>a.aa.es"
                rstValidate = miObjetoHostSmtp.Validate(cadenaPrueba, Globalization.CultureInfo.CurrentCulture)
                If rstValidate.IsValid = True Then
                    sw.WriteLine("----")
                    sw.WriteLine("Error - {0}", cadenaPrueba)
                    sw.WriteLine("")
                Else
                    sw.WriteLine("...[>] Ok")
                End If


            End Using
            ' The returned text is the whole report, and it ends with the newline written by the
            ' last case.
            sw.Flush()
            Return sw.ToString()
        End Using
    End Function
End Class
End Namespace
