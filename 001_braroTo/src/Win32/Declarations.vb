' Declares Win32 functions from user32, shell32, kernel32, sensapi and SrClient as shared methods
' of one class, so callers invoke them with no instance. Every entry sets SetLastError, so
' Marshal.GetLastWin32Error can be read right after a failing call.
Imports System.Runtime.InteropServices

Namespace Win32
Public Class Declarations
    ''' <summary>
    ''' The flags are typed by the ShowWindowPosition enum; a nonzero result means the window was
    ''' moved or resized.
    ''' </summary>
    <DllImport("user32", EntryPoint:="SetWindowPos", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function SetWindowPos(ByVal Handle As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal CX As Integer, ByVal CY As Integer, ByVal wFlags As ShowWindowPosition) As Integer
    End Function
    ' ### NOTE ###
    ' * Return information about a file object 
    '    [DrivePath = y;use as DrivePath = sysdisk:\']
    <DllImport("Shell32", EntryPoint:="SHGetFileInfo", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function SHGetFileInfo(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef DrivePath As String, ByVal fileAttributes As Integer, <Out()> ByRef FileInfo As shFileInfo, ByVal countBytesFileInfo As Integer, ByVal flags As Integer) As Integer
    End Function
    ' ### NOTE ###
    ' * Determine whether a DriveType is a removable, fixed, CD-ROM, RAM disk, or network drive. 
    <DllImport("kernel32", EntryPoint:="GetDriveType", CharSet:=CharSet.Auto, SetLastError:=True)> _
       Public Shared Function GetDriveType(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef nDrive As String) As Integer
    End Function
    ''' <summary>
    ''' wType selects which system sound is played.
    ''' </summary>
    <DllImport("user32", EntryPoint:="MessageBeep", CharSet:=CharSet.Auto, SetLastError:=True)> _
       Public Shared Function MessageBeep(ByVal wType As Integer) As Integer
    End Function
    ''' <summary>
    ''' Passing -1 for both sizes asks Windows to trim the process working set.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="SetProcessWorkingSetSize", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function SetProcessWorkingSetSize(ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Integer, ByVal dwMaximumWorkingSetSize As Integer) As Integer
    End Function
    ''' <summary>
    ''' The out flags report which kind of network is reachable when the result is True.
    ''' </summary>
    <DllImport("sensapi.dll", EntryPoint:="IsNetworkAlive", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function IsNetworkAlive(<Out()> ByRef flags As Integer) As Boolean
    End Function
    ''' <summary>
    ''' Both structures go by reference, so the status structure comes back filled in by the call.
    ''' </summary>
    <DllImport("SrClient.dll", EntryPoint:="SRSetRestorePoint", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function SRSetRestorePoint(ByRef pRestorePtSpec As braroTo.HelperClasses.Helper.SystemRestore.RestorePointInfo, ByRef pSMgrStatus As braroTo.HelperClasses.Helper.SystemRestore.StateStatus) As Boolean
    End Function

End Class

End Namespace
