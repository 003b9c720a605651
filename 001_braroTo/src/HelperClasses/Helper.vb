' Shared helpers that each work alone: turning a ContentAlignment into a StringFormat, sending a
' plain-text mail over SMTP, cutting a control's background out of a larger image, and thin
' wrappers over Windows calls for beeps, memory trimming, network state and restore points. The
' Windows wrappers check the platform first and fall back to managed calls or a fixed answer
' elsewhere. The private constructor leaves only the shared members usable, and the Service and
' SystemRestore classes in the other parts of this partial class nest inside it. The restore point
' call only starts the work; its result arrives later through SystemRestore.ReturnState.
Namespace HelperClasses
Partial Public NotInheritable Class Helper
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Expects a single ContentAlignment member, whose hex form is 1, 2 or 4 followed by zero, one
    ''' or two zeros: the first digit halved gives Near, Center or Far across, and the digit count
    ''' less one gives Near, Center or Far down. For MiddleRight, &amp;H40 gives "40", so 4 \ 2 = 2
    ''' (Far) and 2 - 1 = 1 (Center). A passed StringFormat is changed in place and returned;
    ''' Nothing gets a new one.
    ''' </summary>
    Public Shared Function AnaliseContentAligment(ByVal Alignment As ContentAlignment, ByVal StringFormat As StringFormat) As StringFormat
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Dim SA As String = Hex(Alignment)

        If StringFormat Is Nothing = True Then StringFormat = New StringFormat
        StringFormat.Alignment = CInt(Left(SA, 1)) \ 2
        StringFormat.LineAlignment = Len(SA) - 1

        Return StringFormat
    End Function

    Public Shared Function AnaliseContentAligment(ByVal Alignment As ContentAlignment) As StringFormat
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Return AnaliseContentAligment(Alignment, Nothing)
    End Function

    ''' <summary>
    ''' Returns True once SmtpClient.Send finishes and False only on an SmtpException, after an
    ''' optional message box; any other exception, such as one from a malformed address in the
    ''' MailMessage constructor, reaches the caller. An empty Server selects a fixed default host.
    ''' </summary>
    Public Shared Function SendMail(ByVal From As String, ByVal [To] As String, ByVal Subject As String, ByVal Text As String, ByVal ShowMessageError As Boolean, Optional ByVal Server As String = "") As Boolean
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Try
            Dim Message As New Net.Mail.MailMessage(From, [To], Subject, Text)
            Dim Address As New Net.Mail.MailAddress([To], From)
            Dim SMTP As New Net.Mail.SmtpClient()
            Message.IsBodyHtml = False
            If Server = "" Then
                SMTP.Host = "smtp.mail.ru"
            Else
                SMTP.Host = Server
            End If
            SMTP.Send(Message)

            Return True
        Catch ex As Net.Mail.SmtpException
            If ShowMessageError = True Then MsgBox("There was a error at attempt to send a mail", MsgBoxStyle.Critical, "Sending message of debugging")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies out the part of the image lying under the control, taken at the control's Left and
    ''' Top, so an image laid out at the parent's size looks continuous behind the control. The
    ''' control's bounds must fall inside the image for Clone to succeed.
    ''' </summary>
    Public Shared Sub CalculateBackgroundTexture(ByVal refControl As Control, ByVal BackgroundImage As Image)
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Dim RefBit As New Bitmap(BackgroundImage)
        refControl.BackgroundImage = RefBit.Clone(New Rectangle(refControl.Left, refControl.Top, refControl.Width, refControl.Height), RefBit.PixelFormat)
    End Sub

    ''' <summary>
    ''' Error is 0, so it is also what INetState returns when no branch of its Select sets a value.
    ''' </summary>
    Public Enum INetStateEnum
        [Error] = 0
        InterfaceDisconnect = 1
        InternetDisconnect = 2
        InternetConnect = 3
    End Enum

    ''' <summary>
    ''' On Windows each value goes to MessageBeep unchanged; elsewhere Beep maps it to a
    ''' SystemSounds entry.
    ''' </summary>
    Public Enum MessageBeepEnum
        Critical = &H10
        [Click] = &H0
        Exclamation = &H30
    End Enum

    Public Shared Function Beep(ByVal SoundType As MessageBeepEnum) As Integer
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        ' user32 is there on Windows alone.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
            Select Case SoundType
                Case MessageBeepEnum.Critical : Media.SystemSounds.Hand.Play()
                Case MessageBeepEnum.Exclamation : Media.SystemSounds.Exclamation.Play()
                Case Else : Media.SystemSounds.Beep.Play()
            End Select
            ' Off Windows the result is always 1; on Windows it is whatever MessageBeep returns.
            Return 1
        End If
        Return braroTo.Win32.Declarations.MessageBeep(SoundType)
    End Function

    Public Shared Sub FreeMemory()
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        GC.Collect()
        ' Waiting for finalizers and then collecting again reclaims the objects that were kept
        ' alive only until their finalizers ran.
        GC.WaitForPendingFinalizers()
        GC.Collect()

        ' Passing -1 for both sizes asks Windows to trim the working set. Pages are not freed and
        ' fault back in when touched.
        ' kernel32 is there on Windows alone.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then braroTo.Win32.Declarations.SetProcessWorkingSetSize(Diagnostics.Process.GetCurrentProcess.Handle, -1, -1)
    End Sub

    Public Shared Function INetState() As INetStateEnum
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Dim State As Integer

        ' sensapi is there on Windows alone: elsewhere a network interface that is up counts as a
        ' connection.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
            If Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() Then Return INetStateEnum.InternetConnect
            Return INetStateEnum.InterfaceDisconnect
        End If
        ' IsNetworkAlive fills State: 0 maps to InterfaceDisconnect, 1 to InternetDisconnect, and
        ' 2 or 3 to InternetConnect. Any other value falls out of the Select, and the function
        ' then returns its default of 0, which is Error, the same as a failed call.
        If braroTo.Win32.Declarations.IsNetworkAlive(State) Then
            Select Case State
                Case 0 : Return INetStateEnum.InterfaceDisconnect
                Case 1 : Return INetStateEnum.InternetDisconnect
                Case 2, 3 : Return INetStateEnum.InternetConnect
            End Select
        Else : Return INetStateEnum.Error
        End If
    End Function

    ''' <summary>
    ''' Returns before the point exists: the work runs on a separate thread, and the outcome arrives
    ''' through SystemRestore.ReturnState.
    ''' </summary>
    Public Shared Sub SetRestorePoint(ByVal PointName As String, ByVal RestoreType As SystemRestore.RestorePtType)
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        SystemRestore.SetRestorePoint(PointName, RestoreType)
    End Sub
End Class
End Namespace
