Option Explicit On
Option Strict On

Imports Dll_Infraestructura2026.Util.Interfaces

Namespace Util.Menus
Public Class StatusBarTextoCopyrightCQS
    Implements ICommandSencilla
    Implements IDisposable

    ''' <summary>
    ''' Start year of the range: once the current year passes it, the text shows both years.
    ''' </summary>
    Const AÑO_INICIO As Integer = 2026

    Private _GetTextoCopyright As String

    Public ReadOnly Property GetTextoCopyright As String
        Get
            Return _GetTextoCopyright
        End Get
    End Property

    Public Sub New()
        MyBase.New()

        _GetTextoCopyright = String.Empty
    End Sub

    Public Shared Function CreateNew() As StatusBarTextoCopyrightCQS
        Dim salida As StatusBarTextoCopyrightCQS

        salida = New StatusBarTextoCopyrightCQS

        Return salida
    End Function

    Private Function GenerarTextoCopyright() As String
        Dim txtCopyright As String

        txtCopyright = String.Empty

        ' The three year tests are disjoint, so exactly one assigns the text. Up to and including
        ' the start year, only the current year is printed; one year later, the text ends with the
        ' start year, a dash and the current year.
        If DateTime.Now.Year < AÑO_INICIO Then
            txtCopyright = String.Format(" Copyright © Desde [1997] - Pedro ('pgx01') Ruiz Castro - {0:0000}", DateTime.Now.Year)
        End If

        If DateTime.Now.Year = AÑO_INICIO Then
            txtCopyright = String.Format(" Copyright © Desde [1997] - Pedro ('pgx01') Ruiz Castro - {0:0000}", DateTime.Now.Year)
        End If

        If DateTime.Now.Year > AÑO_INICIO Then
            txtCopyright = String.Format(" Copyright © Desde [1997] - Pedro ('pgx01') Ruiz Castro - {0:0000} - {1:0000}", AÑO_INICIO, DateTime.Now.Year)
        End If

        _GetTextoCopyright = txtCopyright

        Return txtCopyright
    End Function

    Public Event CanExecuteChanged As EventHandler

    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        Return True
    End Function

    Public Sub Execute() Implements ICommandSencilla.Execute
        ' The return value is discarded, so callers get the result only through the stored field.
        GenerarTextoCopyright()
    End Sub

    Private campoDisposedValue As Boolean
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            ' Only Dispose(True) marks the object disposed; a call with False leaves both the flag
            ' and the text unchanged.
            If paramQuienMeLLama Then
                Me.campoDisposedValue = True
                _GetTextoCopyright = Nothing
            End If
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ¡ No cambie este código! Coloque el código de limpieza en el método Dispose( ByVal paramQuienMeLLama As Boolean ) de arriba. 
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
End Namespace
