Namespace LayerModelo

    ''' <summary>Colección de direcciones (una lista de UnaUriVO).</summary>
    <Serializable()>
    Public Class UnaUriVO_Coleccion
        Inherits List(Of UnaUriVO)

        Public Shared Function CreateNew() As UnaUriVO_Coleccion
            Return New UnaUriVO_Coleccion()
        End Function

    End Class

End Namespace
