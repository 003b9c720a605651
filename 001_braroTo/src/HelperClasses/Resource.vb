Namespace HelperClasses
''' <summary>
''' One instance serves one folder of line-based language files, one file per language. Search must
''' run first: it fills the language lists and opens the reader that every lookup and selector uses.
''' </summary>
Public Class Resource

    Private _DirPath As String
    Private _ExtensionFile As String
    Private _AllLanguagesNames() As String
    Private _AllLinksPaths() As String
    Private _SaveNamespaceString As String
    Private _NowLink As Integer
    Private _AllCountLanguage As Integer 'количество найденых языков
    Private SR As IO.StreamReader 'читатель языкового файла
    Private saveLastName, saveLastNamespace, saveLastValue As String 'переменные для сохранения последних значений, для того чтобы не искать заново 
    Private _BufferSize As Integer = 1000 'размер буффера чтение файла

    Private Structure OffsetsPeeksValueStructure ' не используется из-за отсутствия указателей
        Dim Name As String 'имя значения или пространства имён, например: [namespace@name]
        Dim OffsetPeek As Long
    End Structure
#Region "Language"
    Public ReadOnly Property GetAllLanguageNames() As String() 'получить список доступных языков
        Get
            Return _AllLanguagesNames
        End Get
    End Property
    Public Property SelectedNameLanguage() As String 'получить или задать язык по его имени
        Get
            If Not _AllLanguagesNames Is Nothing AndAlso _AllLanguagesNames.Length <> 0 Then 'получить задаём по индексу
                Return _AllLanguagesNames(_NowLink)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As String)
            If Not _AllLanguagesNames Is Nothing AndAlso _AllLanguagesNames.Length > 0 Then 'задаем после получения индекса имени
                For i As Integer = 0 To _AllLanguagesNames.Length - 1
                    If Value = _AllLanguagesNames(i) Then
                        Me.LinkResourceFile = _AllLanguagesNames(i)
                    End If
                Next
            End If
        End Set
    End Property
    Public Property SelectedIndexLanguage() As Integer 'получить или задать язык по его индексу
        Get
            If Not _AllLanguagesNames Is Nothing AndAlso _AllLanguagesNames.Length <> 0 Then 'получить задаём по индексу
                Return _NowLink
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Integer)
            If Not _AllLanguagesNames Is Nothing AndAlso _AllLanguagesNames.Length > 0 Then 'задаем после получения индекса имени
                ' An index outside the found languages throws IndexOutOfRangeException.
                Me.LinkResourceFile = _AllLanguagesNames(Value)
            End If
        End Set
    End Property
#End Region
#Region "get String"
    ''' <summary>
    ''' Returns "" when Search found no files, and "&lt;Not found&gt;" when reading throws.
    ''' </summary>
    Public Function GetString(ByVal NumberLine As Integer) As String 'получить строку по её номеру
        If _AllCountLanguage = -1 Then Return ""
        Try
            SR.DiscardBufferedData()
            SR.BaseStream.Seek(0, IO.SeekOrigin.Begin) 'начинаем чтение сначало
            For i As Integer = 1 To NumberLine - 1 'пропускаем строки до нужной линии
                SR.ReadLine()
            Next
            Return SR.ReadLine() 'читаем строку
        Catch
            Return "<Not found>"
        End Try
    End Function
    Public Function GetString(ByVal Name As String) As String 'получить строку по её имени
        Return GetNamedResource(Name, Nothing, Nothing)
    End Function
    Public Function GetString(ByVal Name As String, ByVal [Namespace] As String) As String 'получить строку по её имени и пространству имён
        Return GetNamedResource(Name, [Namespace], Nothing)
    End Function
    Public Function GetString(ByVal Name As String, ByVal Argument As Object, Optional ByVal [Namespace] As String = Nothing) As String 'получить строку по её имени и подставить один аргумент на место %1
        Return GetNamedResource(Name, [Namespace], New Object() {Argument})
    End Function
    Public Function GetString(ByVal Name As String, ByVal Argument1 As Object, ByVal Argument2 As Object, Optional ByVal [Namespace] As String = Nothing) As String 'получить строку по её имени и подставить два аргуменьа на место %1, %2
        Return GetNamedResource(Name, [Namespace], New Object() {Argument1, Argument2})
    End Function
    Public Function GetString(ByVal Name As String, ByVal Argument1 As Object, ByVal Argument2 As Object, ByVal Argument3 As Object, Optional ByVal [Namespace] As String = Nothing) As String 'получить строку по её имени и подставить три аргумента на место %1, %2, %3
        Return GetNamedResource(Name, [Namespace], New Object() {Argument1, Argument2, Argument3})
    End Function
    Public Function GetString(ByVal Name As String, ByVal Arguments() As Object, Optional ByVal [Namespace] As String = Nothing) As String 'получить строку по её имени и подставить любое количество аргументов на место %i...
        Return GetNamedResource(Name, [Namespace], Arguments)
    End Function
#End Region
#Region "Math"

    Public Property DirPath() As String 'путь к файлу
        Get
            Return _DirPath
        End Get
        Set(ByVal Value As String)
            _DirPath = Value
        End Set
    End Property
    Public Property LinkResourceFile() As String 'задать или получить файл по его имени
        Get
            Return _AllLanguagesNames(_NowLink)
        End Get
        Set(ByVal Value As String)
            ' Matching is exact and case-sensitive. An unknown name leaves the current file open.
            ' Before Search the name array is Nothing and this throws.
            For i As Integer = 0 To _AllLanguagesNames.Length - 1
                If Value = _AllLanguagesNames(i) Then
                    _NowLink = i
                    saveLastValue = Nothing 'the cached value belongs to the file being closed
                    If Not SR Is Nothing Then
                        SR.Close()
                    End If
                    ' Files without a byte order mark are read in the system's default ANSI code
                    ' page.
                    SR = New IO.StreamReader(_AllLinksPaths(_NowLink), System.Text.Encoding.Default, True, 50000)
                    Exit For
                End If
            Next
        End Set
    End Property
    Public Property ExtensionFile() As String 'расширение искомого файла - не обязательно но поможет очистить список языков от ненужных файлов которые подходят по имени
        Get
            Return _ExtensionFile
        End Get
        Set(ByVal Value As String)
            _ExtensionFile = Value
        End Set
    End Property
    Public ReadOnly Property GetCountLanguage() As Integer 'получить количество найденных языков
        Get
            Return Math.Max(_AllCountLanguage, 0)
        End Get
    End Property

#End Region
#Region "Find"
    ''' <summary>
    ''' Returns -1 when no file matches, or the number of files kept otherwise. GetExtension
    ''' includes the dot, so ExtensionFile ".txt" matches but "txt" matches nothing.
    ''' </summary>
    Public Function Search() As Integer 'запуск поиска - обязательно
        Dim fs() As String
        Dim FileNotFound As Byte 'переменная определяет найденный ли файл или нет 0 или 1
        Dim i As Integer
        Dim NoneExtensionFile As Byte 'если расширение не определено то отключаем проверку расширения

        ReDim _AllLanguagesNames(0)
        ReDim _AllLinksPaths(0)
        ' A blank extension, or one shorter than 3 characters after trimming, accepts every file
        ' in the folder.
        If _ExtensionFile Is Nothing OrElse Len(Trim(_ExtensionFile)) < 3 Then NoneExtensionFile = 1 '1 означает что расширение не определено  и возможно проверка не требуется
        fs = IO.Directory.GetFiles(_DirPath)
        For i = 0 To fs.Length - 1
            If NoneExtensionFile = 1 OrElse IO.Path.GetExtension(fs(i)) = _ExtensionFile Then
                ' Both arrays start with one empty slot. They grow only once slot 0 holds a name,
                ' so the first match fills slot 0.
                If Len(_AllLanguagesNames(0)) > 0 Then 'если это не первая итерация то расширяем буфер
                    ReDim Preserve _AllLanguagesNames(_AllLanguagesNames.Length)
                    ReDim Preserve _AllLinksPaths(_AllLinksPaths.Length)
                End If
                _AllLanguagesNames(_AllLanguagesNames.Length - 1) = IO.Path.GetFileNameWithoutExtension(fs(i))
                _AllLinksPaths(_AllLinksPaths.Length - 1) = fs(i)
                FileNotFound = 1

            End If
        Next

        If FileNotFound = 0 Then 'если языка нет то кол-во найденых языков = -1
            _AllCountLanguage = -1
        Else
            _AllCountLanguage = _AllLanguagesNames.Length 'кол-во языков равно длине буффера
            Me.LinkResourceFile = _AllLanguagesNames(0) 'открываем нулевой по счёту язык
        End If
        Return _AllCountLanguage 'возвращаем найденное количество языков

    End Function
#End Region
#Region "Get resource by name"

    Private Function GetNamedResource(ByVal Name As String, Optional ByVal [Namespace] As String = "", Optional ByVal Arguments() As Object = Nothing) As String 'метод для поиска и получения значения по его имени
        If _AllCountLanguage = -1 Then Return "" 'если языка нет то выходим

        Dim ReturnStrings As String
        Dim FileNotFound As Byte


        ' Cache hit: same name as the last call, and either no namespace is given or it equals the
        ' last one. The file is not read again.
        If Not saveLastValue Is Nothing AndAlso saveLastName = Name Then 'если это последнее чтение и имя то же самое  выводим аналогичную строку
            If [Namespace] Is Nothing OrElse saveLastNamespace = [Namespace] Then
                ReturnStrings = saveLastValue
                FileNotFound = 1
                GoTo return1
            End If
        End If
        saveLastName = Name 'сохраняем имя для того чтобы вы не искали его заново если снова попросят его
        saveLastNamespace = [Namespace]


        Try
            ' Nothing reuses the namespace of the previous call. An empty namespace searches the
            ' whole file and returns the first line with that name.
            If [Namespace] Is Nothing Then [Namespace] = _SaveNamespaceString 'если пространство имён не задано извне то берём прошлое значение или ""

            Dim Line As String
            Dim Flag_Namespace As Byte
            If [Namespace] = "" Then Flag_Namespace = 1

            ' Seeking the base stream alone keeps the characters the reader already buffered.
            ' Without the discard, ReadLine would continue from the old position instead of the
            ' top of the file.
            SR.DiscardBufferedData()
            SR.BaseStream.Seek(0, IO.SeekOrigin.Begin) 'всегда ставим указатель в начало файла

            FileNotFound = 0
            Do Until SR.Peek = -1 'читаем пока не будет конца файла

                '========Читаем строку==========
                Line = SR.ReadLine
                '===============================
                If [Namespace] <> "" Then '====Проверяем пространство имён====
                    ' Runs only once the wanted section has been entered. Any later [section]
                    ' header raises an error, which the Catch turns into "<Error>". So a name is
                    ' found only between its own header and the next one.
                    If Flag_Namespace = 1 AndAlso System.Text.RegularExpressions.Regex.Match(Line, "[[]\w+[]]").Success Then Err.Raise(0) 'если пространство имён не задано то оно должно только 1 раз встретится вначале
                    ' Namespace and Name go into these patterns unescaped, so regex metacharacters
                    ' in them act as pattern syntax.
                    If System.Text.RegularExpressions.Regex.Match(Line, "[[]" & [Namespace] & "[]]").Success Then '=проверяем пространство имён=
                        Flag_Namespace = 1
                    End If
                End If
                If Flag_Namespace = 1 AndAlso System.Text.RegularExpressions.Regex.Match(Line, "^" & Name & "[ ]*[=][ ]*").Success Then '======Проверяем имя======
                    '=========================================================
                    ReturnStrings = System.Text.RegularExpressions.Regex.Replace(Line, "^.+?[ ]*[=][ ]*", "") 'вырезаем имя
                    FileNotFound = 1
                    Exit Do
                End If
            Loop
            If FileNotFound = 0 Then ReturnStrings = "<Not found>" 'если строка не найдена

        Catch ex As Exception
            ReturnStrings = "<Error>"
        End Try

return1:
        ' The raw value is cached before argument substitution. Repeated calls with new arguments
        ' therefore start again from the unfilled text.
        saveLastValue = ReturnStrings 'сохраняем найденное значение для того чтобы его не искать каждый раз если спросят то же самое

        ' Arguments and line breaks are applied only to found values. "<Not found>" and "<Error>"
        ' come back unchanged.
        If Not ReturnStrings Is Nothing AndAlso FileNotFound = 1 Then
            If Not Arguments Is Nothing Then 'если в функции заданые аргументы то подставляем их
                Dim ArgumentString As String
                Dim Number As Integer
                For Each i As Object In Arguments
                    ArgumentString = CStr(i)
                    Number += 1
                    If Not ArgumentString Is Nothing Then ReturnStrings = ReturnStrings.Replace("%" & Number, ArgumentString)
                Next
            End If
            ' The two characters " _" in a value become a line break. For example "One _Two" gives
            ' "One", a new line, then "Two".
            If Len(ReturnStrings.Trim) > 0 Then ReturnStrings = System.Text.RegularExpressions.Regex.Replace(ReturnStrings, "\ _", System.Environment.NewLine) 'если возможно заменяем перевод строк
        End If


        ' After a cache hit with no namespace given, this stores Nothing. Later calls then treat
        ' it like an empty namespace and search the whole file.
        _SaveNamespaceString = [Namespace]
        Return ReturnStrings
    End Function

#End Region
#Region "Close"
    ''' <summary>
    ''' Lookups after Close fail inside their Try blocks and return the error text.
    ''' </summary>
    Public Sub Close() 'свободить ресурсы
        If SR Is Nothing Then Exit Sub
        SR.Close()
    End Sub
    Public Property BufferSize() As Integer 'задать размер буффера для чтения ресурса
        Get
            Return _BufferSize
        End Get
        Set(ByVal Value As Integer)
            _BufferSize = Value
            ' Reopens the current language file, so Search must have run before this is set.
            SR = New IO.StreamReader(_AllLinksPaths(_NowLink), System.Text.Encoding.Default, True, _BufferSize)
        End Set
    End Property
#End Region


End Class
End Namespace
