' Stand-in for Managed DirectX's DirectSound (Microsoft.DirectX.DirectSound), which no registry
' serves, on machines without a sound device. It holds only the members that braroTo's DXSound
' calls. A SecondaryBuffer reads its WAV file's header, keeps its volume and play cursor, and
' "plays" in silence for the sound's length by the clock.

Namespace Microsoft.DirectX.DirectSound

    Public Enum CooperativeLevel
        Normal = 1
        Priority = 2
    End Enum

    <Flags()> Public Enum BufferPlayFlags
        [Default] = 0
        Looping = 1
    End Enum

    ''' <summary>
    ''' The sound device; here it only remembers the window it cooperates with.
    ''' </summary>
    Public Class Device
        Private Owner As System.Windows.Forms.Control
        Private Level As CooperativeLevel

        Public Sub SetCooperativeLevel(ByVal Owner As System.Windows.Forms.Control, ByVal Level As CooperativeLevel)
            Me.Owner = Owner
            Me.Level = Level
        End Sub
    End Class

    Public Class BufferDescription
        Public GlobalFocus As Boolean
        Public BufferBytes As Integer
        Public ControlEffects As Boolean
        Public ControlVolume As Boolean
    End Class

    ''' <summary>
    ''' Raised when a buffer asked for effects is shorter than effects need (150 ms).
    ''' </summary>
    Public Class BufferTooSmallException
        Inherits Exception
        Public Sub New()
            MyBase.New("The buffer is too small for effects.")
        End Sub
    End Class

    Public Structure EffectDescription
        Public GuidEffectClass As Guid
    End Structure

    Public NotInheritable Class DSoundHelper
        Private Sub New()
        End Sub
        Public Shared ReadOnly StandardParamEqGuid As New Guid("120ced89-3bf4-4173-a132-3cb406cf3231")
    End Class

    Public Structure EffectsParamEq
        Public Center As Single
        Public Bandwidth As Single
        Public Gain As Single
    End Structure

    ''' <summary>
    ''' A parametric equaliser on a buffer: its limits and its current parameters.
    ''' </summary>
    Public Class ParamEqEffect
        Public Const CenterMin As Single = 80.0F
        Public Const CenterMax As Single = 16000.0F
        Public Const BandwidthMin As Single = 1.0F
        Public Const BandwidthMax As Single = 36.0F
        Public Const GainMin As Single = -15.0F
        Public Const GainMax As Single = 15.0F

        Private Parameters As EffectsParamEq

        Public Property AllParameters() As EffectsParamEq
            Get
                Return Parameters
            End Get
            Set(ByVal Value As EffectsParamEq)
                If Value.Center < CenterMin OrElse Value.Center > CenterMax OrElse _
                   Value.Bandwidth < BandwidthMin OrElse Value.Bandwidth > BandwidthMax OrElse _
                   Value.Gain < GainMin OrElse Value.Gain > GainMax Then Throw New ArgumentOutOfRangeException("Value")
                Parameters = Value
            End Set
        End Property
    End Class

    Public Class BufferStatus
        Friend _Playing As Boolean
        Public ReadOnly Property Playing() As Boolean
            Get
                Return _Playing
            End Get
        End Property
    End Class

    Public Class BufferCaps
        Friend _ControlEffects As Boolean
        Public ReadOnly Property ControlEffects() As Boolean
            Get
                Return _ControlEffects
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A sound loaded from a WAV file. Its play cursor runs by the clock while it plays and comes
    ''' back to 0 when the sound ends; Stop keeps it where it is.
    ''' </summary>
    Public Class SecondaryBuffer
        Private ReadOnly BytesPerSecond As Integer
        Private ReadOnly DataBytes As Integer
        Private ReadOnly Effects As Boolean
        Private _Volume As Integer
        Private StartPosition As Integer
        Private Looping As Boolean
        Private Clock As Diagnostics.Stopwatch
        Private EffectList As New List(Of ParamEqEffect)

        ''' <summary>
        ''' Device and every field of Description except ControlEffects are ignored here, and no
        ''' sample data is loaded, whereas DirectSound copies the file's sound into the buffer it
        ''' creates.
        ''' </summary>
        Public Sub New(ByVal FileName As String, ByVal Description As BufferDescription, ByVal Device As Device)
            Using Reader As New IO.BinaryReader(IO.File.OpenRead(FileName))
                If New String(Reader.ReadChars(4)) <> "RIFF" Then Throw New IO.InvalidDataException(FileName & " is not a WAV file.")
                Reader.ReadInt32()
                If New String(Reader.ReadChars(4)) <> "WAVE" Then Throw New IO.InvalidDataException(FileName & " is not a WAV file.")
                Do While Reader.BaseStream.Position + 8 <= Reader.BaseStream.Length
                    Dim Chunk As String = New String(Reader.ReadChars(4))
                    Dim Size As Integer = Reader.ReadInt32()
                    If Chunk = "fmt " Then
                        Reader.ReadBytes(8)
                        BytesPerSecond = Reader.ReadInt32()
                        Reader.ReadBytes(Size - 12)
                    ElseIf Chunk = "data" Then
                        DataBytes = Size
                        Exit Do
                    Else
                        Reader.ReadBytes(Size)
                    End If
                Loop
            End Using
            If BytesPerSecond <= 0 OrElse DataBytes <= 0 Then Throw New IO.InvalidDataException(FileName & " holds no sound.")
            If Description.ControlEffects AndAlso DataBytes < BytesPerSecond * 0.15 Then Throw New BufferTooSmallException()
            Effects = Description.ControlEffects
        End Sub

        ''' <summary>
        ''' The cursor the clock has reached; a sound that has ended is back at 0 and stopped.
        ''' </summary>
        Private Function Position() As Integer
            If Clock Is Nothing OrElse Not Clock.IsRunning Then Return StartPosition
            Dim Reached As Long = StartPosition + Clock.ElapsedMilliseconds * BytesPerSecond \ 1000
            If Reached < DataBytes Then Return CInt(Reached)
            If Looping Then Return CInt(Reached Mod DataBytes)
            Clock.Stop()
            StartPosition = 0
            Return 0
        End Function

        Public Property Volume() As Integer
            Get
                Return _Volume
            End Get
            Set(ByVal Value As Integer)
                ' Unlike DirectSound, which refuses a volume change on a buffer made without
                ' ControlVolume, this setter never looks at how the buffer was described; only the
                ' range of -10000 to 0 hundredths of a decibel is checked.
                If Value < -10000 OrElse Value > 0 Then Throw New ArgumentOutOfRangeException("Value")
                _Volume = Value
            End Set
        End Property

        Public ReadOnly Property Status() As BufferStatus
            Get
                Dim Result As New BufferStatus
                Position()
                Result._Playing = Clock IsNot Nothing AndAlso Clock.IsRunning
                Return Result
            End Get
        End Property

        Public ReadOnly Property Caps() As BufferCaps
            Get
                Dim Result As New BufferCaps
                Result._ControlEffects = Effects
                Return Result
            End Get
        End Property

        ''' <summary>
        ''' Priority is ignored here; DirectSound uses it only for buffers created with deferred
        ''' voice allocation and otherwise requires 0.
        ''' </summary>
        Public Sub Play(ByVal Priority As Integer, ByVal Flags As BufferPlayFlags)
            StartPosition = Position()
            Looping = (Flags And BufferPlayFlags.Looping) = BufferPlayFlags.Looping
            Clock = Diagnostics.Stopwatch.StartNew()
        End Sub

        Public Sub [Stop]()
            StartPosition = Position()
            If Clock IsNot Nothing Then Clock.Stop()
        End Sub

        Public Sub SetCurrentPosition(ByVal NewPosition As Integer)
            Dim Running As Boolean = Clock IsNot Nothing AndAlso Clock.IsRunning
            StartPosition = NewPosition
            If Running Then Clock = Diagnostics.Stopwatch.StartNew()
        End Sub

        Public Sub GetCurrentPosition(ByRef PlayPosition As Integer, ByRef WritePosition As Integer)
            PlayPosition = Position()
            ' Here the write cursor equals the play cursor, whereas in DirectSound the write
            ' cursor runs ahead of the play cursor.
            WritePosition = PlayPosition
        End Sub

        ''' <summary>
        ''' Sets the chain of effects of a stopped buffer made with effects.
        ''' </summary>
        Public Function SetEffects(ByVal Descriptions() As EffectDescription) As Integer()
            If Not Effects OrElse Status.Playing Then Throw New InvalidOperationException("Effects need a stopped buffer made with ControlEffects.")
            EffectList.Clear()
            Dim Results(Descriptions.Length - 1) As Integer
            For Each Description As EffectDescription In Descriptions
                If Description.GuidEffectClass <> DSoundHelper.StandardParamEqGuid Then Throw New NotSupportedException("Only the parametric equaliser is here.")
                EffectList.Add(New ParamEqEffect)
            Next
            Return Results
        End Function

        Public Function GetEffects(ByVal Index As Integer) As Object
            Return EffectList(Index)
        End Function
    End Class

End Namespace
