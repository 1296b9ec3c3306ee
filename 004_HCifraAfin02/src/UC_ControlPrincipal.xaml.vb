' Hosts an encryption tab and a decryption tab, preloads them with a sample plain text and a
' shared key, and keeps them in step as the user switches tabs. Switching to the decryption tab
' copies the key and the cipher text across, so a text just encrypted can be decrypted without
' retyping. Switching back copies the key the other way. The file menu's New action clears both
' tabs through ZClear.
Imports System.Windows
Imports Dll_Infraestructura2026.Util.Interfaces

''' <summary>
''' Interaction logic for Uc_ControlPrincipal.xaml
''' </summary>
Public Class Uc_ControlPrincipal
    Implements IMisUCMenuFichero


#Region "CONSTRUCTORES"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Sample plain text so the encryption tab can be tried at once; the encrypt command stays
        ' disabled while this box holds only whitespace.
        ControlCifradoTexto.TextBoxClaro.ZText =
"En un lugar de la Mancha2, de cuyo nombre no quiero acordarme3, no ha mucho " &
"tiempo que vivía un hidalgo de los de lanza en astillero, adarga antigua, " &
"rocín flaco y galgo corredor4. Una olla de algo más vaca que carnero, " &
"salpicón las más noches5, duelos y quebrantos los sábados6, lantejas los " &
"viernes7, algún palomino de añadidura los domingos8, consumían las tres " &
"partes de su hacienda9. El resto della concluían sayo de velarte10, calzas " &
"de velludo para las fiestas, con sus pantuflos de lo mesmo11, y los días de " &
"entresemana se honraba con su vellorí de lo más fino12. Tenía en su casa una " &
"ama que pasaba de los cuarenta y una sobrina que no llegaba a los veinte, y " &
"un mozo de campo y plaza que así ensillaba el rocín como tomaba la podadera13. " &
"Frisaba la edad de nuestro hidalgo con los cincuenta años14. Era de complexión " &
"recia, seco de carnes, enjuto de rostro15, gran madrugador y amigo de la caza. " &
"Quieren decir que tenía el sobrenombre de «Quijada», o «Quesada», que en esto " &
"hay alguna diferencia en los autores que deste caso escriben, aunque por " &
"conjeturas verisímilesII se deja entender que se llamaba «Quijana»III, 16. " &
"Pero esto importa poco a nuestro cuento: basta que en la narración dél no se " &
"salga un punto de la verdad."

        ' Both tabs start with the same key, so a text encrypted here decrypts on the other tab as
        ' it stands.
        ControlCifradoTexto.ControlClaveCifrado.ZPassword = "Medina"
        ControlDescifraTexto.ControlClaveCifrado.ZPassword = "Medina"

    End Sub

#End Region

#Region "CONTROLAR EDITABLES EN AMBOS USUARIOSCONTROLES CUANDO PASAMOS DE TAB"
    Private Sub ControlTabControl_Selected(sender As Object, e As RoutedEventArgs)

        ' Index 0 is the encryption tab: it takes the key last shown on the decryption tab, so a
        ' key edited there is not lost.
        If (ControlTabControl.SelectedIndex = 0) Then
            ControlCifradoTexto.ControlClaveCifrado.ZPassword = ControlDescifraTexto.ControlClaveCifrado.ZPassword
        End If

        ' Index 1 is the decryption tab: it receives the key and the latest cipher text,
        ' overwriting any cipher text typed there before.
        If (ControlTabControl.SelectedIndex = 1) Then
            ControlDescifraTexto.ControlClaveCifrado.ZPassword = ControlCifradoTexto.ControlClaveCifrado.ZPassword
            ControlDescifraTexto.TextBoxCifrado.Text = ControlCifradoTexto.TextBoxCifrado.Text
        End If
    End Sub

#End Region

#Region "MENU 'FICHEROS' IMPLEMENTACION DE INTERFAZ DE CONTRATO PARA COMUNICACIÓN CON EL MENU SUPERIOR(DE USUARIOCONTROL A VENTANA CONTENEDORA)"


    ''' <summary>
    ''' MENU FICHEROS ACCION NUEVOS(NEW) Y LIMPIAR DATOS (EN VENTANA INTERNA USUARIOCONTROL)
    ''' </summary>
    Public Sub ZAccionMenuFicheroNew() Implements IMisUCMenuFichero.ZAccionMenuFicheroNew
        ZClear()
    End Sub

    ''' <summary>
    ''' MENU FICHEROS ACCION IMPRIMIR EN VENTANA CONTENEDORA
    ''' </summary>
    Friend Sub ZAccionMenuFicheroPrint() Implements IMisUCMenuFichero.ZAccionMenuFicheroPrint
        Throw New NotImplementedException("Menu [Imprimir] no implementada.")
    End Sub


    ''' <summary>
    ''' MENU FICHEROS ACCION CERRAR EN VENTANA CONTENEDORA
    ''' </summary>
    Friend Sub ZAccionMenuFicheroClose() Implements IMisUCMenuFichero.ZAccionMenuFicheroClose
        Throw New NotImplementedException("Menu [Close] no implementada.")
    End Sub

#End Region


#Region "LIMPIAR DATOS USUARIO CONTROL"
    ''' <summary>
    ''' Clears key, plain text and cipher text in both tabs; the sample text and key set by the
    ''' constructor are not restored.
    ''' </summary>
    Public Sub ZClear()

        ControlCifradoTexto.ZClear()
        ControlDescifraTexto.ZClear()

    End Sub

#End Region

End Class
