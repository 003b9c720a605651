' Loads TrueType files from one directory into a private font collection and hands out the
' families, their names, or fonts built from them. Search replaces the whole collection each time,
' so lookups and Count show only the last directory read, and until a Search succeeds the
' collection is empty. Families are found by position or by exact name, and font creation swaps a
' style the family lacks for the first style it supports. The path can be given at construction or
' through Path and then used by the parameterless Search.
Namespace HelperClasses
Public Class PrivateFonts
    ''' <summary>
    ''' Replaced by Search rather than cleared; every lookup reads its Families array.
    ''' </summary>
    Private colPF As New System.Drawing.Text.PrivateFontCollection
    Private _Path As String

    Public Sub New()
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
    End Sub

    Public Sub New(ByVal Path As String)
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        _Path = Path
    End Sub

    Public Sub Search()
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Search(_Path)
    End Sub

    Public Sub Search(ByVal Path As String)
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        If IO.Path.IsPathRooted(Path) = False OrElse IO.Directory.Exists(Path) = False Then Exit Sub
        ' Only the directory itself is searched, not its subfolders.
        Dim F() As String = IO.Directory.GetFiles(Path, "*.TTF")

        colPF = New System.Drawing.Text.PrivateFontCollection 'a collection can't drop fonts, so a new one starts empty
        For I As Integer = 0 To F.Length - 1
            ' Files of one family, such as its regular and bold faces, add up to one family, so
            ' Count can be smaller than the number of files.
            colPF.AddFontFile(F(I))
        Next
    End Sub

    ''' <summary>
    ''' An unknown name returns the fallback, which is Nothing unless one is given.
    ''' </summary>
    Public Function GetFontFamilyByName(ByVal Name As String, Optional ByVal ReturnFontFamilyByFailure As System.Drawing.FontFamily = Nothing) As System.Drawing.FontFamily
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Dim I As Integer = GetIndexByFamilyName(Name)
        If I = -1 Then
            Return ReturnFontFamilyByFailure
        Else
            Return colPF.Families(I)
        End If
    End Function

    Public Function GetFontFamilyByIndex(ByVal Index As Integer, Optional ByVal ReturnFontFamilyByFailure As System.Drawing.FontFamily = Nothing) As System.Drawing.FontFamily
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        If Index < 0 OrElse Index > colPF.Families.Length - 1 Then
            Return ReturnFontFamilyByFailure
        Else
            Return colPF.Families(Index)
        End If
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return colPF.Families.Length
        End Get
    End Property

    Public ReadOnly Property GetAllFontsFamilies() As System.Drawing.FontFamily()
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Get
            Return colPF.Families
        End Get
    End Property

    Public ReadOnly Property GetAllNamesFonts() As String()
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Get
            ' With no families the upper bound is -1, which gives an empty array.
            Dim StrSet(colPF.Families.Length - 1) As String
            For I As Integer = 0 To colPF.Families.Length - 1
                StrSet(I) = colPF.Families(I).Name
            Next
            Return StrSet
        End Get
    End Property

    Public Property Path() As String
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Get
            Return _Path
        End Get
        Set(ByVal value As String)
            _Path = value
        End Set
    End Property

    ''' <summary>
    ''' The style first goes through CheckAndCorrectFontFamilyStyle, so a family without the
    ''' requested style still yields a font, where the Font constructor would otherwise throw. Size
    ''' is an Integer, so fractional sizes can't be requested.
    ''' </summary>
    Public Function CreateFontByFamily(ByVal Index As Integer, ByVal Size As Integer, ByVal FontStyle As System.Drawing.FontStyle, ByVal GraphicsUnit As System.Drawing.GraphicsUnit, Optional ByVal ReturnFontByFailure As System.Drawing.Font = Nothing) As System.Drawing.Font
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        If Index < 0 OrElse Index >= colPF.Families.Length Then
            Return ReturnFontByFailure
        Else
            Return New System.Drawing.Font(colPF.Families(Index), Size, CheckAndCorrectFontFamilyStyle(Index, FontStyle), GraphicsUnit)
        End If
    End Function

    ''' <summary>
    ''' An unknown name becomes -1, which fails the range check, so ReturnFontByFailure comes back.
    ''' </summary>
    Public Function CreateFontByFamily(ByVal Name As String, ByVal Size As Integer, ByVal FontStyle As System.Drawing.FontStyle, ByVal GraphicsUnit As System.Drawing.GraphicsUnit, Optional ByVal ReturnFontByFailure As System.Drawing.Font = Nothing) As System.Drawing.Font
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Return CreateFontByFamily(GetIndexByFamilyName(Name), Size, FontStyle, GraphicsUnit, ReturnFontByFailure)
    End Function

    ''' <summary>
    ''' The name must be loaded: an unknown name becomes -1, and the Index overload uses it to index
    ''' Families directly.
    ''' </summary>
    Public Function CheckAndCorrectFontFamilyStyle(ByVal Name As String, ByVal FontFamilyStyle As System.Drawing.FontStyle) As System.Drawing.FontStyle
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Return CheckAndCorrectFontFamilyStyle(GetIndexByFamilyName(Name), FontFamilyStyle)
    End Function

    ''' <summary>
    ''' Index must lie within Families, because it is used without a range check.
    ''' </summary>
    Public Function CheckAndCorrectFontFamilyStyle(ByVal Index As Integer, ByVal FontFamilyStyle As System.Drawing.FontStyle) As System.Drawing.FontStyle
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        If colPF.Families(Index).IsStyleAvailable(FontFamilyStyle) Then Return FontFamilyStyle

        ' Tries style values 0 to 8 in numeric order, so Regular (0) is chosen before Bold (1) and
        ' Italic (2). If none is available, the loop ends and the function returns its default of
        ' 0, which is Regular.
        For I As Integer = 0 To 8
            If colPF.Families(Index).IsStyleAvailable(CType(I, System.Drawing.FontStyle)) Then Return CType(I, System.Drawing.FontStyle)
        Next
    End Function

    ''' <summary>
    ''' Linear search that returns the first family whose Name equals the argument, or -1 if none
    ''' does.
    ''' </summary>
    Private Function GetIndexByFamilyName(ByVal Name As String) As Integer
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        For I As Integer = 0 To colPF.Families.Length - 1
            If colPF.Families(I).Name = Name Then Return I
        Next

        Return -1
    End Function
End Class
End Namespace
