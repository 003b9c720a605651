' Installs or removes a Windows service on a background thread and reports the result through
' shared events. Add and Remove copy their arguments into shared fields and start a thread that
' reads them back, builds a ServiceProcessInstaller and a ServiceInstaller under one
' TransactedInstaller, and runs Install or Uninstall. Because the fields are shared, a second Add
' or Remove started before the first thread reads them replaces its arguments. The events are
' raised on the worker thread, so handlers that touch controls must marshal to the UI thread.
' Dispose aborts the stored threads and clears every stored argument.
Imports System.Configuration.Install
Imports System.ServiceProcess
Namespace HelperClasses
Partial Public NotInheritable Class Helper
    Class Service
        Public Sub New()

        End Sub

        ''' <summary>
        ''' True when Install returned, False when anything in the thread threw; nothing about the
        ''' exception is passed on.
        ''' </summary>
        Public Shared Event AddOperationResult(ByVal Sucsess As Boolean)
        Public Shared Event RemoveOperationResult(ByVal Sucsess As Boolean)

        ''' <summary>
        ''' Only the latest thread of each kind is kept; starting another replaces the reference to
        ''' the earlier one.
        ''' </summary>
        Private Shared Thread_Add As Threading.Thread
        Private Shared Thread_Remove As Threading.Thread

        Private Shared Add_Name As String
        Private Shared Add_DN As String
        Private Shared Add_ST As ServiceStartMode
        Private Shared Add_PSW As String
        Private Shared Add_User As String
        Private Shared Add_Account As ServiceAccount
        Private Shared Add_PathToFile As String

        Private Shared Remove_Name As String
        Private Shared Remove_DN As String

        Public Shared Sub Add(ByVal PathToExeFile As String, ByVal DisplayName As String, ByVal Name As String, ByVal StartType As ServiceStartMode, ByVal Password As String, ByVal User As String, ByVal Account As ServiceAccount)
            '----------------------------------------------------------------------------------------------------------------------------------------------------------
            Add_Name = Name
            Add_DN = DisplayName
            Add_ST = StartType
            Add_PSW = Password
            Add_User = User
            Add_Account = Account
            Add_PathToFile = PathToExeFile

            Thread_Add = New Threading.Thread(AddressOf ThreadAdd)
            Thread_Add.Start()
        End Sub

        Private Shared Sub ThreadAdd()
            Try
                '----------------------------------------------------------------------------------------------------------------------------------------------------------
                Dim spi As New ServiceProcess.ServiceProcessInstaller With {
                .Password = Add_PSW,
                .Username = Add_User,
                .Account = Add_Account}

                Dim ServiceInst As New ServiceProcess.ServiceInstaller With {
                .DisplayName = Add_DN,
                .ServiceName = Add_Name,
                .StartType = Add_ST}

                Dim Inst As New Configuration.Install.Installer
                Inst.Installers.AddRange(New Configuration.Install.Installer() {spi, ServiceInst})

                ' The assemblypath entry tells the ServiceInstaller which executable the service
                ' runs.
                Dim Ar() As String = {"/assemblypath=" & Add_PathToFile}
                Dim CTX As New InstallContext("", Ar)

                ' A TransactedInstaller rolls back the installers that have run if any of them
                ' fails.
                Dim AllInstaller As New TransactedInstaller
                AllInstaller.Installers.Add(Inst)
                AllInstaller.Context = CTX

                ' Install takes a saved-state dictionary; a fresh empty one is passed.
                AllInstaller.Install(New Hashtable())
                '----------------------------------------------------------------------------------------------------------------------------------------------------------
                RaiseEvent AddOperationResult(True)
            Catch ex As Exception
                RaiseEvent AddOperationResult(False)
            End Try
        End Sub

        Public Shared Sub Remove(ByVal DisplayName As String, ByVal Name As String)
            '----------------------------------------------------------------------------------------------------------------------------------------------------------
            Remove_Name = Name
            Remove_DN = DisplayName

            Thread_Remove = New Threading.Thread(AddressOf ThreadRemove)
            Thread_Remove.Start()
        End Sub

        Private Shared Sub ThreadRemove()
            Try
                Dim spi As New ServiceProcess.ServiceProcessInstaller With {
                            .Password = Nothing,
                            .Username = Nothing}

                ' Uninstall finds the service to stop and delete by ServiceName.
                Dim ServiceInst As New ServiceProcess.ServiceInstaller With {
                            .DisplayName = Remove_DN,
                            .ServiceName = Remove_Name}

                Dim Inst As New Configuration.Install.Installer
                Inst.Installers.AddRange(New Configuration.Install.Installer() {spi, ServiceInst})

                Dim AllInstaller As New TransactedInstaller
                AllInstaller.Installers.Add(Inst)

                ' No saved state from an earlier install is passed, and unlike Add no context is
                ' set.
                AllInstaller.Uninstall(Nothing)

                RaiseEvent RemoveOperationResult(True)
            Catch ex As Exception
                RaiseEvent RemoveOperationResult(False)
            End Try
        End Sub

        ''' <summary>
        ''' Abort stops a worker mid-operation, so its result event may never be raised.
        ''' </summary>
        Public Shared Sub Dispose()
            If Thread_Add IsNot Nothing Then
                Thread_Add.Abort()
                Thread_Add = Nothing
            End If

            If Thread_Remove IsNot Nothing Then
                Thread_Remove.Abort()
                Thread_Remove = Nothing
            End If

            Add_Name = Nothing
            Add_DN = Nothing
            Add_ST = Nothing
            Add_PSW = Nothing
            Add_User = Nothing
            Add_Account = Nothing
            Add_PathToFile = Nothing

            Remove_Name = Nothing
            Remove_DN = Nothing
        End Sub
    End Class
End Class
End Namespace
