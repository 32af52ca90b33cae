''' <summary>
''' Tests FS_AutogenXml_Handler on a small autogen file with regions A, L and X, each holding one
''' house class. The file is loaded, the light-object changes are applied, and the result is saved
''' again. SavedGuids reads the saved file with XDocument, so the assertions check what the handler
''' writes, not its in-memory state. Each test instance gets its own temp folder, created in the
''' constructor and deleted with its contents in Dispose, because xUnit builds a new instance for
''' every Fact.
''' </summary>
Public Class AutogenXmlTests
    Implements IDisposable

    Private Const Light10Guid As String = "118c55014e5811de7e5a2ba153747e3f"
    Private Const Light20Guid As String = "9a992cffe0ea46bfbba8770a2e64bea0"
    Private ReadOnly myFolder As String = Path.Combine(Path.GetTempPath(), "nl2000_autogen_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(myFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(myFolder, True)
    End Sub

    Private Function LoadedHandler(lightInL As Boolean) As FS_AutogenXml_Handler
        Dim xml As String = "<?xml version=""1.0"" encoding=""utf-8""?><AUTOGEN>"
        For Each code In {"A", "L", "X"}
            ' When lightInL is set, region L's class gets Light10Guid; every other class gets
            ' "0000" plus its code, for example "0000X" in region X.
            Dim guid As String = If(code = "L" And lightInL, Light10Guid, "0000" & code)
            xml &= "<REGION><CODE>" & code & "</CODE><CLASS><NAME>house</NAME><GUID>" & guid & "</GUID><WIDTH>2</WIDTH><DEPTH>2</DEPTH>" &
                   "<LIBRARYOBJECT><NAME>h</NAME><GUID>1234</GUID></LIBRARYOBJECT></CLASS></REGION>"
        Next
        File.WriteAllText(Path.Combine(myFolder, "default.xml"), xml & "</AUTOGEN>")
        Dim handler As New FS_AutogenXml_Handler
        handler.LoadXml(Path.Combine(myFolder, "default.xml"))
        Return handler
    End Function

    ' Saves once and gives each region's class GUIDs by region code.
    Private Function SavedGuids(handler As FS_AutogenXml_Handler) As Dictionary(Of String, List(Of String))
        Dim saved As String = Path.Combine(myFolder, "saved.xml")
        handler.SaveXml(saved)
        ' Maps each CODE to its class GUIDs in file order, so tests can check positions; each code
        ' appears once in the test file, so ToDictionary meets no duplicate key.
        Return XDocument.Load(saved).Root.Elements("REGION").ToDictionary(Function(r) r.Element("CODE").Value,
            Function(r) r.Elements("CLASS").Select(Function(c) c.Element("GUID").Value).ToList())
    End Function

    <Fact>
    Public Sub AddLightObjectMdlV405AddsLightsToAAndLAndConvertsLight10()
        Dim handler = LoadedHandler(True)
        Assert.False(handler.HasLightObjectMdlV405())
        handler.AddLightObjectMdlV405()
        Assert.True(handler.HasLightObjectMdlV405())

        Dim saved = SavedGuids(handler)
        ' Region A gains five classes, one of which is Light20Guid; L ends with five classes, with
        ' Light20Guid first and nowhere else.
        Assert.Equal(6, saved("A").Count)
        Assert.Equal(1, saved("A").Where(Function(g) g = Light20Guid).Count())
        Assert.Equal(5, saved("L").Count)
        Assert.Equal(Light20Guid, saved("L")(0))
        Assert.DoesNotContain(Light20Guid, saved("L").Skip(1))
        ' Region X is left exactly as loaded.
        Assert.Equal({"0000X"}, saved("X"))
    End Sub

    <Fact>
    Public Sub ChangeLightObjectMdl1V405ConvertsOnlyInTheGivenRegion()
        Dim handler = LoadedHandler(True)
        ' The result says whether anything was converted: False in A, which holds no Light10Guid;
        ' True the first time in L; False on the repeat, because nothing is left to convert.
        Assert.False(handler.ChangeLightObjectMdl1V405("A"))
        Assert.True(handler.ChangeLightObjectMdl1V405("L"))
        Assert.False(handler.ChangeLightObjectMdl1V405("L"))
        Assert.Equal({Light20Guid}, SavedGuids(handler)("L"))
    End Sub

    <Fact>
    Public Sub AddLightObjectMdlV412AddsTwentyClassesToAAndL()
        Dim handler = LoadedHandler(False)
        Assert.False(handler.HasLightObjectMdlV412())
        handler.AddLightObjectMdlV412()
        Assert.True(handler.HasLightObjectMdlV412())
        Dim saved = SavedGuids(handler)
        ' A's 21 distinct GUIDs are the original "0000A" plus twenty new, all different; L
        ' likewise holds 1 + 20 classes.
        Assert.Equal(21, saved("A").Distinct().Count())
        Assert.Equal(21, saved("L").Count)
        Assert.Single(saved("X"))
    End Sub

    <Fact>
    Public Sub SaveXmlWritesUtf16ThatLoadXmlReadsBack()
        Dim handler = LoadedHandler(False)
        handler.AddLightObjectMdlV405()
        Dim first As String = Path.Combine(myFolder, "first.xml")
        handler.SaveXml(first)
        ' The first two bytes FF FE are the UTF-16 little-endian byte-order mark; the bytes are
        ' widened with CInt to compare against the Integer array.
        Assert.Equal({&HFF, &HFE}, File.ReadAllBytes(first).Take(2).Select(Function(b) CInt(b)))

        Dim reloaded As New FS_AutogenXml_Handler
        reloaded.LoadXml(first)
        Assert.True(reloaded.HasLightObjectMdlV405())
        Assert.Equal(SavedGuids(handler)("A"), SavedGuids(reloaded)("A"))
        Dim second As String = Path.Combine(myFolder, "second.xml")
        reloaded.SaveXml(second)
        ' Saving a reloaded file gives byte-identical output, so a load and save round trip loses
        ' nothing.
        Assert.Equal(File.ReadAllBytes(first), File.ReadAllBytes(second))
    End Sub
End Class
