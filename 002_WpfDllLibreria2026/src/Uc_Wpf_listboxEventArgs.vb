Imports System.Windows

''' <summary>
''' Event data pairing an index with an object. Both can be changed by handlers after
''' construction.
''' </summary>
Public Class Uc_Wpf_listboxEventArgs
  Inherits EventArgs

#Disable Warning IDE1006 ' Estilos de nombres: los elementos que no son de campo deben comenzar con "m_".

  ' Private Variables del evento
  Private m_Indice As Integer = 0
  Private m_objetoAModifiar As Object = Nothing
#Enable Warning IDE1006 ' Estilos de nombres: los elementos que no son de campo deben comenzar con "m_".

  Public Sub New(indice As Integer, unObjeto As Object)
    m_Indice = indice
    m_objetoAModifiar = unObjeto
  End Sub

  Public Property ZIndice As Integer
    Get
      Return m_Indice
    End Get
    Set(value As Integer)
      m_Indice = value
    End Set
  End Property

  Public Property ZObjeto As Object
    Get
      Return m_objetoAModifiar
    End Get
    Set(value As Object)
      m_objetoAModifiar = value
    End Set
  End Property

  Public Overrides Function ToString() As String
    ' ZObjeto must not be Nothing, because ToString is called on it directly.
    Return m_Indice.ToString & " " & m_objetoAModifiar.ToString
  End Function

End Class
