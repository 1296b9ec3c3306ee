' Wraps the ANSI Win32 private-profile (INI file) functions from kernel32 behind Friend shared
' methods, so the rest of the library can read and write INI sections and keys without calling
' P/Invoke itself. Each private DllImport is reached through a Friend wrapper of the same shape.
' String arguments are marshalled as VBByRefStr, so the native call can write into a buffer the
' caller has already sized, and the text comes back through the ByRef argument. Writes go through
' three overloads of one import that differ in which arguments are null pointers. Flush passes all
' nulls so that cached writes reach the disk.
#Region " IMPORTS "
Imports System.Runtime.InteropServices
Imports System.Security
#End Region

Namespace Util.Ini

  ''' <summary>
  ''' Skips the runtime security stack walk on each native call from this class; the Friend access
  ''' keeps these entry points inside the assembly.
  ''' </summary>
  <SuppressUnmanagedCodeSecurity()> _
  Friend NotInheritable Class SafeNativeMethods

    ''' <summary>
    ''' ExactSpelling with the explicit A suffix binds the ANSI entry point directly, and
    ''' SetLastError lets callers read the Win32 error through Marshal.GetLastWin32Error after a
    ''' failed call; the API returns the integer found under the key, or nDefault when it is
    ''' missing.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="GetPrivateProfileIntA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function GetPrivateProfileIntPrivada(<MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpApplicationName As String, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpKeyName As String, ByVal nDefault As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Fills lpszReturnBuffer with every section name of the file, each ended by a null character,
    ''' with a second null ending the list; the string must already hold nSize characters, and the
    ''' return is the count copied without the final null.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="GetPrivateProfileSectionNamesA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function GetPrivateProfileSectionNames(<MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpszReturnBuffer As String, ByVal nSize As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Returns all key=value lines of one section in the same null-separated,
    ''' double-null-terminated layout; if the section does not fit in nSize, the output is truncated
    ''' and the return is nSize minus 2.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="GetPrivateProfileSectionA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function GetPrivateProfileSectionPrivada(<MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpApplicationName As String, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpReturnedString As String, ByVal nSize As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Copies the value of one key, or lpDefault when the key is missing, into the preallocated
    ''' lpRetrundeString buffer; the return is the number of characters copied, not counting the
    ''' terminator.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="GetPrivateProfileStringA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function GetPrivateProfileStringPrivada(<MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpApplicationName As String, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpKeyName As String, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpDefault As String, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpRetrundeString As String, ByVal nSize As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Overload that writes a text value, and creates the section or key in the file when it is
    ''' absent.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="WritePrivateProfileStringA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function WritePrivateProfileStringPrivate(<MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpApplicationName As String, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpKeyName As String, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpString As String, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Same entry point with lpString as a plain Integer: a value of 0 reaches the API as a null
    ''' pointer, which tells it to delete the key.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="WritePrivateProfileStringA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function WritePrivateProfileStringPrivate(<MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpApplicationName As String, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpKeyName As String, ByVal lpString As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Key and value both as Integer: with 0 for the key, the API removes the whole section named
    ''' by lpApplicationName.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="WritePrivateProfileStringA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function WritePrivateProfileStringPrivate(<MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpApplicationName As String, ByVal lpKeyName As Integer, _
    ByVal lpString As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Separate name for the same function, with section, key and value all as Integer; passing
    ''' three zeros makes the API flush its cached profile data to the file and write nothing else.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="WritePrivateProfileStringA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function FlushPrivateProfileString(ByVal lpApplicationName As Integer, ByVal lpKeyName As Integer, ByVal lpString As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> _
    ByRef lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Every member is Shared, so an instance carries no state.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' Llamada a la función de Kernel32 GetPrivateProfileInt()
    Friend Shared Function GetPrivateProfileInt(ByVal lpApplicationName As String, _
                                                <System.Runtime.InteropServices.Out()> ByRef lpReturnedString As String, _
                                                ByVal nSize As Integer, _
                                                ByVal lpFileName As String) As Integer
      ' Forwards straight to the import: lpReturnedString goes in as the key name and nSize as the
      ' default value, and the result is the integer read, not a string length.
      Return GetPrivateProfileIntPrivada(lpApplicationName, _
                                         lpReturnedString, _
                                         nSize, _
                                         lpFileName)
    End Function

    ''' <summary>
    ''' Takes lpReturnedString ByRef so the section-name list written by the native call reaches the
    ''' caller; the string must be sized beforehand, e.g. New String(ChrW(0), 1024) with nSize 1024,
    ''' and then split on null characters.
    ''' </summary>
    Friend Shared Function GetProfileSectionNames(<System.Runtime.InteropServices.Out()> ByRef lpReturnedString As String, _
                                                  ByVal nSize As Integer, _
                                                  ByVal lpFileName As String) As Integer
      Return GetPrivateProfileSectionNames(lpReturnedString, _
                                           nSize, _
                                           lpFileName)
    End Function

    ''' Llamada a la función de Kernel32 GetPrivateProfileSection()
    Friend Shared Function GetPrivateProfileSection(ByVal lpApplicationName As String, _
                                                    <System.Runtime.InteropServices.Out()> ByRef lpReturnedString As String, _
                                                    ByVal nSize As Integer, _
                                                    ByVal lpFileName As String) As Integer

      ' Same buffer rule as GetProfileSectionNames: the result holds key=value pairs separated by
      ' nulls, and the returned count tells how much of the buffer is valid.
      Return GetPrivateProfileSectionPrivada(lpApplicationName, _
                                             lpReturnedString, _
                                             nSize, _
                                             lpFileName)
    End Function

    ''' Llamada a la función de Kernel32 GetPrivateProfileString()
    Friend Shared Function GetPrivateProfileString(ByVal lpApplicationName As String, _
                                                   ByVal lpKeyName As String, _
                                                   ByVal lpDefault As String, _
                                                   <System.Runtime.InteropServices.Out()> ByRef lpRetrundeString As String, _
                                                   ByVal nSize As Integer, _
                                                   ByVal lpFileName As String) As Integer
      ' Only the first result characters of lpRetrundeString are the value; the rest is leftover
      ' buffer content.
      Return GetPrivateProfileStringPrivada(lpApplicationName, _
                                            lpKeyName, _
                                            lpDefault, _
                                            lpRetrundeString, _
                                            nSize, _
                                            lpFileName)
    End Function

    ''' Llamada a la función de Kernel32 WritePrivateProfileString()
    Friend Shared Function WritePrivateProfileString(ByVal lpApplicationName As String, _
                                                     ByVal lpKeyName As String, _
                                                     ByVal lpString As String, _
                                                     ByVal lpFileName As String) As Integer
      ' Returns nonzero on success and 0 on failure, in which case the Win32 error can be read
      ' because of SetLastError.
      Return WritePrivateProfileStringPrivate(lpApplicationName, _
                                              lpKeyName, _
                                              lpString, _
                                              lpFileName)
    End Function

    Friend Shared Function WritePrivateProfileString(ByVal lpApplicationName As String, _
                                                 ByVal lpKeyName As String, _
                                                 ByVal lpString As Int32, _
                                                 ByVal lpFileName As String) As Integer
      ' Resolves to the import that takes the value as an Integer; 0 deletes lpKeyName from the
      ' section.
      Return WritePrivateProfileStringPrivate(lpApplicationName, _
                                              lpKeyName, _
                                              lpString, _
                                              lpFileName)
    End Function

    Friend Shared Function WritePrivateProfileString(ByVal lpApplicationName As String, _
                                               ByVal lpKeyName As Int32, _
                                               ByVal lpString As Int32, _
                                               ByVal lpFileName As String) As Integer
      ' Resolves to the import that takes both key and value as Integer; 0 for both removes the
      ' section and every key in it.
      Return WritePrivateProfileStringPrivate(lpApplicationName, _
                                              lpKeyName, _
                                              lpString, _
                                              lpFileName)
    End Function

    ''' Escribe los datos del buffer interno en el disco
    Friend Shared Sub Flush(ByVal strFilename As String)
      ' The return value is discarded, so a failed flush is not reported to the caller.
      Dim intRet As Integer = FlushPrivateProfileString(0, 0, 0, strFilename)
    End Sub


  End Class
End Namespace
