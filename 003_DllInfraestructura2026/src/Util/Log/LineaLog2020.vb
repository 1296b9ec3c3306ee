Imports System.Globalization

Namespace Util.Log
    ''' <summary>
    ''' Estructura que almacena los valores de una fila de log
    ''' </summary>
    Public Class LineaLog2020
        Implements IDisposable

        ''' <summary>
        ''' The timestamp text is fixed once at construction, in UTC, and is private so callers
        ''' cannot change it. Every row of the entry shows this same time.
        ''' </summary>
        Private Property Hora() As String
        ''' <summary>
        ''' None suppresses the entry-type column in the first row written by WriteLineaLog.
        ''' </summary>
        Public Property EntryType() As MyEventLogEntryType
        ''' <summary>
        ''' Optional; a blank value leaves the location column out of the row.
        ''' </summary>
        Public Property LocalizacionDelEvento() As String
        ''' <summary>
        ''' May contain line breaks; WriteLineaLog turns each non-empty line into its own row.
        ''' </summary>
        Public Property TextoDelEvento() As String

        ''' <summary>
        ''' The format strings are built here from the widths, before any Write method can run. The
        ''' width initializers have already run at this point, so TamañoCadenaHora 22 gives the
        ''' format "| {0,-22}".
        ''' </summary>
        Public Sub New()
            _CadenaFormatoHora = "| {0,-" & TamañoCadenaHora & "}"
            _CadenaFormatoEntryType = " | {0,-" & TamañoCadenaEntryType & "}"
            _CadenaFormatoLocalizacionDelEvento = " | {0,-" & TamañoCadenaLocalizacionDelEvento & "}"
            _CadenaFormatoTextoDelEvento = " | {0,-" & TamañoCadenaTextoDelEvento & "}"
            ' The pattern yields exactly 22 characters: the date is 4 + 1 + 2 + 1 + 2 = 10, the
            ' spaced T is 3, HH:mm:ss is 8 and Z is 1, giving 10 + 3 + 8 + 1 = 22. This matches
            ' TamañoCadenaHora, so the column needs no padding.
            Dim Ahora As DateTime = DateTime.UtcNow
            Hora = String.Format(CultureInfo.CurrentCulture, "{0,4:0000}-{1,2:00}-{2,2:00} T {3,2:00}:{4,2:00}:{5,2:00}Z", Ahora.Year, Ahora.Month, Ahora.Day, Ahora.Hour, Ahora.Minute, Ahora.Second)
            ' The defaults are the Information type and an empty location and text; the overloads
            ' below replace only the values they receive.
            EntryType = MyEventLogEntryType.Information
            LocalizacionDelEvento = String.Empty
            TextoDelEvento = String.Empty
        End Sub

        ''' <summary>
        ''' Shared factory that is equivalent to the parameterless constructor.
        ''' </summary>
        Public Shared Function CreateNew() As LineaLog2020
            Return New LineaLog2020
        End Function

        ''' <summary>
        ''' Each overload first calls Me.New() so the timestamp and format strings are set before
        ''' its own values are stored; Nothing is accepted for any string.
        ''' </summary>
        Public Sub New(paramEntryType As MyEventLogEntryType, paramLocalizacionDelEvento As String, paramTextoDelEvento As String)
            Me.New()
            Me.EntryType = paramEntryType
            Me.LocalizacionDelEvento = paramLocalizacionDelEvento
            Me.TextoDelEvento = paramTextoDelEvento
        End Sub

        ''' <summary>
        ''' Leaves the location empty, so its column is omitted when the row is written.
        ''' </summary>
        Public Sub New(paramEntryType As MyEventLogEntryType, paramTextoDelEvento As String)
            Me.New()
            Me.EntryType = paramEntryType
            Me.TextoDelEvento = paramTextoDelEvento
        End Sub

        ''' <summary>
        ''' Keeps the Information type and an empty location.
        ''' </summary>
        Public Sub New(paramTextoDelEvento As String)
            Me.New()
            Me.TextoDelEvento = paramTextoDelEvento
        End Sub

        ''' <summary>
        ''' En esta clase controlamos el width de los diferentes campos y su formato
        ''' </summary>
        Private ReadOnly Property TamañoCadenaHora() As Integer = 22
        ''' <summary>
        ''' Column widths in characters. The format strings pad shorter values with spaces on the
        ''' right but never cut longer ones, so a long text widens its row.
        ''' </summary>
        Private ReadOnly Property TamañoCadenaEntryType() As Integer = 12
        Private ReadOnly Property TamañoCadenaLocalizacionDelEvento() As Integer = 40
        Private ReadOnly Property TamañoCadenaTextoDelEvento() As Integer = 60

        ''' <summary>
        ''' En esta clase controlamos el width de los diferentes campos y su formato
        ''' </summary>
        Private ReadOnly Property CadenaFormatoHora() As String
        ''' <summary>
        ''' Set only in the constructor through their backing fields; Dispose sets them to Nothing.
        ''' </summary>
        Private ReadOnly Property CadenaFormatoEntryType() As String
        Private ReadOnly Property CadenaFormatoLocalizacionDelEvento() As String
        Private ReadOnly Property CadenaFormatoTextoDelEvento() As String

        ''' <summary>
        ''' Devuelve las cabeceras con un formato específico para que sean compatibles con la tabla del log
        ''' </summary>
        ''' <returns>Devuelve un string con las cabeceras</returns>
        ''' <remarks>La función tiene que ser la que conoce el ancho de los campos para formatearlo</remarks>
        Public Function WriteCabeceras() As String
            Dim Msg As String
            Using sw As New System.IO.StringWriter(CultureInfo.CurrentCulture)
                '/// Me gustaria poder poner estos parametros de alguna forma en la clase master
                sw.Write("┌")
                ' Border segments are the width plus 2 for the hour and type columns and plus 1
                ' for the text column. The {0,-N} padding has no effect because the dash strings
                ' are already longer than N. With 22, 12 and 60, the top border is 1 + 24 + 1 + 14
                ' + 1 + 61 + 1 = 103 characters.
                sw.Write("{0,-" & TamañoCadenaHora & "}", New String("─"c, TamañoCadenaHora + 2))
                sw.Write("┬")
                sw.Write("{0,-" & TamañoCadenaEntryType & "}", New String("─", TamañoCadenaEntryType + 2))
                sw.Write("┬")
                sw.Write("{0,-" & TamañoCadenaTextoDelEvento & "}", New String("─", TamañoCadenaTextoDelEvento + 1))
                sw.Write("┐")
                sw.WriteLine("")
                ' The title row uses the same format strings as data rows. Widths of 2 + 22, 3 +
                ' 12 and 3 + 60 plus a closing bar also give 103 characters, so it lines up with
                ' the borders. The header has no location column.
                sw.Write(CadenaFormatoHora, " Fecha y hora ")
                sw.Write(CadenaFormatoEntryType, " Evento ")
                sw.Write(CadenaFormatoTextoDelEvento, " Descripción ")
                sw.Write("|")
                sw.WriteLine("")
                ' Separator under the titles, with the same segment lengths as the top border. No
                ' newline follows; the caller's WriteLine ends it.
                sw.Write("├")
                sw.Write("{0,-" & TamañoCadenaHora & "}", New String("─"c, TamañoCadenaHora + 2))
                sw.Write("┼")
                sw.Write("{0,-" & TamañoCadenaEntryType & "}", New String("─", TamañoCadenaEntryType + 2))
                sw.Write("┼")
                sw.Write("{0,-" & TamañoCadenaTextoDelEvento & "}", New String("─", TamañoCadenaTextoDelEvento + 1))
                sw.Write("┘")
                sw.Write("")
                sw.Flush()
                Msg = sw.ToString
            End Using
            Return Msg
        End Function

        ''' <summary>
        ''' Devuelve una cadena  que es compatible con el formato de linea de log
        ''' </summary>
        ''' <returns>Devuelve una cadena  que es compatible con el formato de linea de log</returns>
        Public Function WriteLineaLog() As String
            ' Environment.NewLine is the only separator, so any other break character inside the
            ' text stays within its piece.
            Dim MascaraString(0) As String
            MascaraString(0) = Environment.NewLine
            ' A Nothing text is split as empty. RemoveEmptyEntries drops blank lines, so A, an
            ' empty line and B give 2 pieces.
            Dim ArrayLineasLog As String() = If(Me.TextoDelEvento, String.Empty).Split(MascaraString, StringSplitOptions.RemoveEmptyEntries)
            Dim ContadorLineas As Integer = ArrayLineasLog.Length
            ' A blank text is replaced on the object itself, so after this call TextoDelEvento
            ' reads Sin descripción, and exactly one row is produced.
            If String.IsNullOrWhiteSpace(Me.TextoDelEvento) Then
                Me.TextoDelEvento = "Sin descripción"
                ArrayLineasLog = New String() {Me.TextoDelEvento}
                ContadorLineas = 1
            End If
            Dim RetornoMsg As String = String.Empty
            ' One piece gives a single row; more pieces give a full first row plus one
            ' continuation row per extra piece.
            Select Case ContadorLineas
                Case Is = 0
                    '/// Estado no deseable
                    Using swE As New System.IO.StringWriter
                        swE.WriteLine("Función WriteLineaLog(")
                        swE.WriteLine("{0-30] - [{1}] ", "contadorLineas   ", ContadorLineas)
                        swE.WriteLine("{0-30] - [{1}] ", " Me.Hora   ", Me.Hora)
                        swE.WriteLine("{0-30] - [{1}] ", "CadenaFormatoEntryType", Me.EntryType.ToString())
                        If String.IsNullOrWhiteSpace(Me.LocalizacionDelEvento) Then
                            swE.WriteLine("{0-30] - [{1}] ", "Localización   ", "No existe")
                        Else
                            swE.WriteLine("{0-30] - [{1}] ", " CadenaFormatoLocalizacionDelEvento", Me.LocalizacionDelEvento)
                        End If
                        If String.IsNullOrWhiteSpace(Me.TextoDelEvento) Then
                            swE.WriteLine("{0-30] - [{1}] ", "TextoDelEvento   ", "No existe")
                        Else
                            swE.WriteLine("{0-30] - [{1}] ", "TextoDelEvento   ", Me.TextoDelEvento)
                        End If
                        swE.WriteLine("---")
                        swE.WriteLine(" PROBLEMA GORDO - Revisa el código, nunca debe pasar por este lugar")
                        swE.WriteLine("Devuelve una cadena con una linEa preparada para escribirse en un fichero LOG")
                        swE.WriteLine("Error indeterminado del tipo del tipo [ System.Exception]")
                        '/// Ordenamos el buffer
                        swE.Flush()
                        Throw New LogSencillo2020Exception(Nothing, Nothing, False, Nothing, Nothing, swE.ToString, Nothing)
                    End Using
                Case Is = 1
                    '/// Estado  habitual
                    Using swe As New System.IO.StringWriter
                        '/// Siempre deberá existir la cabecera ya que proviene de grabar un error producido
                        swe.Write(CadenaFormatoHora, Me.Hora)
                        ' Columns are written only when present, so an entry with type None or no
                        ' location has its later columns shifted left. No closing bar is added to
                        ' data rows.
                        If Me.EntryType = MyEventLogEntryType.None Then
                            '/// No hacemos nada 
                        Else
                            swe.Write(CadenaFormatoEntryType, Me.EntryType.ToString)
                        End If
                        If String.IsNullOrWhiteSpace(Me.LocalizacionDelEvento) Then
                            '/// No hacemos nada
                        Else
                            swe.Write(CadenaFormatoLocalizacionDelEvento, Me.LocalizacionDelEvento)
                        End If
                        If String.IsNullOrWhiteSpace(Me.TextoDelEvento) Then
                            '/// No hacemos nada
                        Else
                            ' In the single-row case the only split piece is written.
                            swe.Write(CadenaFormatoTextoDelEvento, ArrayLineasLog(0))
                        End If
                        '/// Buffer
                        swe.Flush()
                        RetornoMsg = swe.ToString
                    End Using
                Case Else
                    '/// [ContadorLineas>1] Caso excepcional
                    Using swe As New System.IO.StringWriter
                        ' i numbers the pieces from 1; it decides which piece gets the full first
                        ' row and supplies the Linea label.
                        Dim i As Integer = 0
                        For Each TextoString As String In ArrayLineasLog
                            i += 1
                            If i = 1 Then
                                '/// La primera linea contiene todos los datos de hora, entrytype, localización del evento y texto del evento
                                swe.Write(CadenaFormatoHora, Me.Hora)
                                If Me.EntryType = MyEventLogEntryType.None Then
                                    '/// No hacemos nada
                                Else
                                    swe.Write(CadenaFormatoEntryType, Me.EntryType.ToString)
                                End If
                                If String.IsNullOrWhiteSpace(Me.LocalizacionDelEvento) Then
                                    '/// No hacemos nada
                                Else
                                    swe.Write(CadenaFormatoLocalizacionDelEvento, Me.LocalizacionDelEvento)
                                End If
                                If String.IsNullOrWhiteSpace(Me.TextoDelEvento) Then
                                    '/// No hacemos nada
                                Else
                                    ' The first row carries only the first piece of the text.
                                    swe.Write(CadenaFormatoTextoDelEvento, TextoString)
                                End If
                            Else
                                '/// El resto de lineas solo ponen la del texto y con un formato diferente,
                                '/// para indicar que son lineas complementarias, se rellenan los campos con --- en vez de espacios
                                swe.WriteLine("")
                                ' Each continuation row starts on a new line and fills the hour
                                ' and type columns with width minus 1 dashes, 21 and 11, which the
                                ' format pads by one space. The type column is written here even
                                ' when the entry type is None.
                                swe.Write(CadenaFormatoHora, New String("-", TamañoCadenaHora - 1))
                                swe.Write(CadenaFormatoEntryType, New String("-", TamañoCadenaEntryType - 1))
                                If String.IsNullOrWhiteSpace(Me.LocalizacionDelEvento) Then
                                    '/// No hacemos nada
                                Else
                                    ' When the entry has a location, that column holds a line
                                    ' label instead; the second piece shows " - Linea 02 - " and
                                    ' the tenth " - Linea 10 - ".
                                    swe.Write(CadenaFormatoLocalizacionDelEvento, String.Format(CultureInfo.CurrentCulture, " - Linea {0,2:00} - ", i))
                                End If
                                If String.IsNullOrWhiteSpace(TextoString) Then
                                    '/// No hacemos nada
                                Else
                                    swe.Write(CadenaFormatoTextoDelEvento, TextoString)
                                End If
                            End If
                        Next
                        '/// Buffer
                        swe.Flush()
                        ' The result has no trailing newline; the caller's WriteLine ends the last
                        ' row.
                        RetornoMsg = swe.ToString
                    End Using
            End Select
            Return RetornoMsg
        End Function

        ''' <summary>
        ''' Set on the first Dispose call so later calls do nothing.
        ''' </summary>
        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Clears every field, setting the widths to 0 and the format strings to Nothing. After
        ''' that the formatting methods have no format strings, so an instance must not be written
        ''' once disposed.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                Me.campoDisposedValue = True
                If paramQuienMeLLama Then
                End If

                Me.Hora = Nothing
                Me.EntryType = MyEventLogEntryType.None
                Me.LocalizacionDelEvento = Nothing
                Me.TextoDelEvento = Nothing
                Me._TamañoCadenaHora = Nothing
                Me._TamañoCadenaEntryType = Nothing
                Me._TamañoCadenaLocalizacionDelEvento = Nothing
                Me._TamañoCadenaTextoDelEvento = Nothing
                Me._CadenaFormatoHora = Nothing
                Me._CadenaFormatoEntryType = Nothing
                Me._CadenaFormatoLocalizacionDelEvento = Nothing
                Me._CadenaFormatoTextoDelEvento = Nothing
            End If
        End Sub

        ' El código de Visual Basic agrega este método para implementar correctamente el patrón descartable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Ponga el código de limpieza arriba en Dispose(paramQuienMeLLama).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
