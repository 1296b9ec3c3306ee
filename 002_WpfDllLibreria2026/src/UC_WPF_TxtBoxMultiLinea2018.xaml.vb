Imports System.Windows

''' <summary>
''' Declares no members, so this control's behaviour comes entirely from its XAML.
''' </summary>
Public Class Uc_Wpf_TxtBoxMultiLinea2018

End Class
