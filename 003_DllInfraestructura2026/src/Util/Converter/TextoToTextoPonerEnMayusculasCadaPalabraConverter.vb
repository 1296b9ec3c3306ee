Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup

Namespace Util.Converter

    ''' <summary>
    ''' Convierte automáticamente el texto entrante con palabras separadas por espacios,
    ''' pasándolo a otro texto en el que cada palabra va con la letra inicial en mayúsculas
    ''' y el resto en minúsculas.
    ''' Para ello, primero se pone todo el texto en minúsculas
    ''' y luego se ponen a mayúsculas la primera letra de cada palabra en el texto
    ''' saliente
    ''' </summary>
    <ValueConversion(GetType(String), GetType(String))>
    Public Class TextoToTextoPonerEnMayusculasCadaPalabraConverter
        Inherits MarkupExtension
        Implements IValueConverter
        Implements IDisposable


        ''' <summary>
        ''' Lowers the whole text first, then walks it one character at a time, keeping letters,
        ''' digits, punctuation and separators and dropping every other character; tabs, line breaks
        ''' and symbols such as '$' fall in none of the three tests and vanish. A letter or digit is
        ''' upper-cased when it opens the text or follows a separator or punctuation. Null, empty or
        ''' whitespace-only input gives String.Empty without entering the loop.
        ''' </summary>
        Public Shared Function PonerEnMayusculasCadaPalabra(paramFraseDeEntrada As String) As String

            If String.IsNullOrWhiteSpace(paramFraseDeEntrada) Then Return String.Empty

            Try
                'set a source string/sentence
                Dim vlb As New StringBuilder
                ' ToLower uses the current culture, and the later ToUpper restores capitals only
                ' at word starts, so "MANCHA" ends as "Mancha".
                paramFraseDeEntrada = paramFraseDeEntrada.ToLower()
                Dim vlLongitudInicial = paramFraseDeEntrada.Length
                Dim vlPosicion = 0              'Siguiente posición
                Dim vlPrimeraLeyenda = False    'Marca el inicio de la primera palabra
                Dim vlSeparador = False         'Marca el separador entre palabras
                For Each vlCaracter In paramFraseDeEntrada
                    vlPosicion += 1
                    ' Only the very first character arms the capital flag by position; after that
                    ' only punctuation or a separator arms it again.
                    If vlPosicion = 1 Then
                        vlPrimeraLeyenda = True
                    End If
                    'carácter actual es de puntuación???
                    If Char.IsPunctuation(vlCaracter) Then
                        vlPrimeraLeyenda = True
                        vlSeparador = True
                        vlb.Append(vlCaracter)
                    End If

                    'es un separador?
                    If Char.IsSeparator(vlCaracter) Then
                        vlPrimeraLeyenda = True
                        vlSeparador = False
                        vlb.Append(vlCaracter)

                    End If

                    'Es un caracter alfanumérico?
                    If Char.IsLetterOrDigit(vlCaracter) Then
                        'Estado anterior = No es un carácter alfanumérico
                        'Estado actual= Es un caracter alfanumérico
                        'Esto significa que el Caracter de puntuacion ha terminado.
                        'Por tanto solo meto el separador si se
                        'ha venido de un caracter de puntuación.
                        'En otro caso coloco un carácter blanco.
                        If vlSeparador Then
                            vlb.Append(" ")
                            vlSeparador = False
                        End If
                        If vlPrimeraLeyenda Then
                            vlb.Append(System.Char.ToUpper(vlCaracter))
                            vlPrimeraLeyenda = False
                        Else
                            vlb.Append(vlCaracter)
                        End If
                    End If

                Next


                Return vlb.ToString()
            Catch ex As Exception
                ' The failure is reported as a new Exception whose message carries the local time,
                ' the module, type and method names, the already lowered input and the original
                ' message; only that message text of the original exception travels with it.
                Dim vlMensaje As String
                Using vlSw As New StringWriter
                    vlSw.WriteLine("----")
                    vlSw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
                    vlSw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    vlSw.WriteLine("Error no previsto.")
                    vlSw.WriteLine("Texto Tratado ")
                    vlSw.WriteLine("[{0}]", paramFraseDeEntrada)
                    vlSw.WriteLine("Mensaje de error del sistema:")
                    vlSw.WriteLine("[{0}]", ex.Message)
                    vlSw.WriteLine("/ Eof")
                    vlSw.Flush()
                    vlMensaje = vlSw.ToString()
                End Using
                Throw New Exception(vlMensaje)
            End Try
        End Function




        ''' <summary>
        ''' Self-check that runs one sample sentence through PonerEnMayusculasCadaPalabra and
        ''' returns "Test 001  " followed by "Ok", or by the input, expected and computed texts when
        ''' they differ.
        ''' </summary>
        Public Shared Function Test() As String
            Using vlSw As New StringWriter()
                Dim vlTextoFuente As String = "Test 001  "
                Dim vlTextoDeEntrada As String = " en un lugar de la mancha,de cuyo nombre: no quiero.Acordarme."
                Dim vlTextoEsperado As String = " En Un Lugar De La Mancha, De Cuyo Nombre: No Quiero. Acordarme."
                Dim vlTextoResultante As String
                vlTextoResultante = TextoToTextoPonerEnMayusculasCadaPalabraConverter.PonerEnMayusculasCadaPalabra(vlTextoDeEntrada)

                vlSw.Write(vlTextoFuente)
                If Not String.Equals(vlTextoEsperado, vlTextoResultante) Then
                    vlSw.WriteLine("Problema")
                    vlSw.WriteLine("texto Original  [{0}]", vlTextoDeEntrada)
                    vlSw.WriteLine("texto Esperado  [{0}]", vlTextoEsperado)
                    vlSw.WriteLine("texto Calculado [{0}]", vlTextoResultante)
                    vlSw.WriteLine("/Eof")
                Else
                    vlSw.WriteLine("      Ok  ")
                End If

                vlSw.Flush()
                Return (vlSw.ToString())
            End Using
        End Function


        ''' <summary>
        ''' Esta función es para poder usarla en las ligaduras 
        ''' que requieren de manera explicita el pasar unicamente un Target de entrada
        ''' <code>
        ''' Dim otroTextoListoParaUsarse As <see cref="String"/>
        '''</code></summary>
        ''' <param name="paramTextoOriginal">Texto a convertir</param>
        ''' <returns>Texto COnvertido</returns>
        Public Function Convert(paramTextoOriginal As String) As String
            ' Follows the shared method's rules, so null or blank input returns String.Empty here
            ' too.
            Return (TextoToTextoPonerEnMayusculasCadaPalabraConverter.PonerEnMayusculasCadaPalabra(paramTextoOriginal))
        End Function


        ''' <summary>
        ''' Always throws NotImplementedException, since title casing leaves no record of the
        ''' original capitals to restore.
        ''' </summary>
        Public Function ConvertBack(paramTextoTipoTitulo As String) As String
            Throw New NotImplementedException("No implementada")
        End Function


        ''' <summary>
        ''' Null input, or any target type other than exactly String, throws before conversion;
        ''' IsNot compares type identity, so a binding whose target type is Object is rejected.
        ''' Errors inside the conversion, including the one rebuilt by PonerEnMayusculasCadaPalabra,
        ''' become DependencyProperty.UnsetValue, which makes WPF fall back to the binding's
        ''' FallbackValue or the property default.
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            If targetType IsNot GetType(String) Then Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.string] ", NameOf(targetType))

            Try

                ' System.Convert.ToString turns any non-string value into text first, so numbers
                ' and other objects are title-cased through their string form.
                Return (Convert(System.Convert.ToString(value)))
            Catch ex As Exception
                Return (DependencyProperty.UnsetValue)
            End Try


        End Function

        ''' <summary>
        ''' Always throws, so a TwoWay binding fails when the target pushes a value back.
        ''' </summary>
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException("No implementada")


        End Function

        ''' <summary>
        ''' Returning the same instance lets XAML use the class directly as a markup extension in a
        ''' Converter attribute, without declaring it as a resource.
        ''' </summary>
        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            Return Me
        End Function

#Region "Region IDisposable"
        ''' <summary>
        ''' Set by Dispose(True) and reported through IsDisposed; no conversion member checks it, so
        ''' conversions keep working after disposal.
        ''' </summary>
        Private campoDisposedValue As Boolean
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        Protected Overridable Overloads Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    campoDisposedValue = True
                    MyBase.Finalize()
                End If
            Else
            End If
        End Sub


        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
