Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace Util.Interfaces

    ''' <summary>
    ''' Valida las Entidades de Capa Negocio LayerModel ... ModeloDDD
    ''' Implementa HasErrors para que la GUI pueda validar
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ImplementacionINotifyDataErrorInfo
        Inherits ImplementacionINotifyPropertyChanged
        Implements INotifyDataErrorInfo

#Region " DATOS MIEMBRO "

        ''' <summary>
        ''' diccionario [Propiedad, Lista de Errores ]
        ''' </summary>
        ''' <remarks></remarks>
        Private _diccionarioErrores As New Dictionary(Of String, List(Of String))

        ''' <summary>
        ''' Mecanismo de control de acceso que NO PERMITE 
        ''' que más de un proceso a la vez tenga acceso al diccionario de errores
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly _lockDiccionarioErrores As New Object()

#End Region


#Region " METODOS para gestionar los errores "

        'http://www.wpftutorial.net/DataValidation.html#iNotifyDataErrorInfo

        ''' <summary>
        ''' pasar los errores a la Lista de errores
        ''' </summary>
        ''' <param name="listaDeErrores">lista para añadir los errores</param>
        ''' <param name="propertyName">nombre de la propiedad</param>
        ''' <remarks></remarks>
        Protected Sub NotifyDataErrorInfoAddTodosLosErrores(ByVal listaDeErrores As List(Of String), <CallerMemberName()>
                                                       Optional ByVal propertyName As String = Nothing)

            ' Remove before Add replaces the whole list for the property without a duplicate-key
            ' exception. A Nothing propertyName makes the dictionary throw ArgumentNullException,
            ' and CallerMemberName fills it when omitted.
            SyncLock Me._lockDiccionarioErrores
                'acciones sincronizadas para impedir que accedan a esta sección
                'varios proceso a la vez

                Me._diccionarioErrores.Remove(propertyName)
                ' The caller's list is stored by reference, so later changes to it alter the
                ' errors without raising ErrorsChanged. An empty list still counts for HasErrors.
                Me._diccionarioErrores.Add(propertyName, listaDeErrores)

                'Se pueden pasa rdos parámetros el nombre de la propiedad y un objeto
                Me.OnErrorsChanged(propertyName)
            End SyncLock

        End Sub

        ''' <summary>
        ''' Quitar los errores de la lista
        ''' </summary>
        ''' <param name="propertyName">nombre de la propiedad</param>
        ''' <remarks></remarks>
        Protected Sub NotifyDataErrorInfoRemoveTodosLosErrores(<CallerMemberName()>
                                                       Optional ByVal propertyName As String = Nothing)

            ' ErrorsChanged is raised even when the property had no entry.
            SyncLock Me._lockDiccionarioErrores
                'acciones sincronizadas para impedir que accedan a esta sección
                'varios proceso a la vez

                Me._diccionarioErrores.Remove(propertyName)

                'Se pueden pasa rdos parámetros el nombre de la propiedad y un objeto
                Me.OnErrorsChanged(propertyName)
            End SyncLock

        End Sub


        ''' <summary>
        ''' pasar los errores a la Lista de errores
        ''' </summary>
        ''' <param name="unError">lista con los errores</param>
        ''' <param name="propertyName">nombre de la propiedad</param>
        ''' <remarks></remarks>
        Public Sub NotifyDataErrorInfoAddUnError(ByVal unError As String, <CallerMemberName()>
                                                           Optional ByVal propertyName As String = Nothing)

            ' A message already present for the property is ignored and raises no event.
            SyncLock Me._lockDiccionarioErrores
                'acciones sincronizadas para impedir que accedan a esta sección
                'varios proceso a la vez

                If Me._diccionarioErrores.ContainsKey(propertyName) = False Then
                    Me._diccionarioErrores.Add(propertyName, New List(Of String))
                End If

                If Me._diccionarioErrores(propertyName).Contains(unError) = False Then
                    Me._diccionarioErrores(propertyName).Add(unError)
                    'Se pueden pasa rdos parámetros el nombre de la propiedad y un objeto
                    Me.OnErrorsChanged(propertyName)
                End If

            End SyncLock

        End Sub


        ''' <summary>
        ''' pasar los errores a la Lista de errores
        ''' </summary>
        ''' <param name="unError">lista con los errores</param>
        ''' <param name="propertyName">nombre de la propiedad</param>
        ''' <remarks></remarks>
        Protected Sub NotifyDataErrorInfoRemoveUnError(ByVal unError As String, <CallerMemberName()>
                                                       Optional ByVal propertyName As String = Nothing)

            SyncLock Me._lockDiccionarioErrores
                'acciones sincronizadas para impedir que accedan a esta sección
                'varios proceso a la vez

                'Quitar el error
                If (Me._diccionarioErrores.ContainsKey(propertyName)) AndAlso
                   (Me._diccionarioErrores(propertyName).Contains(unError)) Then

                    Me._diccionarioErrores(propertyName).Remove(unError)

                    If Me._diccionarioErrores(propertyName).Count = 0 Then
                        ' Removing the key when the last message goes lets HasErrors return False
                        ' again.
                        Me._diccionarioErrores.Remove(propertyName)
                    End If

                    'Se pueden pasa rdos parámetros el nombre de la propiedad y un objeto
                    Me.OnErrorsChanged(propertyName)

                End If

            End SyncLock

        End Sub

#Region " Propiedades "

        ''' <summary>
        ''' Each property maps to one message in this flattened view.
        ''' </summary>
        Public Property NotifyDataErrorInfoToListaErrores As Dictionary(Of String, String)
            Get
                Return Me.NotifyDataErrorInfoGetListaErrores
            End Get
            Set(value As Dictionary(Of String, String))
                Me.NotifyDataErrorInfoSetListaErrores(value)
            End Set
        End Property

#End Region

#Region " Get / Set - Lista de Errores "

        ''' <summary>
        ''' Obtiene la Lista de Errores
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function NotifyDataErrorInfoGetListaErrores() As Dictionary(Of String, String)
            Dim salida As New Dictionary(Of String, String)

            If (Me._diccionarioErrores Is Nothing) OrElse
                (Me._diccionarioErrores.Count = 0) Then
                Return salida
            End If

            Dim k As String
            Dim v As String

            For Each ps As KeyValuePair(Of String, List(Of String)) In Me._diccionarioErrores
                'nombre de la propiedad
                k = ps.Key
                'lista de errores de esa propiedad
                For Each e As String In ps.Value
                    v = e
                    ' A property with two messages keeps only the first one in this view.
                    If salida.ContainsKey(k) = False Then
                        salida.Add(k, v)
                    End If
                Next
            Next

            Return salida

        End Function

        ''' <summary>
        ''' Revisa la lista de errores que cumple con el C1 de cobertura del código
        ''' </summary>
        ''' <param name="listaErrores">Colección original de errores a asignar</param>
        ''' <remarks></remarks>
        Private Sub NotifyDataErrorInfoSetListaErrores(ByVal listaErrores As Dictionary(Of String, String))

            ' Clearing raises ErrorsChanged for every property that had errors. Each entry
            ' added afterwards raises one event.
            SyncLock Me._lockDiccionarioErrores
                Dim propiedadesAnteriores As New List(Of String)(Me._diccionarioErrores.Keys)
                Me._diccionarioErrores.Clear()
                For Each p As String In propiedadesAnteriores
                    Me.OnErrorsChanged(p)
                Next
            End SyncLock
            If (listaErrores Is Nothing) OrElse
               (listaErrores.Count = 0) Then
                Return
            End If

            For Each po As KeyValuePair(Of String, String) In listaErrores
                'diccionario
                'Dictionary [Of String, List(Of String)]
                '1 Nombre de la Propiedad
                '2 Lista de errores de esa propiedad
                NotifyDataErrorInfoAddUnError(po.Value, po.Key)
            Next

        End Sub

#End Region

        Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) Implements INotifyDataErrorInfo.ErrorsChanged

        ''' <summary>
        ''' OnErrors para serializar
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Sub OnErrorsChanged(e As DataErrorsChangedEventArgs)

            RaiseEvent ErrorsChanged(Me, e)

        End Sub

        ''' <summary>
        ''' OnErrors para el View-Model
        ''' </summary>
        ''' <param name="propertyName">nombre de la propiedad</param>
        ''' <remarks></remarks>
        Protected Sub OnErrorsChanged(propertyName As String)

            Me.OnErrorsChanged(New DataErrorsChangedEventArgs(propertyName))

        End Sub

        ''' <summary>
        ''' obtiene la cadena de error
        ''' </summary>
        ''' <param name="propertyName">Nombre de la propiedad</param>
        ''' <returns>Lista de Errores</returns>
        ''' <remarks></remarks>
        Public Function GetErrors(propertyName As String) As System.Collections.IEnumerable Implements INotifyDataErrorInfo.GetErrors

            ' A Nothing or empty name returns every property's list, the entity-level request of
            ' INotifyDataErrorInfo. The live collections are returned, read outside the lock.
            If String.IsNullOrEmpty(propertyName) Then
                Return Me._diccionarioErrores.Values
            End If

            If Me._diccionarioErrores.ContainsKey(propertyName) Then
                Return Me._diccionarioErrores(propertyName)
            End If

            ' Nothing means the property has no errors.
            Return Nothing

        End Function

#End Region

#Region " IsSaveEnabled para la GUI "

        ''' <summary>
        ''' Indica si el objeto Tiene alguna validación
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property HasErrors As Boolean Implements INotifyDataErrorInfo.HasErrors
            Get
                Dim salida As Boolean

                ' True whenever a key exists, even one holding an empty list.
                If Me._diccionarioErrores.Count > 0 Then
                    salida = True
                Else
                    salida = False
                End If

                Return salida
            End Get
        End Property

#End Region

#Region " IsDisposable "

        Private _disposedValue As Boolean = False  ' Para detectar llamadas redundantes

        ' IDisposable
        Protected Overrides Sub Dispose(disposing As Boolean)
            If Not _disposedValue Then
                _disposedValue = True
                If disposing Then
                End If

                MyBase.Dispose(True)

            End If

        End Sub

#End Region

    End Class

End Namespace
