''' <summary>
''' Sends a control the window messages that a mouse button sends it.
''' </summary>
Friend Module Mouse

    ''' <summary>
    ''' WndProc is Protected, so it is fetched once by reflection and invoked directly, delivering
    ''' each message without the message queue.
    ''' </summary>
    Private ReadOnly WndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

    Friend Sub Send(ByVal Target As Control, ByVal Msg As Integer, ByVal X As Integer, ByVal Y As Integer, Optional ByVal WParam As Integer = 1)
        ' X goes in the low 16 bits and Y in the high ones, so (20, 10) gives 10 * 65536 + 20 =
        ' 655380; the default WParam of 1 reports the left button held.
        Dim M As Message = Message.Create(Target.Handle, Msg, New IntPtr(WParam), New IntPtr((Y << 16) Or (X And &HFFFF)))
        WndProc.Invoke(Target, New Object() {M})
    End Sub

    Friend Sub Down(ByVal Target As Control, ByVal X As Integer, ByVal Y As Integer)
        Send(Target, &H201, X, Y)
    End Sub

    Friend Sub Up(ByVal Target As Control, ByVal X As Integer, ByVal Y As Integer)
        Send(Target, &H202, X, Y, 0)
    End Sub

    Friend Sub Key(ByVal Target As Control, ByVal Code As Keys)
        Send(Target, &H100, 0, 0, CInt(Code))
        Send(Target, &H101, 0, 0, CInt(Code))
    End Sub

    Friend Sub Click(ByVal Target As Control, Optional ByVal X As Integer = 2, Optional ByVal Y As Integer = 2)
        Down(Target, X, Y)
        Up(Target, X, Y)
    End Sub

End Module
