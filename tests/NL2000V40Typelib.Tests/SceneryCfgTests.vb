''' <summary>
''' Tests FS_SceneryCfg_Handler against small scenery.cfg files written to a per-instance temp file:
''' a [General] section followed by [Area.NNN] blocks built by Block. Each test loads the file
''' through the handler, changes areas with applyNL2000, deleteArea or activateArea, and checks the
''' result with findArea and getActive. Where the point is what was written to disk, the test
''' reloads the file first. Packages carry only Name, Title and DestDir, plus the update and
''' simulator flags that some tests set.
''' </summary>
Public Class SceneryCfgTests
    Implements IDisposable

    Private ReadOnly myCfg As String = Path.Combine(Path.GetTempPath(), "nl2000_scenery_" & Guid.NewGuid().ToString("N") & ".cfg")

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(myCfg)
    End Sub

    ''' <summary>
    ''' Pads the area to three digits, so 4 gives "[Area.004]"; Texture_ID repeats the area number,
    ''' Required is always FALSE, and a blank line ends the block.
    ''' </summary>
    Private Shared Function Block(area As Integer, title As String, local As String, layer As Integer, active As String) As String
        Return "[Area." & area.ToString("D3") & "]" & vbCrLf & "Title=" & title & vbCrLf & "Texture_ID=" & area & vbCrLf &
            "Local=" & local & vbCrLf & "Layer=" & layer & vbCrLf & "Active=" & active & vbCrLf & "Required=FALSE" & vbCrLf & vbCrLf
    End Function

    Private Function CfgHandler(ParamArray blocks As String()) As FS_SceneryCfg_Handler
        File.WriteAllText(myCfg, "[General]" & vbCrLf & "Title=FS World Scenery" & vbCrLf & vbCrLf & String.Concat(blocks))
        Dim result As New FS_SceneryCfg_Handler(FLIGHT_SIMULATORS.PREPAR3DV4, New NL2000_KnownPackages)
        result.Load(myCfg)
        Return result
    End Function

    Private Shared Function Package(title As String, destDir As String) As NL2000_scenery_package
        Return New NL2000_scenery_package With {.Name = title & " name", .Title = title, .DestDir = destDir}
    End Function

    Private Shared Function Packages(ParamArray list As NL2000_scenery_package()) As Collection
        Dim result As New Collection
        For Each p In list
            result.Add(p)
        Next
        Return result
    End Function

    Private Shared Sub AssertArea(handler As FS_SceneryCfg_Handler, title As String, area As Integer, layer As Integer)
        Dim found = handler.findArea(title)
        Assert.NotNull(found)
        Assert.Equal(area, found.Area)
        Assert.Equal(layer, found.Layer)
    End Sub

    <Fact>
    Public Sub LoadAndFindAreaReadBlocks()
        Dim handler = CfgHandler(Block(1, "Default Terrain", "Scenery\World", 1, "TRUE"), Block(4, "Addon", "addon", 7, "FALSE"))
        Dim area = handler.findArea("Addon")
        ' The values are compared as strings: Active "FALSE" is read as Boolean False, and
        ' Texture_ID comes back as the area number 4.
        Assert.Equal({"4", "Addon", "addon", "7", "False", "False", "4"},
                     {area.Area, area.Title, area.Local, area.Layer, area.Active, area.Required, area.Texture_ID}.Select(Function(v) CStr(v)))
        Assert.True(handler.findArea("Default Terrain").Active)
        Assert.Null(handler.findArea("Unknown"))
    End Sub

    <Fact>
    Public Sub ApplyNL2000ReplacesNl2000BlocksWithWritablePackagesInPriorityOrder()
        Dim handler = CfgHandler(Block(1, "Default Terrain", "Scenery\World", 1, "TRUE"), Block(2, "NL2000 v4 old", "old\nl2k_v4_EHAM", 2, "TRUE"),
                              Block(3, "Addon", "addon", 3, "TRUE"))
        Dim unsupported = Package("NL2000 v5.01 EHAL", "nl2k_v5_EHAL")
        unsupported.CheckSimulators = True
        unsupported(FLIGHT_SIMULATORS.PREPAR3DV4).SimulatorSupported = False
        Dim update = Package("NL2000 v5.02 EHAM update", "nl2k_v5_EHAM")
        update.IsUpdatePackage = True
        update.CheckSimulators = True
        ' Of the five packages, only EHAM and the libraries may be written: Unknown is not a known
        ' package, EHAL has PREPAR3DV4 marked unsupported with CheckSimulators on, and the last
        ' EHAM entry is an update package.
        handler.applyNL2000(Packages(Package("NL2000 v5.01 EHAM", "nl2k_v5_EHAM"), Package("Unknown", "somewhere_else"), unsupported,
                                     update, Package("NL2000 v5.01 libraries", "nl2k_v5_libraries")), "/nl2000")

        ' Expected result: the libraries at area 2 ahead of EHAM at 3, Addon renumbered from 3 to
        ' 8, and the old v4 block gone.
        AssertArea(handler, "Default Terrain", 1, 1)
        AssertArea(handler, "NL2000 v5.01 libraries", 2, 2)
        AssertArea(handler, "NL2000 v5.01 EHAM", 3, 3)
        AssertArea(handler, "Addon", 8, 8)
        ' Local joins the install folder and DestDir with a backslash whatever separator the
        ' folder uses, giving "/nl2000\nl2k_v5_EHAM".
        Assert.Equal("/nl2000\nl2k_v5_EHAM", handler.findArea("NL2000 v5.01 EHAM").Local)
        For Each absent In {"NL2000 v4 old", "Unknown", "NL2000 v5.01 EHAL", "NL2000 v5.02 EHAM update"}
            Assert.Null(handler.findArea(absent))
        Next
    End Sub

    <Fact>
    Public Sub ApplyNL2000WritesBeforeFtxOrElseAtTheEnd()
        Dim handler = CfgHandler(Block(1, "Default Terrain", "Scenery\World", 1, "TRUE"), Block(2, "FTX_NA_blue", "ftx", 2, "TRUE"),
                              Block(3, "NL2000 v4 old", "old", 3, "TRUE"))
        handler.applyNL2000(Packages(Package("NL2000 v5.01 EHAM", "nl2k_v5_EHAM")), "/nl2000")
        ' With an FTX_ block present, the package takes that block's place at area 2 and
        ' FTX_NA_blue moves to 3.
        AssertArea(handler, "NL2000 v5.01 EHAM", 2, 2)
        AssertArea(handler, "FTX_NA_blue", 3, 3)

        handler = CfgHandler(Block(1, "Default Terrain", "Scenery\World", 1, "TRUE"), Block(5, "Addon", "addon", 9, "TRUE"))
        handler.applyNL2000(Packages(Package("NL2000 v5.01 EHAM", "nl2k_v5_EHAM")), "/nl2000")
        AssertArea(handler, "Addon", 5, 9)
        ' With no such block, the package goes after the last one: area 5 + 1 = 6 and layer 9 + 1
        ' = 10.
        AssertArea(handler, "NL2000 v5.01 EHAM", 6, 10)
    End Sub

    <Fact>
    Public Sub KnownPackagesAndObsoleteNames()
        Dim known As New NL2000_KnownPackages
        ' The priority comes from the package file name: EHAM ranks 1, EHSB80 ranks one after
        ' ehsb, and an unknown name gives -1.
        Assert.Equal(1, known.getPriority("nl2k_v5_EHAM.nl2"))
        Assert.Equal(known.getPriority("ehsb") + 1, known.getPriority("nl2k_v5_EHSB80.nl2"))
        Assert.Equal(-1, known.getPriority("nl2k_v5_somewhere.nl2"))
        ' The title is matched with case: "Traffic" is obsolete, "traffic" is not.
        Assert.True(NL2000_ObsoletePackages.IsObsolete("NL2000 v4.0 Traffic", Nothing))
        Assert.False(NL2000_ObsoletePackages.IsObsolete("NL2000 v4.0 traffic", Nothing))
    End Sub

    <Fact>
    Public Sub DeleteAreaRemovesOnlyThatBlock()
        Dim handler = CfgHandler(Block(1, "Default Terrain", "Scenery\World", 1, "TRUE"), Block(2, "Addon", "addon", 2, "TRUE"),
                              Block(3, "Other", "other", 3, "TRUE"))
        Dim before As Byte() = File.ReadAllBytes(myCfg)
        handler.deleteArea("Unknown")
        ' Deleting a title that is not in the file leaves it byte-identical.
        Assert.Equal(before, File.ReadAllBytes(myCfg))

        handler.deleteArea("Addon")
        handler.Load(myCfg)
        Assert.Null(handler.findArea("Addon"))
        ' The remaining blocks keep their area numbers; nothing is renumbered after a delete.
        AssertArea(handler, "Other", 3, 3)
        AssertArea(handler, "Default Terrain", 1, 1)
    End Sub

    <Fact>
    Public Sub ActivateAreaChangesOnlyThePackagesBlock()
        Dim handler = CfgHandler(Block(1, "NL2000 v5.01 EHAM", "old\nl2k_v5_EHAM", 1, "TRUE"), Block(2, "Addon", "addon", 2, "TRUE"))
        Dim eham = Package("NL2000 v5.01 EHAM", "nl2k_v5_EHAM")
        ' Deactivating also rewrites Local to the new folder and DestDir, and only in that
        ' package's block.
        handler.activateArea(eham, False, "/new")
        Assert.False(handler.getActive(eham.Name, eham.Title))
        Assert.True(handler.getActive("Addon", "Addon"))
        ' getActive returns Nothing when no block matches the title.
        Assert.Null(handler.getActive("Unknown", "Unknown"))
        handler.Load(myCfg)
        Assert.Equal("/new\nl2k_v5_EHAM", handler.findArea("NL2000 v5.01 EHAM").Local)
        Assert.Equal("addon", handler.findArea("Addon").Local)

        handler.activateArea(eham, True, "/new")
        Assert.True(handler.getActive(eham.Name, eham.Title))
    End Sub
End Class
