Imports Microsoft.DirectX
Imports Microsoft.DirectX.DirectSound
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Strings
Imports System.IO


Namespace HelperClasses
''' <summary>
''' Loads every WAV file in a rooted folder into its own secondary buffer, plus _LayersCount
''' duplicate buffers per file. These duplicates let one sound overlap itself.
''' </summary>
Public Class DXSound
    'Поле директории с WAV-файлами.
    Private _Path As String
    ''' <summary>
    ''' SB(i), Names(i) and row i of SBLayers all refer to the same file, in the order
    ''' Directory.GetFiles returned them.
    ''' </summary>
    Private SB() As SecondaryBuffer
    'Двумерный массив - слои-дубляжи звуков.
    Private SBLayers(,) As SecondaryBuffer
    Private desc As BufferDescription
    Private Device As Device
    'Массив имён звуков.(и индексов).
    Private Names() As String
    ''' <summary>
    ''' Переменная - общая громкость для всех WAV-файлов.
    ''' </summary>
    ''' <remarks>Может быть в пределах 1 - 100. 1 и так больше-меньше не слышно, если меньше.</remarks>
    Private _GlobalVolume As Integer
    ''' <summary>
    ''' Количество найденных и загруженных буферов.
    ''' </summary>
    Private BuffersCount As Integer
    ''' <summary>
    ''' Размер обрабатываемого буфера.
    ''' </summary>
    Private _BufferBytes As Integer
    ''' <summary>
    ''' Количество слоёв.
    ''' </summary>
    Private _LayersCount As Integer
    ''' <summary>
    ''' Переключатель, мгновенно отключает и включает воспроизведение звуков.
    ''' </summary>
    Private _Enabled As Boolean
    ''' <summary>
    ''' Переключатель, разрешает или запрещает использовать для одновременного воспроизведения несколько слоёв.
    ''' </summary>
    Private _LayersEnabled As Boolean
    ''' <summary>
    ''' При воспроизведении бросать указатель в начало.
    ''' </summary>
    Private _AtPlayToThrowPointerToBeginning As Boolean
    ''' <summary>
    ''' Buffers for Play(path, effects). ReDim takes an upper bound, so the array has _LayersCount +
    ''' 1 slots, but the loops only use 0 to _LayersCount - 1.
    ''' </summary>
    Private tempSecBuf() As SecondaryBuffer
    ''' <summary>
    ''' Временное значение для собственных целей.
    ''' </summary>
    Private tempInt As Integer
    ''' <summary>
    ''' Volume from 0 to 100 for the tempSecBuf buffers, converted with the same formula as the
    ''' global volume.
    ''' </summary>
    Private SecBufVolume As Integer

    ''' <param name="Control">Как правило форма, на которой пишется программа.</param>
    Public Sub New(ByVal Control As System.Windows.Forms.Control)
        NewNow(Control, False, "")
    End Sub
    ''' <param name="Control">Как правило форма, на которой пишется программа.</param>
    Public Sub New(ByVal Control As System.Windows.Forms.Control, ByVal Path As String)
        NewNow(Control, False, Path)
    End Sub
    ''' <param name="Control">Как правило форма, на которой пишется программа.</param>
    ''' <param name="GlobalFocus">Переменная разрешения получения фокуса при нахождении окна ВНЕ. Если не включить - звук проигрываться не будет!</param>
    Public Sub New(ByVal Control As System.Windows.Forms.Control, ByVal GlobalFocus As Boolean)
        NewNow(Control, GlobalFocus, "")
    End Sub
    ''' <param name="Control">Как правило форма, на которой пишется программа.</param>
    ''' <param name="GlobalFocus">Переменная разрешения получения фокуса при нахождении окна ВНЕ. Если не включить - звук проигрываться не будет!</param>
    Public Sub New(ByVal Control As System.Windows.Forms.Control, ByVal GlobalFocus As Boolean, ByVal Path As String)
        NewNow(Control, GlobalFocus, Path)
    End Sub
    ''' <summary>
    ''' Flags stored on desc apply to every buffer created later, so GlobalFocus must be set here,
    ''' before any Search.
    ''' </summary>
    Private Sub NewNow(ByVal Control As System.Windows.Forms.Control, ByVal GlobalFocus As Boolean, ByVal Path As String)
        Device = New Device
        Device.SetCooperativeLevel(Control, CooperativeLevel.Priority)
        desc = New BufferDescription
        'Разрешить получение фокуса при нахождении окна ВНЕ.
        desc.GlobalFocus = GlobalFocus
        _Path = Path
        'Три слоя, чтобы звук не обрезался.
        _LayersCount = 3
        ReDim tempSecBuf(_LayersCount)
    End Sub
    Public Sub Search()
        SearchNow(False)
    End Sub
    Public Sub Search(ByVal ControlEffects As Boolean)
        SearchNow(ControlEffects)
    End Sub
    Public Sub Search(ByVal Path As String)
        _Path = Path
        SearchNow(False)
    End Sub
    Public Sub Search(ByVal ControlEffects As Boolean, ByVal Path As String)
        _Path = Path
        SearchNow(ControlEffects)
    End Sub
    ''' <summary>
    ''' Returns without loading anything when the path is Nothing, empty or relative. A successful
    ''' call replaces all earlier arrays.
    ''' </summary>
    Private Sub SearchNow(ByVal ControlEffects As Boolean)
        If Not _Path Is Nothing Then
            If _Path = "" Then
                Exit Sub
            ElseIf IO.Path.IsPathRooted(_Path) = False Then
                Exit Sub
            End If
            ' desc is read by each SecondaryBuffer constructor, so these flags must be set before
            ' the loading loop.
            desc.BufferBytes = _BufferBytes
            desc.ControlEffects = ControlEffects
            'Контроль громкости должен всегда быть активным.
            desc.ControlVolume = True
            Dim SearchWav() As String
            SearchWav = Directory.GetFiles(_Path, "*.wav")
            'Для фильтрации ошибок.
            BuffersCount = SearchWav.Length
            If BuffersCount = 0 Then Exit Sub
            ReDim SB(BuffersCount - 1)
            ReDim Names(BuffersCount - 1)
            ReDim SBLayers(BuffersCount - 1, _LayersCount - 1)
            For tempInt = 0 To BuffersCount - 1
                Try
                    'Загрузка буфера.
                    SB(tempInt) = New SecondaryBuffer(SearchWav(tempInt), desc, Device)
                Catch ex As BufferTooSmallException
                    ' A buffer too small for effects is reloaded without them. The flag stays
                    ' False for this file's layers, so the layers match the main buffer.
                    desc.ControlEffects = False
                    ' This retry is not guarded, so a second failure propagates out of Search.
                    SB(tempInt) = New SecondaryBuffer(SearchWav(tempInt), desc, Device)
                End Try
                'Запишем название файла без расширения в массив.
                Names(tempInt) = IO.Path.GetFileNameWithoutExtension(SearchWav(tempInt))
                'Грузим слои.
                For LayerIndex As Integer = 0 To _LayersCount - 1
                    ' Layers use the same desc as the main buffer, so they have effects exactly
                    ' when the main buffer does; SetEqualiser relies on that.
                    SBLayers(tempInt, LayerIndex) = New SecondaryBuffer(SearchWav(tempInt), desc, Device)
                Next
                ' Restores the requested flag so the next file tries effects again.
                desc.ControlEffects = ControlEffects

            Next
        End If
    End Sub

    ''' <summary>
    ''' Поле директории с WAV-файлами.
    ''' </summary>
    Public Property Path() As String
        Set(ByVal value As String)
            ' Relative paths and Nothing are ignored silently and the old path is kept.
            If IO.Path.IsPathRooted(value) Then _Path = value
        End Set
        Get
            Return _Path
        End Get
    End Property

    ''' <summary>
    ''' Объявление свойства.
    ''' </summary>
    ''' <remarks>Может быть в пределах 1 - 100, всё что ниже просто не будет слышно.</remarks>
    Public Property GlobalVolume() As Integer
        Set(ByVal value As Integer)
            ' Stored before the count check because PlayNow reads _GlobalVolume on every play,
            ' even for sounds loaded later.
            _GlobalVolume = value
            If BuffersCount = 0 Then Exit Property
            For tempInt = 0 To BuffersCount - 1
                ' DirectSound volume is in hundredths of a decibel with a maximum of 0. 100 gives
                ' 0, 60 gives -2000, 1 gives -4950. Values above 100 leave that range.
                SB(tempInt).Volume = (-100 + value) * 50
            Next
            ' Reached only when files are loaded; with none, the volume of the tempSecBuf buffers
            ' stays unchanged.
            SecBufVolume = value
            For tempInt = 0 To _LayersCount - 1
                ' Empty slots are skipped; new buffers take SecBufVolume when they are played.
                If Not tempSecBuf(tempInt) Is Nothing Then tempSecBuf(tempInt).Volume = (-100 + value) * 50
            Next
        End Set
        Get
            Return _GlobalVolume
        End Get
    End Property

    '(Пояснение: как организованы слои звука: Когда вызывается проигрывание звука, то скрипт сначала пытается проиграть
    'сам звук, а уже если он занят (проигрывается!) то проигрываются его слои-дубликаты.)

    ''' <summary>
    ''' Проигрывание звука по индексу. (Номер файла сквозной нумерации набора в директории.)
    ''' </summary>
    ''' <remarks>(Пояснение: как организованы слои звука). </remarks>
    Public Overloads Sub Play(ByVal Index As Integer)
        ' 100 means no offset from the global volume.
        PlayNow(Index, 100)
    End Sub
    ''' <summary>
    ''' Проигрывание звука по названию. (Название файла звука в нижнем регистре.)
    ''' </summary>
    ''' <remarks>(Пояснение: как организованы слои звука). </remarks>
    Public Overloads Sub Play(ByVal Name As String)
        Dim Index As Integer = GetIndexByName(Name)
        If Index = -1 Then Exit Sub
        PlayNow(Index, 100)
    End Sub
    ''' <summary>
    ''' Проигрывание звука по индексу. (Номер файла сквозной нумерации набора в директории.) Громкость звука будет смещена в процентах.
    ''' </summary>
    ''' <remarks>(Пояснение: как организованы слои звука). </remarks>
    Public Overloads Sub Play(ByVal Index As Integer, ByVal VolumeOffset As Integer)
        PlayNow(Index, VolumeOffset)
    End Sub
    ''' <summary>
    ''' Проигрывание звука по названию. (Название файла звука в нижнем регистре.) Громкость звука будет смещена в процентах.
    ''' </summary>
    ''' <remarks>(Пояснение: как организованы слои звука). </remarks>
    Public Overloads Sub Play(ByVal Name As String, ByVal VolumeOffset As Integer)
        Dim Index As Integer = GetIndexByName(Name)
        If Index = -1 Then Exit Sub
        PlayNow(Index, VolumeOffset)
    End Sub

    ''' <summary>
    ''' Проигрывание звука по полному пути до файла.
    ''' </summary>
    Public Overloads Function Play(ByVal PathToSoundFile As String, ByVal ControlEffects As Boolean) As Boolean
        ' Returns False only for a bad or missing path. Otherwise it returns True, even if no
        ' buffer was started.
        If PathToSoundFile Is Nothing Then Return False
        If PathToSoundFile = "" Then Return False
        If IO.Path.IsPathRooted(PathToSoundFile) = False Then Return False
        If File.Exists(PathToSoundFile) = False Then Return False
        desc.BufferBytes = _BufferBytes
        desc.ControlEffects = ControlEffects
        'Контроль громкости должен всегда быть активным.
        desc.ControlVolume = True
        ' The slots keep their buffers, so a sound still playing can be stopped; a free slot
        ' loads the file again.
        ReDim Preserve tempSecBuf(_LayersCount)
        For tempInt = 0 To _LayersCount - 1

            'Если не один буфер не проигрывается.
            If tempSecBuf(tempInt) Is Nothing OrElse tempSecBuf(tempInt).Status.Playing = False Then
                Try
                    tempSecBuf(tempInt) = New SecondaryBuffer(PathToSoundFile, desc, Device)
                Catch ex As BufferTooSmallException
                    ' Same fallback as in SearchNow: load the file without effects when the buffer
                    ' is too small for them.
                    desc.ControlEffects = False
                    tempSecBuf(tempInt) = New SecondaryBuffer(PathToSoundFile, desc, Device)
                End Try
            End If
            'Всегда устанавливать указатель в начало.
            If _AtPlayToThrowPointerToBeginning Then tempSecBuf(tempInt).SetCurrentPosition(0)
            Dim CurrentPosition As Integer
            Dim br As Integer = 0
            tempSecBuf(tempInt).GetCurrentPosition(CurrentPosition, br)
            ' Only a buffer whose play cursor is at 0 is started. Volume is set just before Play
            ' so the latest Volume() value applies.
            If CurrentPosition = 0 Then
                tempSecBuf(tempInt).Volume = (-100 + SecBufVolume) * 50
                tempSecBuf(tempInt).Play(0, BufferPlayFlags.Default)
                ' One slot plays the file; the others stay free for the next calls.
                Exit For
            End If
            ' Restores the requested effects flag for the next slot.
            desc.ControlEffects = ControlEffects

        Next
        Return True
    End Function
    ''' <summary>
    ''' Index is not range-checked; an index outside 0 to BuffersCount - 1 throws.
    ''' </summary>
    Private Sub PlayNow(ByVal Index As Integer, Optional ByVal VolumeOffset As Integer = 100)
        ' _Enabled starts False, so nothing plays until Enabled is set to True.
        If _Enabled = False Then Exit Sub
        ' * binds tighter than \, so the product is divided once. Example: global 80, offset 50
        ' gives 80*50\100 = 40, then (40-100)*50 = -3000.
        Dim TempVolume As Integer = (-100 + _GlobalVolume * VolumeOffset \ 100) * 50
        SB(Index).Volume = TempVolume
        ' Layers get the same volume so a duplicate sounds like the original.
        LayersVolume(Index, TempVolume)
        ' Resetting to 0 makes the main buffer look free, so the layer search below is skipped and
        ' the main buffer restarts.
        If _AtPlayToThrowPointerToBeginning Then SB(Index).SetCurrentPosition(0)
        If _LayersEnabled Then
            Dim CurrentPosition As Integer
            Dim br As Integer = 0
            SB(Index).GetCurrentPosition(CurrentPosition, br)
            ' A non-zero cursor means the main buffer is in use, so the first layer still at
            ' position 0 takes the sound.
            If CurrentPosition <> 0 Then
                For tempInt = 0 To _LayersCount - 1
                    br = 0
                    SBLayers(Index, tempInt).GetCurrentPosition(CurrentPosition, br)
                    If CurrentPosition = 0 Then
                        SBLayers(Index, tempInt).Play(0, BufferPlayFlags.Default)
                        ' Leave here so the main buffer is not restarted as well.
                        Exit Sub
                    End If
                Next
            End If

        End If
        ' Reached when layers are off, the main buffer is at 0, or no layer is free.
        SB(Index).Play(0, BufferPlayFlags.Default)
    End Sub
    Private Sub LayersVolume(ByVal ParentIndex As Integer, ByVal Volume As Integer)
        For i = 0 To _LayersCount - 1

            SBLayers(ParentIndex, i).Volume = Volume
        Next
    End Sub
    ''' <summary>
    ''' Exact, case-sensitive match against the file name without extension. Returns the first
    ''' match, or -1.
    ''' </summary>
    Private Function GetIndexByName(ByVal Name As String) As Integer
        For i = 0 To BuffersCount - 1
            If Names(i) = Name Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Установка громкости звука по индексу. (Номер файла сквозной нумерации набора в директории.)
    ''' </summary>
    ''' <remarks>Устанавливает громкость сразу всем слоям звука, как прошлых, так и будущих.</remarks>
    Public Overloads Sub Volume(ByVal Index As Integer, ByVal Volume As Integer)
        VolumeSet(Index, Volume)
    End Sub
    ''' <summary>
    ''' Установка громкости звука по названию. (Название файла звука в нижнем регистре.)
    ''' </summary>
    ''' <remarks>Устанавливает громкость сразу всем слоям звука, как прошлых, так и будущих.</remarks>
    Public Overloads Sub Volume(ByVal Name As String, ByVal Volume As Integer)
        Dim Index As Integer = GetIndexByName(Name)
        If Index = -1 Then Exit Sub
        VolumeSet(Index, Volume)
    End Sub
    ''' <summary>
    ''' Affects only the buffers of Play(path, effects); the value is kept for buffers created
    ''' later.
    ''' </summary>
    Public Overloads Sub Volume(ByVal Volume As Integer)
        SecBufVolume = Volume
        For tempInt = 0 To _LayersCount - 1
            If Not tempSecBuf(tempInt) Is Nothing Then
                tempSecBuf(tempInt).Volume = (-100 + Volume) * 50
            End If
        Next
    End Sub
    ''' <summary>
    ''' Lasts only until the next Play of this index, because PlayNow recomputes the volume from
    ''' GlobalVolume.
    ''' </summary>
    Private Sub VolumeSet(ByVal Index As Integer, ByVal Volume As Integer)
        SB(Index).Volume = (-100 + Volume) * 50
        LayersVolume(Index, (-100 + Volume) * 50)
    End Sub

    ''' <summary>
    ''' Остановка звука по индексу. (Номер файла сквозной нумерации набора в директории.) Обрывает все проигрываемые слои.
    ''' </summary>
    Public Overloads Sub [Stop](ByVal Index As Integer)
        SB(Index).Stop()
        AllLayersStopNow(Index)
    End Sub
    ''' <summary>
    ''' Остановка звука по названию. (Название файла звука в нижнем регистре.) Обрывает все проигрываемые слои.
    ''' </summary>
    Public Overloads Sub [Stop](ByVal Name As String)
        Dim Index As Integer = GetIndexByName(Name)
        If Index = -1 Then Exit Sub
        SB(Index).Stop()
        AllLayersStopNow(Index)
    End Sub
    Public Overloads Sub [Stop]()
        For tempInt = 0 To _LayersCount - 1
            If Not tempSecBuf(tempInt) Is Nothing Then
                tempSecBuf(tempInt).Stop()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Обнаруженные имена WAV-файлов.
    ''' </summary>
    Public ReadOnly Property AllFoundFilesNames() As String()
        Get
            ' With BuffersCount 0 the bound is -1, which gives an empty array. A copy is returned
            ' so callers cannot change Names.
            Dim Files(BuffersCount - 1) As String
            For i = 0 To BuffersCount - 1
                Files(i) = Names(i)
            Next
            Return Files
        End Get
    End Property

    ''' <summary>
    ''' Остановка всех проигрываемых звуков.
    ''' </summary>
    ''' <remarks>Естественно, плюсом обрывает все потоки проигрываемых слоёв звуков.</remarks>
    Public Sub AllStop()
        ' Layers are stopped too, even when their main buffer has finished.
        For i = 0 To BuffersCount - 1
            If SB(i).Status.Playing Then
                SB(i).Stop()
            End If
            AllLayersStopNow(i)
        Next
    End Sub
    Public Overloads Sub AllLayersStop(ByVal Index As Integer)
        AllLayersStopNow(Index)
    End Sub
    Public Overloads Sub AllLayersStop(ByVal Name As String)
        Dim Index As Integer = GetIndexByName(Name)
        If Index = -1 Then Exit Sub
        AllLayersStopNow(Index)
    End Sub
    Private Sub AllLayersStopNow(ByVal Index As Integer)
        For i = 0 To _LayersCount - 1
            If SBLayers(Index, i).Status.Playing Then
                SBLayers(Index, i).Stop()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Переключатель, мгновенно отключает и включает воспроизведение звуков.
    ''' </summary>
    Public Property Enabled() As Boolean
        Set(ByVal value As Boolean)
            _Enabled = value
            ' Disabling stops the loaded sounds; enabling again does not resume them.
            If value = False Then AllStop()
        End Set
        Get
            Return _Enabled
        End Get
    End Property

    ''' <summary>
    ''' При воспроизведении бросать указатель в начало.
    ''' </summary>
    Public Property AtPlayToThrowPointerToBeginning() As Boolean
        Set(ByVal value As Boolean)
            _AtPlayToThrowPointerToBeginning = value
        End Set
        Get
            Return _AtPlayToThrowPointerToBeginning
        End Get
    End Property

    ''' <summary>
    ''' Переключатель, разрешает или запрещает использовать для одновременного воспроизведения несколько слоёв.
    ''' </summary>
    Public Property LayersEnabled() As Boolean
        Set(ByVal value As Boolean)
            _LayersEnabled = value
        End Set
        Get
            Return _LayersEnabled
        End Get
    End Property

    ''' <summary>
    ''' Размер обрабатываемого буфера.
    ''' </summary>
    ''' <remarks>0 если нужно при загрузки звука установить максимальный размер, который сам звук об этом узнает и загрузится полностью.</remarks>
    Public Property BufferBytes() As Integer
        Set(ByVal value As Integer)
            ' Takes effect at the next Search or Play(path, effects).
            _BufferBytes = value
        End Set
        Get
            Return _BufferBytes
        End Get
    End Property

    ''' <summary>
    ''' Ссылка на буфер звука в наборе по индексу.
    ''' </summary>
    Default Public Property refSB(ByVal Index As Integer) As SecondaryBuffer
        Get
            Return SB(Index)
        End Get
        Set(ByVal value As SecondaryBuffer)
            SB(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Ссылка на слой дубляж буфера в наборе по индексу.
    ''' </summary>
    Public Property refSBLayers(ByVal ParentIndex As Integer, ByVal LayerIndex As Integer) As SecondaryBuffer
        Get
            Return SBLayers(ParentIndex, LayerIndex)
        End Get
        Set(ByVal value As SecondaryBuffer)
            SBLayers(ParentIndex, LayerIndex) = value
        End Set
    End Property

    ''' <summary>
    ''' LayersIndex may range from 0 to _LayersCount, matching the extra slot from ReDim.
    ''' </summary>
    Public Property refSecBuf(ByVal LayersIndex As Integer) As SecondaryBuffer
        Get
            Return tempSecBuf(LayersIndex)
        End Get
        Set(ByVal value As SecondaryBuffer)
            tempSecBuf(LayersIndex) = value
        End Set
    End Property

    ''' <summary>
    ''' Количество слоёв.
    ''' </summary>
    Public Property LayersCount() As Integer
        Set(ByVal value As Integer)
            _LayersCount = value
            ' Only tempSecBuf is resized here; SBLayers keeps its old size until the next Search,
            ' so change this before searching.
            ReDim tempSecBuf(_LayersCount)
        End Set
        Get
            Return _LayersCount
        End Get
    End Property

    Public Overloads Sub Equaliser(ByVal Index As Integer, ByVal BandWidth As Single, ByVal Center As Single, ByVal Gain As Single)
        SetEqualiser(Index, BandWidth, Center, Gain)
    End Sub
    Public Overloads Sub Equaliser(ByVal Name As String, ByVal BandWidth As Single, ByVal Center As Single, ByVal Gain As Single)
        Dim Index As Integer = GetIndexByName(Name)
        If Index = -1 Then Exit Sub
        SetEqualiser(Index, BandWidth, Center, Gain)
    End Sub
    ''' <summary>
    ''' Does nothing when the main buffer has no effects control. Any earlier effect chain is
    ''' replaced by one parametric equaliser.
    ''' </summary>
    Private Sub SetEqualiser(ByVal Index As Integer, ByVal BandWidth As Single, ByVal Center As Single, ByVal Gain As Single)
        If BuffersCount = 0 Then Exit Sub
        If SB(Index).Caps.ControlEffects = False Then Exit Sub
        ' One entry: the chain holds only the standard parametric equaliser.
        Dim descriptions() As EffectDescription = New EffectDescription(0) {}
        Dim PED As EffectsParamEq
        descriptions(0).GuidEffectClass = DSoundHelper.StandardParamEqGuid
        'Если не остановить - ерунда выходит.
        If SB(Index).Status.Playing Then SB(Index).Stop()
        SB(Index).SetEffects(descriptions)
        Dim fx As ParamEqEffect = SB(Index).GetEffects(0)
        ' Values are clamped to the equaliser limits instead of being rejected.
        If BandWidth < ParamEqEffect.BandwidthMin Then _
            BandWidth = ParamEqEffect.BandwidthMin
        If BandWidth > ParamEqEffect.BandwidthMax Then _
            BandWidth = ParamEqEffect.BandwidthMax

        If Center < ParamEqEffect.CenterMin Then _
            Center = ParamEqEffect.CenterMin
        If Center > ParamEqEffect.CenterMax Then _
            Center = ParamEqEffect.CenterMax

        If Gain < ParamEqEffect.GainMin Then _
            Gain = ParamEqEffect.GainMin
        If Gain > ParamEqEffect.GainMax Then _
            Gain = ParamEqEffect.GainMax
        PED.Bandwidth = BandWidth
        PED.Center = Center
        PED.Gain = Gain
        fx.AllParameters = PED
        ' Layers get identical parameters so every copy sounds the same.
        For tempInt = 0 To _LayersCount - 1
            If SBLayers(Index, tempInt).Status.Playing Then SBLayers(Index, tempInt).Stop()
            SBLayers(Index, tempInt).SetEffects(descriptions)
            Dim fx_layer As ParamEqEffect = SBLayers(Index, tempInt).GetEffects(0)
            fx_layer.AllParameters = PED
        Next
    End Sub
End Class

End Namespace
