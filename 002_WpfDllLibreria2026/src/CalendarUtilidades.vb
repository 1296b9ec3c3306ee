''' <summary>
''' Ayudas para el control Calendar. La propiedad adjunta AyudaCalendar, puesta en un Calendar,
''' hace que el calendario suelte el ratón al terminar un clic: sin ella, el Calendar retiene el
''' ratón y el primer clic en otro control (por ejemplo el botón Aceptar) se pierde.
''' </summary>
Public Class CalendarUtilidades

    Public Shared ReadOnly AyudaCalendarProperty As DependencyProperty =
        DependencyProperty.RegisterAttached("AyudaCalendar", GetType(Object), GetType(CalendarUtilidades),
                                            New PropertyMetadata(Nothing, AddressOf AyudaCalendarChanged))

    Public Shared Function GetAyudaCalendar(ByVal paramElemento As DependencyObject) As Object
        Return paramElemento.GetValue(AyudaCalendarProperty)
    End Function

    Public Shared Sub SetAyudaCalendar(ByVal paramElemento As DependencyObject, ByVal value As Object)
        paramElemento.SetValue(AyudaCalendarProperty, value)
    End Sub

    Private Shared Sub AyudaCalendarChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim calendario = TryCast(d, Calendar)
        If calendario Is Nothing Then Return
        ' Quitar antes de añadir: el manejador queda puesto una sola vez aunque el valor cambie.
        RemoveHandler calendario.PreviewMouseUp, AddressOf SoltarRaton
        AddHandler calendario.PreviewMouseUp, AddressOf SoltarRaton
    End Sub

    Private Shared Sub SoltarRaton(sender As Object, e As MouseButtonEventArgs)
        If TypeOf Mouse.Captured Is Primitives.CalendarItem Then Mouse.Capture(Nothing)
    End Sub

End Class
