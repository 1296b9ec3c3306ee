' Supplies the application's long and short description texts through shared methods; the class
' cannot be instantiated because its only constructor is private. The long text is built once into
' a shared field and reused on later calls. The short text is a single literal returned each time.
Option Explicit On
Option Strict On

Namespace Util.Menus
Public Class TextoDescripcionAplicacion
    ''' <summary>
    ''' Shared store for the long description; it is Nothing until the first GetDescripcion call
    ''' fills it.
    ''' </summary>
    Private Shared campoTextoDescripcion As String

    Private Sub New()
    End Sub

    Public Shared Function GetDescripcion() As String
        ' The first call builds the text. Because the built text is never blank, every later call
        ' skips straight to the return.
        If String.IsNullOrWhiteSpace(campoTextoDescripcion) Then
            ' The writer formats with the current culture. WriteLine appends the writer's newline,
            ' which defaults to the environment's line ending.
            Using test As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)

                test.WriteLine("")
                test.WriteLine("============================================================")
                test.WriteLine(" Herramienta Cifra Afin [2026] ")
                test.WriteLine(" Un método de cifrado bastante elemental")
                test.WriteLine("===========================================================")
                test.WriteLine("")
                test.WriteLine("La cifra Afin es un método de cifrado mono alfabético, es una evolución de la cifra cesar, pero es fácilmente atacable mediante un estudio estadístico.")
                test.WriteLine("")
                test.WriteLine("Esta herramienta cifra un texto mediante el método de cifrado Afin. Ha sido (por mi parte), un estudio ( de concepto) detallado del método de cifrado, después de haber peleado con las descripciones que circulan por internet en las que se usa un alfabeto de 26 caracteres ingles.")
                test.WriteLine("")
                test.WriteLine("Funciona, pero no es, nada, pero que nada, segura a nivel de cifrado")
                test.WriteLine("Puedes usarla como un divertimento, que es en realidad para lo que la he escrito.")
                test.WriteLine("")
                test.WriteLine("----")
                test.WriteLine("Una advertencia,a pesar de las ¿Exhaustivas? , ¿Intensas?, y ¿cuidadosas? - ja, ja, ja.- pruebas a que he sometido este código, el principio de Murphy siempre esta trabajando y, como sabes, dice que «todo lo que pueda ir mal, irá mal». Por esa razón, si usas esta herramienta es bajo tu exclusiva responsabilidad, es decir Este código se proporciona **Como esta** sin ninguna garantía de ninguna clase ¡¡¡ Avisado estas !!!")
                test.WriteLine("")
                test.WriteLine("Una observación importante; Para tu tranquilidad te dire que es una herramienta no tiene (ni hace) ninguna maldad ")
                test.WriteLine("")
                test.WriteLine("Una última Observación Esta Herramienta ha sido diseñada para resolver un problema concreto mio, si a ti te sirve de ayuda me alegrare por ello.")

                test.WriteLine("")
                test.WriteLine("-----------------------------------")
                test.WriteLine("Zaragoza 24 de Enero de 2026")

                ' Flush runs before ToString so every written line is in the captured string. The
                ' Using block then disposes the writer, while the string lives on in the shared
                ' field.
                test.Flush()
                TextoDescripcionAplicacion.campoTextoDescripcion = test.ToString
            End Using
        End If

        Return campoTextoDescripcion
    End Function

    Public Shared Function GetDescripcionSencilla() As String
        Dim txt As String

        ' Nothing is stored here: a new reference to the same constant literal is returned on each
        ' call.
        txt = "Esta herramienta cifra un texto mediante el método de cifrado Afin. Como cifrado no es nada seguro, es monoalfabetico, antiguo, y fácilmente atacable mediante un estudio estadístico."

        Return txt
    End Function

End Class
End Namespace
