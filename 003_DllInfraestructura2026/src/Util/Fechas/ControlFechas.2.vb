Imports System.ArgumentException

Imports Dll_Infraestructura2026.Util.Fechas

Namespace Util.Fechas
    ''' <summary>
    ''' ------ Class CONTROL DE FECHAS
    ''' 
    ''' Utilidades para manejar el tipo System.DateTime.
    ''' La cantidad de elementos del sistema, son llevación de agua para mi molino.
    ''' 
    ''' Hay tipos de fechas que se tienen que monitorizar. Ejemplo:
    '''  hay sistemas que no tienen fechas como tal, sino que tienen las 
    '''  carpetas de resultados con los valores 20180817 destrozada.
    '''  
    '''  Este controlfechas, no debdría servir para validar esa cadena de caracteres.
    '''  En cuyo caso, está claro, que tengo que poner un ControlFechas para expresiones numericas.
    ''' 
    ''' Engloba a todos los métodos VB.aspx.cs de M$ ms-dos para el tratamiento de fechas.
    ''' Sirve para chequear la validez/existencia de fechas 
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public NotInheritable Class ControlFechas

#Region "Métodos Públicos para la elaboracion de PRODUCTOS"

        ''' <summary>
        ''' Método que permite obtener si una fecha expresada  "fechaFinal"
        ''' es o no superior a otra fecha.
        ''' </summary>
        ''' <param name="año"></param>
        ''' <param name="mes"></param>
        ''' <param name="dia"></param>
        ''' <param name="hora"></param>
        ''' <param name="min"></param>
        ''' <param name="seg"></param>
        ''' <param name="mls"></param>
        ''' <param name="outputException"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function LaFechaEsCorrecta(ByVal año As Integer,
                                                 ByVal mes As Integer,
                                                 ByVal dia As Integer,
                                                 ByVal hora As Integer,
                                                 ByVal min As Integer,
                                                 ByVal seg As Integer,
                                                 ByVal mls As Integer,
                                                 ByRef outputException As ArgumentOutOfRangeException
                                                ) As Boolean


            ' Comprobaciones de los límites
            ' Para saber si "una" fecha es correcta

            '--------------------
            ' 1.- fecha <> 0 --> largo 8
            '--------------------
            ' 2.- día  > 1
            ' 3.- mes  > 1
            ' 4.- año  > 1
            ' 5.- dia  < 31
            ' 6.- mes  < 12
            ' 7.- año  -----
            '--------------------

            outputException = Nothing

            ' outputException is cleared on entry, so it is Nothing exactly when True is returned.
            ' The exception is only created, never thrown. The first field out of range is
            ' reported, checked in the order year, month, day, hour, minute, second, millisecond.
            If año = 0 Then
                outputException = New ArgumentOutOfRangeException(NameOf(año), año, $"en una fecha, un año NUNCA puede tomar el valor cero (0)")
                Return False

            ElseIf (mes < 1) OrElse (mes > 12) Then
                ' ERROR: el mes está fuera de su rango

                'fecha= 0 ( 20150000) ¿Debo o no debo tenerlo como una fecha correcta?
                ' Por ejemplo.... existe elaños cero, en la fecha?
                ' La decisión ¿me la paso a fuera?

                outputException = New ArgumentOutOfRangeException(NameOf(mes), mes, $"El rango de los meses es [1 hasta 12]")
                Return False

            ElseIf (dia < 1) Then
                outputException = New ArgumentOutOfRangeException("día", dia, $"El rango de los días es [1 hasta 31]")
                Return False

            Else
                ' El año es siempre mayor de cero

                ' Control X Mes 
                If mes = 2 Then
                    ' Para mes 2 solo hay 2 límites
                    If ((año Mod 4 = 0) And ((año Mod 100 <> 0) Or (año Mod 400 = 0))) Then
                        ' Estas dentro de un año bisiesto
                        ' 29 días
                        If dia > 29 Then
                            outputException = New ArgumentOutOfRangeException("día", dia, $"(Año Bisiesto) El rango del mes de febrero es [1 hasta 29]")
                            Return False
                        End If
                    Else
                        ' estamos en un año normal... 28 días
                        If dia > 28 Then
                            outputException = New ArgumentOutOfRangeException("día", dia, $"(Año normal) El rango del mes de febrero es [1 hasta 28]")
                            Return False
                        End If
                    End If
                End If
                Select Case mes
                    Case 4, 6, 9, 11
                        ' Estamos en meses que tiene limitados los días a 30
                        If dia > 30 Then
                            outputException = New ArgumentOutOfRangeException("día", dia, $"El rango de este  mes = [{CStr(mes)}] es [1 hasta 30]")
                            Return False
                        End If
                End Select

                Select Case mes
                    Case 1, 3, 5, 7, 8, 10, 12
                        ' Meses con 31 días de límite
                        If dia > 31 Then
                            outputException = New ArgumentOutOfRangeException("día", dia, $"El rango de este mes = [{CStr(mes)}] es [1 hasta 31]")
                            Return False
                        End If
                End Select

                '------- A partir del mes y del día
                ' las horas los minutos, los segundos y los milisegundos
                ' poseen los mismos intervalos válidos.

                If hora < 0 OrElse hora > 23 Then
                    outputException = New ArgumentOutOfRangeException(NameOf(hora), hora, $"El rango de las horas es [0 hasta 23]")
                    Return False
                End If

                If min < 0 OrElse min > 59 Then
                    outputException = New ArgumentOutOfRangeException(NameOf(min), min, $"El rango de los minutos es [0 hasta 59]")
                    Return False
                End If

                ' Seconds stop at 59, so a leap second of 60 is refused.
                If seg < 0 OrElse seg > 59 Then
                    outputException = New ArgumentOutOfRangeException(NameOf(seg), seg, $"El rango de los segundos es [0 hasta 59]")
                    Return False
                End If

                If mls < 0 OrElse mls > 999 Then
                    outputException = New ArgumentOutOfRangeException(NameOf(mls), mls, $"El rango de los milisegundos es [0 hasta 999]")
                    Return False
                End If

                ' Si llegamos hasta aquí... 
                ' esto se acabó....
                Return True

            End If

        End Function

        ''' <summary>
        ''' Sobrecarga del método principal. En la que sólo se indica: año mes dia
        ''' </summary>
        ''' <param name="año"></param>
        ''' <param name="mes"></param>
        ''' <param name="dia"></param>
        ''' <param name="outputException"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function LaFechaEsCorrecta(ByVal año As Integer,
                                                 ByVal mes As Integer,
                                                 ByVal dia As Integer,
                                                 ByRef outputException As ArgumentOutOfRangeException
                                                ) As Boolean

            ' Realizo una llamada al método principal
            Return LaFechaEsCorrecta(año:=año, mes:=mes, dia:=dia,
                                     hora:=0, min:=0, seg:=0, mls:=0,
                                     outputException:=outputException)
        End Function

#End Region

    End Class

End Namespace
