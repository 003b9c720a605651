' Writes messages and exceptions to the Windows event log and can also append them as timestamped
' text to a log file. The WriteEntry overloads lead to _WriteEntry, which remembers the last event
' source so later calls may leave it out. The WriteErrorLogFile overloads lead either to a plain
' string writer or to an exception formatter. Both writers append in the system default encoding
' through the shared SW field and return False when the path is null, empty or not rooted.
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Strings
Imports System.IO

Namespace HelperClasses
Public Class EventLog
    ''' <summary>
    ''' Created anew for each entry and closed right after writing, so no event log handle stays
    ''' open between calls.
    ''' </summary>
    Private EL As System.Diagnostics.EventLog
    ''' <summary>
    ''' Source of the latest _WriteEntry call; the overloads without a source reuse it.
    ''' </summary>
    Private LastSourceName As String
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Sets the default file path used by every overload that takes no path argument.
    ''' </summary>
    Public Sub New(ByVal PathErrorLogFile As String)
        _PathErrorLogFile = PathErrorLogFile
    End Sub

    Public Function WriteEntry(ByVal Source As String, ByVal Message As String, ByVal Type As EventLogEntryType) As Boolean
        Return _WriteEntry(Source, Message, Type, _PathErrorLogFile)
    End Function
    Public Function WriteEntry(ByVal Source As String, ByVal Message As Exception, ByVal Type As EventLogEntryType) As Boolean
        Return _WriteEntry(Source, Message.ToString, Type, _PathErrorLogFile)
    End Function
    Public Function WriteEntry(ByVal Source As String, ByVal Message As Exception, ByVal Type As EventLogEntryType, ByVal PathErrorLogFile As String) As Boolean
        Return _WriteEntry(Source, Message.ToString, Type, PathErrorLogFile)
    End Function
    ''' <summary>
    ''' Until some call has passed a source, this overload returns False and logs nothing.
    ''' </summary>
    Public Function WriteEntry(ByVal Message As String, ByVal Type As EventLogEntryType) As Boolean
        Return _WriteEntry(vbNullString, Message, Type, _PathErrorLogFile)
    End Function
    Public Function WriteEntry(ByVal Message As Exception, ByVal Type As EventLogEntryType) As Boolean
        Return _WriteEntry(vbNullString, Message.ToString, Type, _PathErrorLogFile)
    End Function
    Public Function WriteEntry(ByVal Message As Exception, ByVal Type As EventLogEntryType, ByVal PathErrorLogFile As String) As Boolean
        Return _WriteEntry(vbNullString, Message.ToString, Type, PathErrorLogFile)
    End Function

    ''' <summary>
    ''' Example: WriteEntry("App", "a", Error) followed by WriteEntry("b", Warning) logs "b" under
    ''' source "App". The result is the file write's result when the path is rooted, otherwise True.
    ''' </summary>
    Private Function _WriteEntry(ByVal Source As String, ByVal Message As String, ByVal Type As EventLogEntryType, ByVal PathErrorLogFile As String) As Boolean
        If Source Is Nothing AndAlso LastSourceName Is Nothing Then Return False
        If Source Is Nothing Then Source = LastSourceName
        ' Stored before the write, so a later source-less call reuses this source even if this
        ' write throws.
        LastSourceName = Source
        EL = New System.Diagnostics.EventLog()
        EL.WriteEntry(Source, Message, Type)
        EL.Close()
        ' A rooted log file path gets the entry as well.
        If CheckCorrectPath(PathErrorLogFile) Then Return WriteErrorLogFileString(Message, PathErrorLogFile)
        Return True
    End Function

    ''' <summary>
    ''' Appends one block per exception: a timestamp, Message, Source, the exception's stack trace,
    ''' and the call stack at logging time.
    ''' </summary>
    Private Function _WriteErrorLogFile(ByVal Message As Exception, ByVal Path As String) As Boolean
        If Not CheckCorrectPath(Path) Then Return False
        Dim IOException As Boolean
        Dim temp As String
        Dim StackTrace As String
        Try
            SW = New StreamWriter(Path, True, System.Text.Encoding.Default)
            ' Without Multiline, ^ matches only the start of the text, so only the first line
            ' loses its indent. StackTrace is Nothing for an exception that was never thrown, and
            ' is then written empty.
            StackTrace = Regex.Replace(If(Message.StackTrace, ""), "^   ", "")
            ' Each line break inside the trace becomes a new line indented by two tabs and three
            ' spaces, so the following frames sit under the field labels.
            StackTrace = Regex.Replace(StackTrace, "\n", vbNewLine & vbTab & vbTab & Space(3))
            temp = "[ " & Now.ToString & " ]" & vbNewLine & vbTab & "> Message: " & Message.Message & vbNewLine & vbTab & _
            "> Source: " & Message.Source() & vbNewLine & vbTab & "> StackTrace: " & StackTrace & vbNewLine & vbTab
            ' Environment.StackTrace is the stack where logging happens, which can differ from
            ' where the exception was thrown.
            StackTrace = Regex.Replace(Environment.StackTrace, "^   ", "")
            StackTrace = Regex.Replace(StackTrace, "\n", vbNewLine & vbTab & vbTab & Space(7))
            temp = temp & "> MainStackTrace: " & StackTrace
            SW.WriteLine(temp)
        Catch ex As System.IO.IOException
            IOException = True
        Catch ex As UnauthorizedAccessException
            IOException = True
        Finally
            ' SW is shared by both writers; closing it here releases the file even when writing
            ' failed.
            If Not SW Is Nothing Then SW.Close()
        End Try
        ' True when written; False on an I/O error, a denied path or a bad path.
        Return Not IOException
    End Function
    Public Function WriteErrorLogFile(ByVal Message As Exception, ByVal Path As String) As Boolean
        Return _WriteErrorLogFile(Message, Path)
    End Function
    Public Function WriteErrorLogFile(ByVal Message As Exception) As Boolean
        Return _WriteErrorLogFile(Message, _PathErrorLogFile)
    End Function
    Public Function WriteErrorLogFile(ByVal Message As String, ByVal Path As String) As Boolean
        Return WriteErrorLogFileString(Message, Path)
    End Function
    Public Function WriteErrorLogFile(ByVal Message As String) As Boolean
        Return WriteErrorLogFileString(Message, _PathErrorLogFile)
    End Function
    ''' <summary>
    ''' Writes only the timestamp line and the raw message, with no exception details.
    ''' </summary>
    Private Function WriteErrorLogFileString(ByVal Message As String, ByVal Path As String) As Boolean
        If Not CheckCorrectPath(Path) Then Return False
        Dim IOException As Boolean
        Dim temp As String
        Try
            SW = New StreamWriter(Path, True, System.Text.Encoding.Default)
            temp = "[ " & Now.ToString & " ]" & vbNewLine & vbTab & "> Message: " & Message
            SW.WriteLine(temp)
        Catch ex As System.IO.IOException
            IOException = True
        Catch ex As UnauthorizedAccessException
            IOException = True
        Finally
            If Not SW Is Nothing Then SW.Close()
        End Try
        Return Not IOException
    End Function
    Private Function CheckCorrectPath(ByVal Path As String) As Boolean
        ' A relative path is refused here rather than resolved against the current directory.
        If Path Is Nothing OrElse Path = "" OrElse Not System.IO.Path.IsPathRooted(Path) Then Return False
        Return True
    End Function
    Private SW As System.IO.StreamWriter
    Private _PathErrorLogFile As String
    Public Property PathErrorLogFile() As String
        Get
            Return _PathErrorLogFile
        End Get
        Set(ByVal Value As String)
            _PathErrorLogFile = Value
        End Set
    End Property
End Class
End Namespace
