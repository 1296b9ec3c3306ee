Namespace Util.IO

  ''' <summary>
  ''' Filtros que se pasan a los diálogos de abrir y grabar ficheros de <see cref="IShowFileDialog"/>.
  ''' Ninguna clase usa todavía sus valores, por eso no declara miembros.
  ''' </summary>
  Public Class WpfFiltros
  End Class

End Namespace
