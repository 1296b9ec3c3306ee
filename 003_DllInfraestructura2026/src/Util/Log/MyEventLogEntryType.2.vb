' Log entry kinds with power-of-two values matching EventLogEntryType, plus None.
Namespace Util.Log
Public Enum MyEventLogEntryType
  None = 0
  [Error] = 1
  Warning = 2
  Information = 4
  SuccessAudit = 8
  FailureAudit = 16
End Enum

End Namespace
