Namespace Util.Log
    ''' <summary>
    ''' Severities are powers of two from 1 to 16; None is zero, and no Flags attribute is
    ''' applied.
    ''' </summary>
    Public Enum MyEventLogEntryType
        None
        [Error] = 1
        Warning = 2
        Information = 4
        SuccessAudit = 8
        FailureAudit = 16
    End Enum
End Namespace
