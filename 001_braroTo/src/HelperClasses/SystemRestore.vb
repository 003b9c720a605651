' Creates a Windows System Restore point on a background thread by calling SRSetRestorePoint
' twice: once to begin a system change and once to end it, using the sequence number the first
' call returned. SetRestorePoint stores the name and type in shared fields and starts the thread.
' ReturnState, raised on that thread, carries the result of the second call, or False if the first
' call fails or the host is not Windows. The structures give the native call its argument layouts.
Imports System.Runtime.InteropServices
Namespace HelperClasses
Partial Public NotInheritable Class Helper
    Public Class SystemRestore
        ''' <summary>
        ''' Passed as the restore point type inside RestorePointInfo.
        ''' </summary>
        Enum RestorePtType
            ApplicationInstall = 0
            ApplicationUninstall = 1
            Checkpoint = 7
            DeviceDriverInstall = 10
            ModifySettings = 12
            CancelledOperation = 13
        End Enum

        Enum TypeOfEvent
            BeginSystemChange = 100
            EndSystemChange = 101
            BeginNestedSystemChange = 102
            EndNestedSystemChange = 103
        End Enum

        <StructLayout(LayoutKind.Sequential, Pack:=4, CharSet:=CharSet.Auto)> _
        Structure RestorePointInfo
            Dim EventType As TypeOfEvent
            Dim RestorePtType As RestorePtType
            Dim SequenceNumber As Long
            ''' <summary>
            ''' Marshalled as a fixed 256-character buffer inside the structure, so a longer
            ''' description is truncated.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)> Dim Description As String
        End Structure

        ''' <summary>
        ''' The native STATEMGRSTATUS is byte-packed: the sequence number follows the status at offset 4.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)> _
        Structure StateStatus
            Dim Status As Integer
            Dim SequenceNumber As Long
        End Structure

        Public Shared Event ReturnState(ByVal Success As Boolean)

        ''' <summary>
        ''' Each call starts a new thread; only the latest one is referenced.
        ''' </summary>
        Shared RestoreThread As Threading.Thread

        Shared _PointName As String
        Shared _RestoreType As RestorePtType

        Public Shared Sub SetRestorePoint(ByVal PointName As String, ByVal RestoreType As RestorePtType)
            '---------------------------------------------------------------------------------------------
            _PointName = PointName
            _RestoreType = RestoreType

            RestoreThread = New Threading.Thread(AddressOf RestPtThread)
            RestoreThread.Start()
        End Sub

        Private Shared Sub RestPtThread()
            '---------------------------------------------------------------------------------------------
            Dim RestorePoint As New RestorePointInfo
            RestorePoint.EventType = TypeOfEvent.BeginSystemChange
            RestorePoint.RestorePtType = _RestoreType
            RestorePoint.SequenceNumber = 0
            RestorePoint.Description = _PointName

            Dim Best As StateStatus

            ' SrClient is there on Windows alone; elsewhere the host refuses the point.
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                RaiseEvent ReturnState(False)
            ElseIf braroTo.Win32.Declarations.SRSetRestorePoint(RestorePoint, Best) = True Then
                ' The end call must carry the sequence number from the begin call so that it
                ' closes that same point.
                RestorePoint.EventType = TypeOfEvent.EndSystemChange
                RestorePoint.SequenceNumber = Best.SequenceNumber
                RaiseEvent ReturnState(braroTo.Win32.Declarations.SRSetRestorePoint(RestorePoint, Best))
            Else
                RaiseEvent ReturnState(False)
            End If
        End Sub
    End Class
End Class
End Namespace
