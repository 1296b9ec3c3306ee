' Tests numbers for primality by trial division. A private routine also counts the primes from 0
' to 1000 into a text log. The instance that CreateNew returns holds no state, and EsPrimo is
' shared, so it can be called without one.
Option Explicit On
Option Strict On

Namespace Util.Numeros
Public Class NumerosPrimos

    Protected Sub New()
        MyBase.New()
    End Sub

    Public Shared Function CreateNew() As NumerosPrimos
        Dim salida As NumerosPrimos

        salida = New NumerosPrimos

        Return salida
    End Function

    Public Shared Function EsPrimo(ByRef paramNumeroQueSeAnaliza As Long) As Boolean
        Dim numeroAnalizando As Long
        Dim salida As Boolean

        salida = True

        ' Values below 2, negatives included, are not prime. 2 and 3 return True here, before the
        ' divisibility checks.
        If paramNumeroQueSeAnaliza < 2 Then
            salida = False
            Return salida
        End If

        If paramNumeroQueSeAnaliza < 4 Then
            salida = True
            Return salida
        End If

        If (paramNumeroQueSeAnaliza Mod 2) = 0 Then
            salida = False
            Return salida
        End If

        If (paramNumeroQueSeAnaliza Mod 3) = 0 Then
            salida = False
            Return salida
        End If

        numeroAnalizando = 5
        ' Divisors are tried one by one from 5 up to the square root. For 25, the loop reaches 5
        ' and 25 Mod 5 = 0, so it returns False. For 7, the loop never runs because 5 exceeds its
        ' root of about 2.65.
        While numeroAnalizando <= System.Math.Sqrt(paramNumeroQueSeAnaliza)
            If (paramNumeroQueSeAnaliza Mod numeroAnalizando) = 0 Then
                salida = False
                Exit While
            End If

            numeroAnalizando = Threading.Interlocked.Increment(numeroAnalizando)
        End While

        Return salida
    End Function

    ''' <summary>
    ''' Writes one line for each prime and then the total, and stops in the debugger before
    ''' returning the log.
    ''' </summary>
    Private Function TestBuscaPrimos() As String
        Dim salida As String
        Dim i As Long
        Dim contadorDePrimos As Long

        contadorDePrimos = 0

        Using escribeLog As New IO.StringWriter

            For i = 0 To 1000
                If EsPrimo(i) Then
                    escribeLog.WriteLine("el numero [{0}] SI es primo", i)
                    contadorDePrimos += 1
                End If
            Next

            escribeLog.WriteLine("--------------------------------------------")
            escribeLog.WriteLine("Numero de primos encontrados [{0}]", contadorDePrimos)
            escribeLog.Flush()

            salida = escribeLog.ToString

        End Using

        Diagnostics.Debugger.Break()

        Return salida
    End Function


End Class
End Namespace
