Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows.Controls

''' <summary>
''' WPF validation rule for ISO 8601 date text. The string overload does the actual check
''' through ControlFechas.LaFechaEsCorrecta; the binding override feeds it the value, gathers
''' every problem into a list and turns that list into one report text.
''' </summary>
Public Class FechaIso8601ValidationRule
    Inherits ValidationRule

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Factory equivalent to calling New.
    ''' </summary>
    Public Shared Function CreateNew() As FechaIso8601ValidationRule
        Return New FechaIso8601ValidationRule()
    End Function

    ''' <summary>
    ''' Blank text is rejected here, so LaFechaEsCorrecta is called only with non-blank input;
    ''' its result is returned unchanged.
    ''' </summary>
    Public Overloads Function Validate(paramCadenaConFechaIso8601 As String) As ValidationResult2026
        If String.IsNullOrWhiteSpace(paramCadenaConFechaIso8601) Then
            Return New ValidationResult2026(False, "ERROR - Regla de negocio: La cadena con la fecha en formato ISO 8601 tiene un valor NULL, Empty o WhiteSpace. No se admite como válido")
        Else
            Dim resultadoFecha As ValidationResult2026 = Util.Fechas.ControlFechas.LaFechaEsCorrecta(paramCadenaConFechaIso8601)
            Return resultadoFecha
        End If
    End Function

    Public Overrides Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult
        ' The starting result is invalid; every path that finishes the Try replaces it.
        Dim resultado As New ValidationResult(False, "Proceso [Validate] no ejecutado")
        Dim listaErrores As New List(Of String)
        Dim cadena As String = String.Empty
        Try
            ' A null culture falls back to the current culture for the message writers.
            If paramCultureInfo Is Nothing Then paramCultureInfo = CultureInfo.CurrentCulture
            ' A null value records an error and leaves cadena as String.Empty.
            If paramValue Is Nothing Then
                Dim textoValorNulo As String
                Using swValorNulo As New StringWriter(paramCultureInfo)
                    swValorNulo.WriteLine("ERROR - Regla de negocio, El objeto a validar No puede tener un valor [NULL]")
                    swValorNulo.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [string]")
                    swValorNulo.WriteLine("y en realidad contiene un valor [Nothing] ")
                    swValorNulo.Flush()
                    textoValorNulo = swValorNulo.ToString()
                End Using
                listaErrores.Add(textoValorNulo)
            End If
            ' Conversion is tried only when no null error was recorded, so paramValue is not
            ' Nothing inside this block.
            If listaErrores.Count = 0 Then
                Try
                    ' CStr also converts numbers and other convertible values to text; only
                    ' values it cannot convert reach the Catch.
                    cadena = CStr(paramValue)
                Catch exConversion As Exception
                    Dim textoConversion As String
                    Using swConversion As New StringWriter(paramCultureInfo)
                        swConversion.WriteLine("Problemas de conversión")
                        swConversion.WriteLine("ERROR - Regla de negocio, El objeto a validar Debe ser sel tipo [String]")
                        swConversion.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [String]")
                        swConversion.WriteLine("Pero contiene un objeto del tipo : {0}", paramValue.GetType())
                        swConversion.WriteLine("Problema: {0}", exConversion.Message)
                        swConversion.Flush()
                        textoConversion = swConversion.ToString()
                    End Using
                    listaErrores.Add(textoConversion)
                End Try
            End If
            ' The date check runs even after an earlier error, with cadena still empty. For
            ' example, a null value ends with two entries: the null message and the
            ' blank-string message from the typed Validate.
            Dim resultadoFecha As ValidationResult2026 = Validate(cadena)
            If Not resultadoFecha.IsValid Then listaErrores.Add(resultadoFecha.ErrorContent.ToString())
            If listaErrores.Count > 0 Then
                Dim informe As String
                Using swInforme As New StringWriter(CultureInfo.CurrentCulture)
                    ' Write rather than WriteLine, so these two heading texts and the first
                    ' error line run together on one line.
                    swInforme.Write("Validación de Una Pareja de nombres de fichero")
                    swInforme.Write("Is Valid [False]")
                    For Each linea As String In listaErrores
                        swInforme.WriteLine(linea)
                    Next
                    ' Closing marker appended after the last error line.
                    swInforme.Write("'/Eof")
                    swInforme.Flush()
                    informe = swInforme.ToString()
                End Using
                resultado = New ValidationResult(False, informe)
            Else
                ' All checks passed: the result is valid with empty error content.
                resultado = New ValidationResult(True, String.Empty)
            End If
        Catch ex As Exception
            ' An exception inside the Try becomes an invalid result, so the binding engine
            ' gets a result instead of an exception. Its content is a report with the local
            ' time, the module, type and method name, and the exception type and message.
            Dim informeError As String
            Using swError As New StringWriter(CultureInfo.CurrentCulture)
                swError.WriteLine()
                swError.WriteLine("----")
                swError.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                swError.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                swError.WriteLine("----")
                swError.WriteLine("PROBLEMAS")
                swError.WriteLine("----")
                swError.WriteLine("Datos del error")
                swError.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    swError.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        swError.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        swError.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    swError.WriteLine("Message: [{0}]", ex.Message)
                End If
                swError.WriteLine()
                swError.WriteLine("/ Eof")
                swError.Flush()
                informeError = swError.ToString()
            End Using
            resultado = New ValidationResult(False, informeError)
        End Try
        Return resultado
    End Function

End Class
