Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup
Imports System.Xml

Namespace Util.Converter

    ''' <summary>
    ''' Conversor que pasa  de texto normal a texto unicode
    ''' </summary>
    <ValueConversion(GetType(String),
                     GetType(String))>
    Public Class TextoToUnicodeConverter
        Inherits MarkupExtension
        Implements IValueConverter
        Implements IDisposable


        ''' <summary>
        ''' Función de conversión de cadena de texto normal a Texto Unicode
        ''' </summary>
        ''' <param name="paramTextoNormal">Texto Normal</param>
        ''' <returns>texto en Unicode</returns>
        Public Shared Function Convert(paramTextoNormal As String) As String
            ' Null input throws ArgumentNullException and empty or whitespace-only input throws
            ' ArgumentException; in the binding wrapper both end as UnsetValue.
            ArgumentException.ThrowIfNullOrWhiteSpace(paramTextoNormal, NameOf(paramTextoNormal))

            'Conversion simple en la que se borran caracteres especiales
            Dim caracterRetornoCarro As Char = CChar(Char.ConvertFromUtf32(&HD))
            Dim caracterSaltoLinea As Char = CChar(Char.ConvertFromUtf32(&HA))
            Dim textoSaneadoCaracteSinEspeciales As String = paramTextoNormal
            ' Each carriage return and line feed is deleted: "A", CR, LF, "B" gives "AB".
            textoSaneadoCaracteSinEspeciales = textoSaneadoCaracteSinEspeciales.Replace(caracterRetornoCarro.ToString, String.Empty)
            textoSaneadoCaracteSinEspeciales = textoSaneadoCaracteSinEspeciales.Replace(caracterSaltoLinea.ToString, String.Empty)

            'Quito el Marcador (#) que me ha puesto el usuario en el texto entrante.
            Dim caraterQueSeVaAQuitar As String = "#"
            ' Every '#' typed by the user is escaped as "#35#", 35 being the code of '#'. After
            ' this step every '#' in the text belongs to a #code# group, which is what lets
            ' ConvertBack split on it: "a#b" becomes "a#35#b".
            Dim caraterQueSeVaAPoner As String = "#" & System.Convert.ToInt32("#"c) & "#"
            Dim vlSalidaSinMarcadorPalo As String
            vlSalidaSinMarcadorPalo = textoSaneadoCaracteSinEspeciales.Replace(caraterQueSeVaAQuitar, caraterQueSeVaAPoner)
            Dim vlSalidaUnicode As String
            ' The output starts as the escaped text, so input with no character above 127 skips
            ' the loop and comes back with only the line-break and '#' substitutions; "Hola :
            ' caracola" is returned unchanged.
            vlSalidaUnicode = vlSalidaSinMarcadorPalo

            'Compruebo que el texto entrante requiere tratamiento unicode
            Dim esUnicode = IsUnicode(vlSalidaSinMarcadorPalo)


            'Convierto solo si es necesario.
            If esUnicode Then
                'Primero vacio la salida porque ya he pasado el valor a convertir a la variable vlSalidaSinMarcadorPalo
                vlSalidaUnicode = String.Empty
                'Recorro la entrada caracter a caracter 
                For Each caracterFuente In vlSalidaSinMarcadorPalo
                    'Obtengo el valor numérico del caracter
                    Dim valNum As Integer = System.Convert.ToInt32(caracterFuente)
                    'Inicialmente el caracter de salida es el mismo que el de entrada
                    Dim valorCalculado As String = CStr(caracterFuente)
                    'Si el caracter actual no es válido, oparlo a un formato # Unicode #
                    If valNum > 255 OrElse valNum < 0 Then
                        ' Only code units above 255 are escaped, so Latin-1 letters such as 'ñ'
                        ' pass through even though IsUnicode flagged the text; a character with
                        ' code 273 becomes "#273#".
                        valorCalculado = "#" & System.Convert.ToString(valNum) & "#"
                    End If
                    vlSalidaUnicode = vlSalidaUnicode & valorCalculado

                Next
            End If


            Return (vlSalidaUnicode)
        End Function


        ''' <summary>
        ''' Función de conversión de cadena de texto Unicode a Texto Normal
        ''' </summary>
        ''' <param name="paramTextoUnicode">Texto en UNICODE</param>
        ''' <returns>texto normal</returns>
        Public Shared Function ConvertBack(paramTextoUnicode As String) As String
            ' Same blank-input rule as Convert: null throws ArgumentNullException, empty or
            ' whitespace-only throws ArgumentException.
            ArgumentException.ThrowIfNullOrWhiteSpace(paramTextoUnicode, NameOf(paramTextoUnicode))

            Dim unicodeString As String = paramTextoUnicode

            Dim i As Integer
            Dim arrUnicode As String()
            Dim vlDelimitadorAUsar As Char = "#"c
            ' Splitting on '#' leaves plain text at even indexes and codes at odd ones:
            ' "a#273#b#35#c" gives {"a","273","b","35","c"}, indexes 1 and 3 become the characters
            ' with codes 273 and 35, and the join restores a real '#'.
            arrUnicode = unicodeString.Split(vlDelimitadorAUsar)
            For i = 1 To arrUnicode.GetUpperBound(0) Step 2
                Dim intUni As Integer
                ' A non-numeric odd segment makes ToInt32 throw FormatException, and ToChar throws
                ' OverflowException above 65535; neither is caught here, so the caller receives
                ' them.
                intUni = System.Convert.ToInt32(arrUnicode(i))
                Dim vlCaracter As Char = System.Convert.ToChar(intUni)
                ' Assigning the Char into the String array stores it as a one-character string,
                ' ready for String.Join.
                arrUnicode(i) = vlCaracter
            Next
            Dim unicodeStringFormateado As String = String.Join("", arrUnicode)

            Return (unicodeStringFormateado)
        End Function

#Region "Region de pruebas unitarias"

        ''' <summary>
        ''' Función que indica si en una cadena hay un texto unicode o no 
        ''' </summary>
        ''' <param name="paramTexto">Texto a analizar</param>
        ''' <returns>True si hay que convertir a Unicode. En otro caso False</returns>
        Public Shared Function IsUnicode(paramTexto As String) As Boolean
            ' ASCII.GetByteCount gives one byte per character, writing a '?' for anything above
            ' 127, while UTF-8 needs two to four bytes for those characters, so the counts differ
            ' exactly when the text holds a character above 127. For "ñandú" ASCII counts 5 and
            ' UTF-8 counts 7.
            Dim vlBytesSinUnicode As Integer = System.Text.Encoding.ASCII.GetByteCount(paramTexto)
            Dim vlBytesConUnicode As Integer = System.Text.Encoding.UTF8.GetByteCount(paramTexto)

            Return (vlBytesSinUnicode <> vlBytesConUnicode)
        End Function


        ''' <summary>
        ''' Runs two round trips through Convert and ConvertBack and two through XmlConvert, writing
        ''' "Funciona" or "Error" after each comparison, and returns the collected report.
        ''' </summary>
        Private Function Test() As String
            Dim vlSw As StringWriter = New StringWriter()
            Try
                vlSw.WriteLine("Pruebas de la clase [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)

                vlSw.WriteLine("Prueba 01")
                Dim cadenaEscritaNormalitaInicial As String = "Sau đó một số phụ âm đầu biến đổi cho tới ngày nay."
                vlSw.WriteLine("Valor inicial      [{0}]", cadenaEscritaNormalitaInicial)
                Dim cadenaUnicode As String
                cadenaUnicode = TextoToUnicodeConverter.Convert(cadenaEscritaNormalitaInicial)
                vlSw.WriteLine("Valor Unicode      [{0}]", cadenaUnicode)
                Dim cadenaEscritaNormalitaInicialReconvertida As String
                cadenaEscritaNormalitaInicialReconvertida = TextoToUnicodeConverter.ConvertBack(cadenaUnicode)
                vlSw.WriteLine("Valor reconvertido [{0}]", cadenaEscritaNormalitaInicialReconvertida)

                If String.Equals(cadenaEscritaNormalitaInicial, cadenaEscritaNormalitaInicialReconvertida) Then
                    vlSw.WriteLine("Funciona")
                Else
                    vlSw.WriteLine("Error")
                End If

                ' The module name without extension and the class name are handed to IniFileXml
                ' and WriteValue, together with each sample and its encoded form under names
                ' prefixed with the test number.
                Dim vlNombreDeSeccion As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Dim vlNombreDeLaClave As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

                Using vlIni As Dll_Infraestructura2026.Util.Ini.IIniFile = New Dll_Infraestructura2026.Util.Ini.IniFileXml(vlNombreDeSeccion)

                    vlIni.WriteValue(vlNombreDeLaClave, "01cadenaEscritaNormalitaInicial", cadenaEscritaNormalitaInicial)
                    vlIni.WriteValue(vlNombreDeLaClave, "01cadenaUnicode", cadenaUnicode)


                    vlSw.WriteLine("Prueba 02")
                    cadenaEscritaNormalitaInicial = "Hola : caracola"
                    vlSw.WriteLine("Valor inicial      [{0}]", cadenaEscritaNormalitaInicial)
                    cadenaUnicode = TextoToUnicodeConverter.Convert(cadenaEscritaNormalitaInicial)
                    vlSw.WriteLine("Valor Unicode      [{0}]", cadenaUnicode)
                    cadenaEscritaNormalitaInicialReconvertida = TextoToUnicodeConverter.ConvertBack(cadenaUnicode)
                    vlSw.WriteLine("Valor reconvertido [{0}]", cadenaEscritaNormalitaInicialReconvertida)

                    If String.Equals(cadenaEscritaNormalitaInicial, cadenaEscritaNormalitaInicialReconvertida) Then
                        vlSw.WriteLine("Funciona")
                    Else
                        vlSw.WriteLine("Error")
                    End If

                    vlIni.WriteValue(vlNombreDeLaClave, "02cadenaEscritaNormalitaInicial", cadenaEscritaNormalitaInicial)
                    vlIni.WriteValue(vlNombreDeLaClave, "02cadenaUnicode", cadenaUnicode)


                    vlSw.WriteLine("Prueba 03 XML")
                    cadenaEscritaNormalitaInicial = "Sau đó một số phụ âm đầu biến đổi cho tới ngày nay."
                    vlSw.WriteLine("Valor inicial      [{0}]", cadenaEscritaNormalitaInicial)
                    ' EncodeLocalName writes characters not allowed in an XML name as _xHHHH_
                    ' sequences and DecodeName reverses them, so these cases compare the library's
                    ' own escaping with this class's.
                    cadenaUnicode = System.Xml.XmlConvert.EncodeLocalName(cadenaEscritaNormalitaInicial)
                    vlSw.WriteLine("Valor Unicode      [{0}]", cadenaUnicode)
                    cadenaEscritaNormalitaInicialReconvertida = XmlConvert.DecodeName(cadenaUnicode)
                    vlSw.WriteLine("Valor reconvertido [{0}]", cadenaEscritaNormalitaInicialReconvertida)

                    If String.Equals(cadenaEscritaNormalitaInicial, cadenaEscritaNormalitaInicialReconvertida) Then
                        vlSw.WriteLine("Funciona")
                    Else
                        vlSw.WriteLine("Error")
                    End If

                    vlIni.WriteValue(vlNombreDeLaClave, "03cadenaEscritaNormalitaInicial", cadenaEscritaNormalitaInicial)
                    vlIni.WriteValue(vlNombreDeLaClave, "03cadenaUnicode", cadenaUnicode)


                    vlSw.WriteLine("Prueba 04 XML")
                    cadenaEscritaNormalitaInicial = "Hola : caracola"
                    vlSw.WriteLine("Valor inicial      [{0}]", cadenaEscritaNormalitaInicial)
                    cadenaUnicode = System.Xml.XmlConvert.EncodeLocalName(cadenaEscritaNormalitaInicial)
                    vlSw.WriteLine("Valor Unicode      [{0}]", cadenaUnicode)
                    cadenaEscritaNormalitaInicialReconvertida = XmlConvert.DecodeName(cadenaUnicode)
                    vlSw.WriteLine("Valor reconvertido [{0}]", cadenaEscritaNormalitaInicialReconvertida)

                    If String.Equals(cadenaEscritaNormalitaInicial, cadenaEscritaNormalitaInicialReconvertida) Then
                        vlSw.WriteLine("Funciona")
                    Else
                        vlSw.WriteLine("Error")
                    End If

                    vlIni.WriteValue(vlNombreDeLaClave, "04cadenaEscritaNormalitaInicial", cadenaEscritaNormalitaInicial)
                    vlIni.WriteValue(vlNombreDeLaClave, "04cadenaUnicode", cadenaUnicode)

                End Using


                vlSw.Flush()
                Return (vlSw.ToString())
            Finally
                If vlSw IsNot Nothing Then
                    vlSw.Dispose()
                End If
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Null input or a target type other than exactly String throws to the caller; any failure
        ''' inside the conversion, including the blank-input checks of the shared Convert, becomes
        ''' DependencyProperty.UnsetValue.
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            If targetType IsNot GetType(String) Then Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.string] ", NameOf(targetType))

            Try

                Return (Convert(System.Convert.ToString(value)))
            Catch ex As Exception
                Return (DependencyProperty.UnsetValue)
            End Try


        End Function

        ''' <summary>
        ''' The reverse direction follows the same rules, so a non-numeric group or a code above
        ''' 65535 in the edited text ends as UnsetValue, not as an exception.
        ''' </summary>
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            If targetType IsNot GetType(String) Then Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.String] ", NameOf(targetType))

            Try

                Return (ConvertBack(System.Convert.ToString(value)))
            Catch ex As Exception
                Return (DependencyProperty.UnsetValue)
            End Try


        End Function

        ''' <summary>
        ''' Returning the instance lets XAML use the class inline as a markup extension.
        ''' </summary>
        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            Return Me
        End Function

#Region "Region IDisposable"
        ''' <summary>
        ''' Set by Dispose(True) and exposed through IsDisposed; the conversion members never read
        ''' it.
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
                Else
                End If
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
