Imports braroTo.HelperClasses
Imports System.Linq

Public Class HelperAndDialogTests

    Private Shared Function NewFolder() As String
        Return HelperClassesTests.NewFolder()
    End Function

    ''' <summary>
    ''' A silent 8 kHz, 8-bit mono WAV file of the given length.
    ''' </summary>
    Private Shared Sub WriteWav(ByVal File As String, ByVal Milliseconds As Integer)
        ' At 8000 bytes a second, each millisecond is 8 bytes: 400 ms gives 3200 data bytes and 50
        ' ms gives 400.
        Dim DataBytes As Integer = 8 * Milliseconds
        Using W As New IO.BinaryWriter(IO.File.Create(File))
            ' The RIFF size counts what follows it: 4 bytes of WAVE, 24 of the fmt chunk with its
            ' header and 8 of the data header, then the samples; the ASCII char arrays go out as
            ' one byte each.
            W.Write("RIFF".ToCharArray()) : W.Write(36 + DataBytes) : W.Write("WAVE".ToCharArray())
            ' A 16-byte fmt chunk: format 1 (PCM) and one channel, then sample rate, bytes per
            ' second, block align 1 and 8 bits per sample.
            W.Write("fmt ".ToCharArray()) : W.Write(16) : W.Write(CShort(1)) : W.Write(CShort(1))
            W.Write(8000) : W.Write(8000) : W.Write(CShort(1)) : W.Write(CShort(8))
            ' 128 is the zero level of unsigned 8-bit PCM, so the sound is silent.
            W.Write("data".ToCharArray()) : W.Write(DataBytes) : W.Write(Enumerable.Repeat(CByte(128), DataBytes).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub DXSound_PlaysAFolderOfWavFilesWithLayersAndVolumes()
        Dim Dir As String = NewFolder()
        WriteWav(IO.Path.Combine(Dir, "bell.wav"), 400)
        WriteWav(IO.Path.Combine(Dir, "click.wav"), 50)
        IO.File.WriteAllText(IO.Path.Combine(Dir, "broken.txt"), "not a sound")
        Dim Host As New Form
        Dim Sound As New DXSound(Host, Dir)
        ' Only the two .wav files are found; the text file yields no name.
        Sound.Search(True)
        Assert.Equal({"bell", "click"}, Sound.AllFoundFilesNames.OrderBy(Function(n) n).ToArray())
        ' The order of found names is not fixed, so the bell's index is looked up; with two
        ' sounds, the click's index is 1 - Bell.
        Dim Bell As Integer = Array.IndexOf(Sound.AllFoundFilesNames, "bell")
        Sound.Enabled = True
        Sound.LayersEnabled = True
        Sound.GlobalVolume = 60
        ' A GlobalVolume of 60 becomes (60 - 100) * 50 = -2000 hundredths of a decibel.
        Assert.Equal(-2000, Sound(Bell).Volume)

        Sound.Play(Bell)
        Assert.True(Sound(Bell).Status.Playing)
        ' The wait lets the bell's cursor move on, about 400 bytes in 50 ms, so it is still above
        ' 0 after Stop keeps it where it is.
        Threading.Thread.Sleep(50)
        ' The sound is busy, so the next play goes to its first free layer.
        Sound.Play("bell", 50)
        Assert.True(Sound.refSBLayers(Bell, 0).Status.Playing)
        ' The layer's volume combines both settings: 60 * 50 \ 100 = 30, then (30 - 100) * 50 =
        ' -3500.
        Assert.Equal((60 * 50 \ 100 - 100) * 50, Sound.refSBLayers(Bell, 0).Volume)

        Sound.Stop("bell")
        Assert.False(Sound(Bell).Status.Playing)
        Dim Cursor, Write As Integer
        Sound(Bell).GetCurrentPosition(Cursor, Write)
        Assert.True(Cursor > 0)
        Sound.AllLayersStop("bell")
        ' Setting the bell to 100 gives 0, the loudest, even with GlobalVolume at 60.
        Sound.Volume(Bell, 100)
        Assert.Equal(0, Sound(Bell).Volume)

        ' The click is too short for effects, so it was loaded without them.
        Dim Click As Integer = 1 - Bell
        ' The click has 400 data bytes, below the 1200 that 150 ms need at 8000 bytes a second,
        ' whereas the bell's 3200 are enough for an equaliser.
        Assert.False(Sound(Click).Caps.ControlEffects)
        ' The centre limit 80 can only come from the 10, raised to its minimum; 100 and 30 both
        ' exceed the bandwidth and gain maxima and land on 36 and 15.
        Sound.Equaliser("bell", 100, 10, 30)
        Dim Eq As Microsoft.DirectX.DirectSound.ParamEqEffect = Sound(Bell).GetEffects(0)
        Assert.Equal(36.0F, Eq.AllParameters.Bandwidth)
        Assert.Equal(80.0F, Eq.AllParameters.Center)
        Assert.Equal(15.0F, Eq.AllParameters.Gain)

        ' A file played by its path sounds once, in one slot.
        Assert.True(Sound.Play(IO.Path.Combine(Dir, "bell.wav"), False))
        Dim Slots() As Microsoft.DirectX.DirectSound.SecondaryBuffer = GetType(DXSound).GetField("tempSecBuf", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Sound)
        Assert.Equal(1, Slots.Count(Function(b) b IsNot Nothing AndAlso b.Status.Playing))
        ' Disabling silences a layer that plays while its sound is stopped.
        Dim LayerPlays As Func(Of Boolean) = Function() Enumerable.Range(0, 3).Any(Function(i) Sound.refSBLayers(Bell, i).Status.Playing)
        Sound.Play(Bell)
        ' After the earlier Stop, the bell's own buffer stays stopped and the new play sounds on a
        ' layer.
        Assert.False(Sound(Bell).Status.Playing)
        Assert.True(LayerPlays())
        Sound.Enabled = False
        Assert.False(LayerPlays())
        Host.Dispose()
    End Sub

    <Fact>
    Public Sub BugDialog_CloseAnswersCancel()
        ' ShowDialog runs its own message loop, so this timer still ticks while the dialog blocks;
        ' it stops itself first so that the dialog is answered only once.
        Dim Closer As New Timer
        Closer.Interval = 200
        AddHandler Closer.Tick, Sub()
                                    For Each Open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If Open.Modal Then
                                            Closer.Stop()
                                            ' The dialog's first TextBox must show the exception
                                            ' message, and its Close button must make ShowDialog
                                            ' return Cancel.
                                            Assert.Contains("Something broke", Open.Controls.OfType(Of TextBox)().First().Text)
                                            Open.Controls.OfType(Of Button)().First(Function(b) b.Text = "Close").PerformClick()
                                        End If
                                    Next
                                End Sub
        Closer.Start()
        Dim Result As DialogResult
        Try
            ' Thrown and caught so that the exception passed to the dialog carries a stack trace.
            Throw New InvalidOperationException("Something broke")
        Catch ex As Exception
            Result = braroTo.Dialogs.BugDialog.ShowDialog(ex, "Report")
        End Try
        Assert.Equal(DialogResult.Cancel, Result)
    End Sub

    <Fact>
    Public Sub SystemRestore_IsRefusedOffWindows()
        Dim Answer As Boolean? = Nothing
        ' The answer comes through the ReturnState event, which may be raised on another thread,
        ' so the test waits on a reset event for up to 5 seconds.
        Dim Done As New Threading.ManualResetEvent(False)
        Dim Handler As Helper.SystemRestore.ReturnStateEventHandler = Sub(Success)
                                                                   Answer = Success
                                                                   Done.Set()
                                                               End Sub
        AddHandler Helper.SystemRestore.ReturnState, Handler
        Helper.SetRestorePoint("Test", Helper.SystemRestore.RestorePtType.ApplicationInstall)
        Assert.True(Done.WaitOne(5000))
        Assert.False(Answer.Value)
        ' Removed so that this shared event does not call into this test from later ones.
        RemoveHandler Helper.SystemRestore.ReturnState, Handler
    End Sub

    <Fact>
    Public Sub EventLog_WritesAnEntryAndAFileLog()
        Dim Store As String = NewFolder()
        ' Mono's local event log keeps each entry as a file under the given folder, which the test
        ' then searches.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & Store)
        Dim Log As New braroTo.HelperClasses.EventLog(IO.Path.Combine(NewFolder(), "errors.log"))
        ' Without a source the first entry fails; the entry that names a source succeeds, and its
        ' source serves the entry after it.
        Assert.False(Log.WriteEntry("no source yet", EventLogEntryType.Information))
        Assert.True(Log.WriteEntry("braroTo tests", "written", EventLogEntryType.Warning))
        Assert.True(Log.WriteEntry("again, same source", EventLogEntryType.Information))
        Dim Entries As String() = IO.Directory.GetFiles(Store, "*", IO.SearchOption.AllDirectories)
        Assert.Contains(Entries, Function(f) IO.File.ReadAllText(f).Contains("again, same source"))
        Try
            Throw New ApplicationException("logged failure")
        Catch ex As Exception
            ' Writes to the file that PathErrorLogFile reports, with the message after "> Message:
            ' ".
            Assert.True(Log.WriteErrorLogFile(ex))
        End Try
        Assert.Contains("> Message: logged failure", IO.File.ReadAllText(Log.PathErrorLogFile))
        ' A relative file name is refused with False.
        Assert.False(Log.WriteErrorLogFile("relative", "errors.log"))
        ' An exception that was never thrown has no stack trace, and is logged all the same.
        Assert.True(Log.WriteErrorLogFile(New ApplicationException("never thrown")))
        ' A path that can't be written reports False.
        Assert.False(Log.WriteErrorLogFile("to a folder", NewFolder()))
    End Sub

    ''' <summary>
    ''' Sorts rows whose values stand in Column with a new ListViewSort, as a column click does.
    ''' </summary>
    Private Shared Function Sorted(ByVal Column As Integer, ByVal ParamArray Rows As String()) As String()
        ' Each call builds a new ListView and a new sorter, yet equal calls give opposite orders,
        ' so direction and last column are kept beyond both, and the order of the asserts below
        ' matters.
        Dim List As New ListView
        For Each Text As String In Rows
            Dim Cells As String() = {"x", "x", "x"}
            Cells(Column) = Text
            List.Items.Add(New ListViewItem(Cells))
        Next
        Dim Items As ListViewItem() = List.Items.Cast(Of ListViewItem)().ToArray()
        ' The unit names let sizes compare across units: 3 B before 2 KB before 1 MB.
        Array.Sort(Items, New ListViewSort(Column, List, "B", "KB", "MB", "GB"))
        Return Items.Select(Function(i) i.SubItems(Column).Text).ToArray()
    End Function

    <Fact>
    Public Sub ListViewSort_OrdersEachKindBothWays()
        ' A new column sorts ascending, the same column again descending.
        Assert.Equal({"3 B", "2 KB", "1 MB"}, Sorted(1, "1 MB", "3 B", "2 KB"))
        Assert.Equal({"1 MB", "2 KB", "3 B"}, Sorted(1, "1 MB", "3 B", "2 KB"))
        ' Column 2 is new after column 1, so it starts ascending again, and numbers compare by
        ' value: 2, 10, 33, not as text.
        Assert.Equal({"2", "10", "33"}, Sorted(2, "10", "33", "2"))
        Assert.Equal({"33", "10", "2"}, Sorted(2, "10", "33", "2"))
        Dim Early As String = New Date(2019, 1, 2).ToString(), Late As String = New Date(2020, 5, 1).ToString()
        Assert.Equal({Early, Late}, Sorted(1, Late, Early))
        Assert.Equal({Late, Early}, Sorted(1, Late, Early))
        Assert.Equal({"apple", "pear"}, Sorted(2, "pear", "apple"))
        Assert.Equal({"pear", "apple"}, Sorted(2, "pear", "apple"))
        ' An empty cell in a numeric column counts as 0.
        Assert.Equal({"", "2", "10"}, Sorted(1, "10", "", "2"))

        Dim Checks As New ListView
        Checks.CheckBoxes = True
        Checks.Items.Add("off")
        Checks.Items.Add("on").Checked = True
        Checks.Items.Add("off 2")
        Checks.Items.Add("on 2").Checked = True
        Checks.Items.Add("off 3")
        Dim Items As ListViewItem() = Checks.Items.Cast(Of ListViewItem)().ToArray()
        ' A sorter made from the ListView alone sorts by the check boxes; either direction passes.
        Array.Sort(Items, New ListViewSort(Checks))
        ' Checked and unchecked rows each stand together.
        Dim States As Boolean() = Items.Select(Function(i) i.Checked).ToArray()
        Assert.True(States.SequenceEqual(States.OrderBy(Function(c) c)) OrElse States.SequenceEqual(States.OrderByDescending(Function(c) c)))
        Dim First As String = Items(0).Text
        ' A second sort reverses the direction, so another row comes first.
        Array.Sort(Items, New ListViewSort(Checks))
        Assert.NotEqual(First, Items(0).Text)
    End Sub

    <Fact>
    Public Sub PrivateFonts_LoadsAFoldersFontsAndFallsBack()
        Dim Dir As String = NewFolder()
        ' The library looks for *.TTF, and this Mono matches the extension's case.
        IO.File.Copy("/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf", IO.Path.Combine(Dir, "DejaVuSans.TTF"))
        Dim Fonts As New PrivateFonts(Dir)
        Fonts.Search()
        Assert.Equal(1, Fonts.Count)
        ' A second search holds only the fonts of the new folder.
        Fonts.Search(NewFolder())
        Assert.Equal(0, Fonts.Count)
        Fonts.Search()
        Assert.Equal("DejaVu Sans", Fonts.GetFontFamilyByName("DejaVu Sans").Name)
        Dim Fallback As FontFamily = FontFamily.GenericSerif
        ' An unknown name gives back the very fallback object that was passed in.
        Assert.Same(Fallback, Fonts.GetFontFamilyByName("No Such Font", Fallback))
    End Sub

    <Fact>
    Public Sub SendMail_DeliversToTheGivenServer()
        ' Port 25 on the loopback address; on Linux, binding a port below 1024 needs privileges.
        Dim Listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 25)
        Listener.Start()
        Dim Received As New Text.StringBuilder
        ' A minimal SMTP peer greets with 220 and answers DATA with 354, the lone dot that ends
        ' the message with 250, QUIT with 221 and any other line with 250, recording each line it
        ' reads.
        Dim Server As New Threading.Thread(Sub()
                                               Using Client As Net.Sockets.TcpClient = Listener.AcceptTcpClient()
                                                   Dim Stream As Net.Sockets.NetworkStream = Client.GetStream()
                                                   Dim Reader As New IO.StreamReader(Stream)
                                                   Dim Writer As New IO.StreamWriter(Stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                                                   Writer.WriteLine("220 test ready")
                                                   Dim InData As Boolean
                                                   Do
                                                       Dim Line As String = Reader.ReadLine()
                                                       If Line Is Nothing Then Exit Do
                                                       Received.AppendLine(Line)
                                                       If InData Then
                                                           If Line = "." Then InData = False : Writer.WriteLine("250 queued")
                                                       ElseIf Line.StartsWith("DATA") Then
                                                           InData = True : Writer.WriteLine("354 go on")
                                                       ElseIf Line.StartsWith("QUIT") Then
                                                           Writer.WriteLine("221 bye") : Exit Do
                                                       Else
                                                           Writer.WriteLine("250 OK")
                                                       End If
                                                   Loop
                                               End Using
                                           End Sub)
        Server.Start()
        Assert.True(Helper.SendMail("from@example.test", "to@example.test", "Subject line", "Body text", False, "127.0.0.1"))
        ' Waits up to 5 seconds for the server thread to finish before its received lines are
        ' checked.
        Server.Join(5000)
        Listener.Stop()
        Assert.Contains("RCPT TO:<to@example.test>", Received.ToString())
        Assert.Contains("Body text", Received.ToString())
    End Sub

    <Fact>
    Public Sub FoldersView_ListsTheRootAndExpandsAFolder()
        Dim Dir As String = IO.Path.Combine("/tmp", IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(IO.Path.Combine(Dir, "inner"))
        Dim Host As New Form
        Dim View As New braroTo.Windows.Forms.FoldersView
        Host.Controls.Add(View)
        Host.Show()
        Dim Root As TreeNode = View.TreeView1.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "/")
        ' The nodes are opened one level at a time, /, tmp, the new folder, then its child, each
        ' found only after its parent is expanded.
        Root.Expand()
        Dim Tmp As TreeNode = Root.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "tmp")
        Tmp.Expand()
        Dim Made As TreeNode = Tmp.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = IO.Path.GetFileName(Dir))
        Made.Expand()
        View.TreeView1.SelectedNode = Made.Nodes(0)
        ' With the child selected, GetFolderName gives its name and GetFullPath gives a folder
        ' that exists.
        Assert.Equal("inner", View.GetFolderName)
        Assert.True(IO.Directory.Exists(View.GetFullPath))
        Host.Close()
    End Sub

End Class
