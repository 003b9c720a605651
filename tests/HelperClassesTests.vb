Imports braroTo.HelperClasses
Imports System.Linq

' WinForms under Mono wants one thread at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class HelperClassesTests

    Friend Shared Function NewFolder() As String
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(Dir)
        Return Dir
    End Function

    <Fact>
    Public Sub Resource_ReadsKeysByGroupAndReportsMissingOnes()
        Dim Dir As String = NewFolder()
        IO.File.WriteAllText(IO.Path.Combine(Dir, "English.txt"), "[ONE]" & vbCrLf & "1 = First" & vbCrLf & "2 = Second _line" & vbCrLf & "[TWO]" & vbCrLf & "1 = Other" & vbCrLf & "3 = %2 of %1, a=b" & vbCrLf, New Text.UTF8Encoding(True))
        Dim Res As New Resource()
        Res.ExtensionFile = ".txt"
        Res.DirPath = Dir
        Assert.Equal(1, Res.Search())
        Assert.Equal("English", Res.SelectedNameLanguage)
        Assert.Equal("Other", Res.GetString("1", "TWO"))
        Assert.Equal("First", Res.GetString("1", "ONE"))
        ' Without a group, the last one asked for is searched again.
        Assert.Equal("Second" & Environment.NewLine & "line", Res.GetString("2"))
        Assert.Equal("<Not found>", Res.GetString("9", "TWO"))
        ' Each %n takes its own argument, and a value keeps its own equals signs.
        Assert.Equal("5 of 2, a=b", Res.GetString("3", New Object() {2, 5}, "TWO"))
        ' A line read by number starts at the top although the reader has read ahead.
        Assert.Equal("[TWO]", Res.GetString(4))

        IO.File.WriteAllText(IO.Path.Combine(Dir, "Russian.txt"), "[ONE]" & vbCrLf & "1 = Первый" & vbCrLf, New Text.UTF8Encoding(True))
        Assert.Equal(2, Res.Search())
        Assert.Equal(2, Res.GetCountLanguage)
        Res.SelectedNameLanguage = "English"
        Assert.Equal("First", Res.GetString("1", "ONE"))
        ' The same name asked again after a switch comes from the new language.
        Res.SelectedNameLanguage = "Russian"
        Assert.Equal("Первый", Res.GetString("1", "ONE"))
        Res.Close()
    End Sub

    <Fact>
    Public Sub XMLResource_ValuesSurviveSaveAndReload()
        Dim Dir As String = NewFolder()
        Dim XMLres As New XMLResource(Dir)
        XMLres.Search()
        XMLres.Create("Config", "Root", "Settings", False)
        XMLres.ActiveResourceName = "Config"
        XMLres.MainNode.SetValue("Global", "Count", 42)
        XMLres.MainNode.SetValue("Global", "Flag", True)
        XMLres.MainNode.SetValue("Global", "Name", "some text")
        ' A value set again keeps a Type attribute that still loads.
        XMLres.MainNode.SetValue("Global", "Name", "some text")
        Assert.Equal("Type", XMLres.refNative_MainNode.SelectSingleNode("Global[@Name]").Attributes(1).Name)
        XMLres.MainNode.SetValue("Global", "Ratio", 1.5D)
        XMLres.MainNode.CreateNamespace("Empty")
        Assert.Equal(XMLResourceNode.TypeNameEnum.Namespace, XMLres.MainNode.IsExist(XMLres.refNative_MainNode, "Empty"))
        XMLres.Save()
        ' A blank extension keeps the stored one, when searching and when creating.
        XMLres.Search(Dir, "")
        Assert.Equal(1, XMLres.CountResources)
        XMLres.Create("Other", "Root", "Settings", False, Dir, "")
        Assert.True(IO.File.Exists(IO.Path.Combine(Dir, "Other.xml")))

        Dim Again As New XMLResource(Dir)
        Again.Search()
        Again.ActiveResourceName = "Config"
        Assert.Equal(42, Again.MainNode.GetValue("Global", "Count", 0))
        Assert.Equal(True, Again.MainNode.GetValue("Global", "Flag", False))
        Assert.Equal("some text", Again.MainNode.GetValue("Global", "Name", ""))
        Assert.Equal("none", Again.MainNode.GetValue("Global", "Missing", "none"))
        Assert.Equal(1.5D, Again.MainNode.GetValue("Global", "Ratio", 0D))
        ' A node keeps to its own resource when another one is read.
        Dim First As XMLResourceNode = XMLres.MainNode
        Dim Second As XMLResourceNode = Again.MainNode
        First.SetValue("Global", "Count", 7)
        Assert.Equal(42, Second.GetValue("Global", "Count", 0))
    End Sub

End Class
