''' <summary>
''' The members common to the controls that wrap a MyTextBox
''' (Uc_Wpf_TxtBoxMultiLinea2020, Uc_Wpf_TxtBoxUnaLinea2020, Uc_Wpf_OpenFileDialog2024).
''' </summary>
Public Interface IMyTextBox
    Property ZText As String
    Property ZSpellCheck As Boolean
    Property ZIsReadOnly As Boolean
    Property ZBackground As Brush
    Property ZForeground As Brush
    Property ZSelectedText As String
    Property ZSelectionStart As Integer
    Property ZSelectionLength As Integer
    Property ZTextWrapping As TextWrapping
    Sub ZScrollToEnd()
    Sub ZClear()
    Sub ZCopyAll()
    Sub ZSelectAll()
End Interface
