Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The program's resources: the two lists of API declarations.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Search_API.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property API_Microsoft() As String
            Get
                Return ResourceManager.GetString("API_Microsoft")
            End Get
        End Property

        Friend ReadOnly Property API_Desaware() As String
            Get
                Return ResourceManager.GetString("API_Desaware")
            End Get
        End Property
    End Module
End Namespace
