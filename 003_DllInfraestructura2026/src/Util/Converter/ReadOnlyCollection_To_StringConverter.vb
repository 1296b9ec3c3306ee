Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup

Namespace Util.Converter

    ''' <summary>
    ''' Convierte el objeto de IEnumerable&lt;string&gt; o ReadOnlyCollection&lt;string&gt;
    ''' a un objeto de tipo string dentro de formato csv
    ''' </summary>
    <ValueConversion(GetType(ReadOnlyCollection(Of String)), GetType(String))>
    Public Class ReadOnlyCollection_To_StringConverter
        Inherits MarkupExtension
        Implements IValueConverter
        Implements IDisposable

        ''' <summary>
        ''' Devuelve punto y coma
        ''' </summary>
        Private Const PUNTO_Y_COMA As Char = ";"c

        ''' <summary>
        ''' Null or empty collections give String.Empty without calling the CSV helper. Otherwise
        ''' the items are copied into a List(Of String) through the non-generic enumerator, passed
        ''' with ';' to CSV.ToLineaCsv, and one trailing ';' is trimmed if present, so a line "a;b;"
        ''' becomes "a;b".
        ''' </summary>
        Public Function Convert(paramReadOnlyCollection As ReadOnlyCollection(Of String)) As String
            Dim vlCadenaConvertida As String = String.Empty
            Dim vlTemporal As New List(Of String)
            Try

                If paramReadOnlyCollection IsNot Nothing AndAlso (paramReadOnlyCollection.Count > 0) Then
                    'Paso primero el objeto ReadOnlyCollection al objeto temporal pasandod e ReadOnlyCollection(of string) a list(of strind)
                    Dim vlEnuemrador As IEnumerator
                    vlEnuemrador = paramReadOnlyCollection.GetEnumerator()
                    vlEnuemrador.Reset()

                    While vlEnuemrador.MoveNext()
                        ' CStr on each Current keeps a Nothing item as Nothing in the list handed
                        ' to the helper.
                        vlTemporal.Add(CStr(vlEnuemrador.Current))
                    End While
                    vlCadenaConvertida = Dll_Infraestructura2026.Util.Cadenas.CSV.ToLineaCsv(ReadOnlyCollection_To_StringConverter.PUNTO_Y_COMA, vlTemporal)

                    ' EndsWith(Char) checks only the last character, and Remove drops just that
                    ' one; a second trailing ';' stays.
                    If vlCadenaConvertida.EndsWith(ReadOnlyCollection_To_StringConverter.PUNTO_Y_COMA) Then
                        vlCadenaConvertida = vlCadenaConvertida.Remove(vlCadenaConvertida.Length - 1, 1)
                    End If


                End If
            Catch ex As Exception
                ' The bare Throw rethrows with the original stack trace, so callers see the
                ' helper's exception unchanged.
                Throw
            End Try

            Return (vlCadenaConvertida)
        End Function
        ''' <summary>
        ''' Parses the text with CSV.LineaCsvToListOfString using ';' and wraps a fresh List copy in
        ''' a ReadOnlyCollection, so the result does not share storage with the helper's list.
        ''' Exceptions from the helper reach the caller with their stack trace intact.
        ''' </summary>
        Public Function ConvertBack(cadenaConFormatoCSV As String) As ReadOnlyCollection(Of String)
            Dim vlSalida As ReadOnlyCollection(Of String)
            Try
                Dim vlCadenaFormateadaCSV As String = cadenaConFormatoCSV
                Dim vlTemporal As List(Of String)
                vlTemporal = Dll_Infraestructura2026.Util.Cadenas.CSV.LineaCsvToListOfString(ReadOnlyCollection_To_StringConverter.PUNTO_Y_COMA, vlCadenaFormateadaCSV)
                vlSalida = New ReadOnlyCollection(Of String)(New List(Of String)(vlTemporal))
            Catch ex As Exception
                Throw
            End Try
            Return (vlSalida)
        End Function



        ''' <summary>
        ''' The input must be exactly ReadOnlyCollection(Of String), since GetType() IsNot compares
        ''' the runtime type: a List(Of String) or a derived collection throws ArgumentException.
        ''' The target type must be exactly String. Failures inside the conversion become
        ''' UnsetValue.
        ''' </summary>
        Public Function Convert(value As Object,
                                targetType As Type,
                                parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            If value.GetType() IsNot GetType(ReadOnlyCollection(Of String)) Then Throw New ArgumentException("El valor de entrada tiene que ser exactamente [System.Collections.ObjectModel.ReadOnlyCollection(Of String)] ", NameOf(value))
            If targetType IsNot GetType(String) Then Throw New ArgumentException("El tipo convertido tiene que ser exactamente [String] ", NameOf(targetType))
            Try
                Return (Convert(CType(value, ReadOnlyCollection(Of String))))
            Catch ex As Exception
                Return (DependencyProperty.UnsetValue)
            End Try
        End Function

        ''' <summary>
        ''' Mirror of Convert: the value must be exactly a String and the target exactly
        ''' ReadOnlyCollection(Of String), or ArgumentException reaches the binding; parsing errors
        ''' become UnsetValue.
        ''' </summary>
        Public Function ConvertBack(value As Object,
                                    targetType As Type,
                                    parameter As Object,
                                    culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            If value.GetType() IsNot GetType(String) Then Throw New ArgumentException("El valor de entrada tiene que ser exactamente  [System.String] ", NameOf(targetType))
            If targetType IsNot GetType(ReadOnlyCollection(Of String)) Then Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.Collections.ObjectModel.ReadOnlyCollection(Of String)] ", NameOf(value))
            Try
                Return (ConvertBack(CStr(value)))
            Catch ex As Exception
                Return (DependencyProperty.UnsetValue)
            End Try
        End Function

        ''' <summary>
        ''' Returning the instance allows inline use in XAML as a markup extension.
        ''' </summary>
        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            Return (Me)
        End Function

#Region "Region IDisposable"
        ''' <summary>
        ''' Set by Dispose(True) and reported by IsDisposed; the conversion methods ignore it.
        ''' </summary>
        Private campoDisposedValue As Boolean
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        Protected Overridable Sub Dispose(paramQuienMeLlama As Boolean)
            If Not Me.campoDisposedValue Then
                If paramQuienMeLlama Then
                    campoDisposedValue = True
                    MyBase.Finalize()
                End If
            Else
            End If
        End Sub


        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class

End Namespace
