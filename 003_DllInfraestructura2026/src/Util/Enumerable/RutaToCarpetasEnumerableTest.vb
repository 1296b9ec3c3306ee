Imports System.Collections.Generic
Imports System.IO

Imports Dll_Infraestructura2026.Util.Directorios

Namespace Util.Enumerable
    ''' <summary>
    ''' Para testar la clase enumerable que ser recorre carpeta a carpeta una ruta 
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class RutaToCarpetasEnumerableTest
        ''' <summary>
        ''' Returns "OK" when the folders, joined again, give back the original path. Otherwise it
        ''' returns both strings, or the exception message if anything throws.
        ''' </summary>
        Public Shared Function Test() As String

            Try

                ' Test que me prueba el enumerador
                Using sw As New StringWriter
                    '
                    Dim ruta As String = "E:\users\quadedex\mis_paginas_web\web2008\documentos\informática\lenguajes\puntoNET\System\un<Fichero.bak"
                    '
                    Dim elNuevoDirectorio As String = String.Empty
                    ' Creo una Enumerable con un valor
                    '
                    Dim objEnumerable As New RutaToCarpetasEnumerable(ruta)
                    Dim dirTrabajo As String = String.Empty
                    Using enumerador As IEnumerator(Of String) = objEnumerable.GetEnumerator

                        Do While enumerador.MoveNext.Equals(True)
                            dirTrabajo = enumerador.Current
                            ' Folders are joined with a separator between them, so the rebuilt
                            ' string does not end in one.
                            If elNuevoDirectorio.Length > 0 Then elNuevoDirectorio += Path.DirectorySeparatorChar
                            elNuevoDirectorio += dirTrabajo

                        Loop

                    End Using

                    ' Como tiene que acabar la ruta?
                    elNuevoDirectorio = "E:\" & elNuevoDirectorio

                    ' Ordinal, case-sensitive comparison, so the two strings must match character
                    ' for character.
                    If String.Equals(elNuevoDirectorio, ruta) = True Then
                        sw.WriteLine("OK")

                    Else
                        sw.WriteLine("Problema ")
                        sw.WriteLine("Original  [{0}]", ruta)
                        sw.WriteLine("Montada   [{0}]", elNuevoDirectorio)

                    End If

                    sw.Flush()
                    Return sw.ToString
                End Using

            Catch ex As Exception
                ' A refused path comes back as its message text instead of an exception.
                Return ex.Message
            End Try

        End Function

    End Class

End Namespace
