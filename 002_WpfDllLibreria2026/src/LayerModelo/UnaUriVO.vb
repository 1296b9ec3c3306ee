Namespace LayerModelo

    ''' <summary>
    ''' Una dirección (web, correo, fichero) tal como la entra el usuario: la dirección de salida,
    ''' la de llegada, la forma pedida (absoluta o relativa a la salida) y la Uri generada con ellas.
    ''' Dos objetos son iguales cuando sus cuatro valores son iguales.
    ''' </summary>
    <Serializable()>
    Public Class UnaUriVO

        Public Property ZDireccionSalida As String = String.Empty
        Public Property ZDireccionLlegada As String = String.Empty
        Public Property ZTipoDireccionQueSeGenera As ETipoDireccion = ETipoDireccion.Absoluta
        Public Property ZUriGenerada As String = String.Empty

        Public Shared Function CreateNew() As UnaUriVO
            Return New UnaUriVO()
        End Function

        ''' <summary>Copia de otro objeto; un Nothing da un objeto vacío.</summary>
        Public Shared Function Create(ByVal paramUnaUriVO As UnaUriVO) As UnaUriVO
            Dim resultado As New UnaUriVO()
            If paramUnaUriVO IsNot Nothing Then
                With resultado
                    .ZDireccionSalida = paramUnaUriVO.ZDireccionSalida
                    .ZDireccionLlegada = paramUnaUriVO.ZDireccionLlegada
                    .ZTipoDireccionQueSeGenera = paramUnaUriVO.ZTipoDireccionQueSeGenera
                    .ZUriGenerada = paramUnaUriVO.ZUriGenerada
                End With
            End If
            Return resultado
        End Function

        Public Sub Reset()
            ZDireccionSalida = String.Empty
            ZDireccionLlegada = String.Empty
            ZTipoDireccionQueSeGenera = ETipoDireccion.Absoluta
            ZUriGenerada = String.Empty
        End Sub

        ''' <summary>Vacío cuando no hay ni dirección de llegada ni Uri generada.</summary>
        Public Function IsEmpty() As Boolean
            Return String.IsNullOrEmpty(ZDireccionLlegada) AndAlso String.IsNullOrEmpty(ZUriGenerada)
        End Function

        Public Function ToInforme() As String
            Using s As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                s.WriteLine("{0,-20}: [{1}]", "Dirección salida", ZDireccionSalida)
                s.WriteLine("{0,-20}: [{1}]", "Dirección llegada", ZDireccionLlegada)
                s.WriteLine("{0,-20}: [{1}]", "Tipo de dirección", ZTipoDireccionQueSeGenera)
                s.Write("{0,-20}: [{1}]", "Uri generada", ZUriGenerada)
                Return s.ToString()
            End Using
        End Function

        ''' <summary>Lo que muestra una lista: la Uri generada.</summary>
        Public Overrides Function ToString() As String
            Return ZUriGenerada
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim otra = TryCast(obj, UnaUriVO)
            Return otra IsNot Nothing AndAlso
                String.Equals(ZDireccionSalida, otra.ZDireccionSalida) AndAlso
                String.Equals(ZDireccionLlegada, otra.ZDireccionLlegada) AndAlso
                ZTipoDireccionQueSeGenera = otra.ZTipoDireccionQueSeGenera AndAlso
                String.Equals(ZUriGenerada, otra.ZUriGenerada)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return HashCode.Combine(ZDireccionSalida, ZDireccionLlegada, ZTipoDireccionQueSeGenera, ZUriGenerada)
        End Function

    End Class

End Namespace
