''' <summary>
''' Su función lanzar un [Link] es lanzar a tu navegador preferido, sea cual sea, solo tienes que proponerle una URL, y
''' el navegador hace su función. 
''' Lanza a tu navegador predefinido el contenido de la URL que le has propuesto.
''' <ul>
'''     <li>VB.Net. ... VB.Net, VB18.Net, VBuanet...</li>
'''     <li>WPF .... Interfaz usuario por código XAML de Windows Presentation Foundation </li>
'''     <li>Link ... Enlace a un documento existente en Internet mediante la indicación del protocolo de Internet sea, (HTTP, HTTPS, FTP, NEWS, MAILTO,...) más la URL </li>
''' </ul>
''' </summary>
''' <remarks></remarks>
<Obsolete("Usar en su lugar la clase [LanzarLinkProcessStartCqs]]")>
Public Class WpfLanzarLink

End Class
