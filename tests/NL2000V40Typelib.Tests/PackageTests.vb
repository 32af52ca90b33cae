Public Class PackageTests
    Implements IDisposable

    ''' <summary>
    ''' A GUID in the root name keeps every test instance on its own files.
    ''' </summary>
    Private ReadOnly myRoot As String = Path.Combine(Path.GetTempPath(), "nl2000_package_tests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mySource As String = Path.Combine(myRoot, "src")
    Private ReadOnly myInstall As String = Path.Combine(myRoot, "install")
    Private ReadOnly mySimulators As New List(Of NL2000_flight_simulator)

    Public Sub New()
        WriteSourceFile("readme.txt", 6)
        WriteSourceFile("tool.exe", 40)
        WriteSourceFile("scenery/a.bgl", 3000)
        WriteSourceFile("scenery/ehal_resample.bgl", 70)
        ' fx_1.bmp is expected to survive uninstall, while its sibling nl2000.fx is removed.
        WriteSourceFile("@fs/effects/fx_1.bmp", 50)
        WriteSourceFile("@fs/effects/nl2000.fx", 60)
        WriteSourceFile("@mydocs/flights/demo.flt", 80)
        For Each name As String In {"sim1", "sim2"}
            mySimulators.Add(New NL2000_flight_simulator(FLIGHT_SIMULATORS.PREPAR3DV4) With {
                .ExePath = Path.Combine(myRoot, name), .SavedFlightPath = Path.Combine(myRoot, name & "docs")})
        Next
        ' The desktop folder may not exist on a test machine; CreateDirectory makes it so the
        ' shortcut can be written, and does nothing if it already exists.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(myRoot, True)
    End Sub

    Private Sub WriteSourceFile(relativeName As String, length As Integer)
        Dim fullName As String = Path.Combine(mySource, relativeName)
        Directory.CreateDirectory(Path.GetDirectoryName(fullName))
        ' A VB array bound is the upper index, so length - 1 gives exactly length bytes.
        Dim bytes(length - 1) As Byte
        ' Seeding Random with the length makes each file's contents the same on every run.
        Call New Random(length).NextBytes(bytes)
        File.WriteAllBytes(fullName, bytes)
    End Sub

    Private Function BuildPackage(fileName As String, Optional maxPackageSize As Long = 100000000, Optional configure As Action(Of NL2000_scenery_package) = Nothing) As String
        Dim package As New NL2000_scenery_package With {.Name = "Test package", .Title = "Test package title",
            .Comment = "a comment", .Source = mySource, .DestDir = "nl2k_v5_EHAM", .Prerequired = "NL2000 v5.01 libraries",
            .MinInstallerVersion = "V4.0.96", .Bmp = New System.Drawing.Bitmap(8, 4)}
        If configure IsNot Nothing Then configure(package)
        Dim packageFile As String = Path.Combine(myRoot, fileName)
        ' True stores the file data; the record tests pass False to write the header only.
        package.savePackage(packageFile, True, maxPackageSize)
        Return packageFile
    End Function

    Private Function ReadPackage(packageFile As String, Optional correctdata As Boolean = False) As NL2000_scenery_package
        Dim package As New NL2000_scenery_package
        package.readPackage(packageFile, correctdata)
        Return package
    End Function

    Private Function FileList(package As NL2000_scenery_package) As List(Of String)
        Dim result As New List(Of String)
        For Each folder As NL2000_folder In package.SourceDirectories
            For Each nl2file As NL2000_file In folder.Files
                ' Entries read like "/scenery/a.bgl:3000": the root folder's Path is empty, so
                ' root files come out as "/readme.txt:6", and backslashes become slashes.
                result.Add(folder.Path.Replace("\", "/") & "/" & nl2file.FileName & ":" & nl2file.FileLength)
            Next
        Next
        Return result
    End Function

    Private Sub AssertSameBytes(sourceName As String, target As String)
        Assert.Equal(File.ReadAllBytes(Path.Combine(mySource, sourceName)), File.ReadAllBytes(target))
    End Sub

    Private Sub AssertInstalled(packageFolder As String)
        AssertSameBytes("readme.txt", Path.Combine(packageFolder, "readme.txt"))
        AssertSameBytes("scenery/a.bgl", Path.Combine(packageFolder, "scenery", "a.bgl"))
    End Sub

    <Fact>
    Public Sub SavedPackageReadsBackWithHeaderSimulatorsAndFiles()
        ' CheckSimulators is on and FSX is marked unsupported; the checks below show both flags
        ' survive the round trip while PREPAR3DV5 stays supported.
        Dim package = ReadPackage(BuildPackage("pkg.nl2", configure:=
            Sub(builder)
                builder.IsUpdatePackage = True
                builder.CheckSimulators = True
                builder(FLIGHT_SIMULATORS.FSX).SimulatorSupported = False
            End Sub))
        Assert.False(package.FailedToRead)
        Assert.Equal({"Test package", "Test package title", "a comment", "nl2k_v5_EHAM", "NL2000 v5.01 libraries", "V4.0.96"},
                     {package.Name, package.Title, package.Comment, package.DestDir, package.Prerequired, package.MinInstallerVersion})
        Assert.True(package.IsUpdatePackage)
        Assert.True(package.CheckSimulators)
        Assert.False(package(FLIGHT_SIMULATORS.FSX).SimulatorSupported)
        Assert.True(package(FLIGHT_SIMULATORS.PREPAR3DV5).SimulatorSupported)
        Assert.Equal(New System.Drawing.Size(8, 4), package.Bmp.Size)
        ' Sorted ordinally because folder order is not checked; "@" (0x40) sorts before lowercase
        ' letters, so the @fs and @mydocs entries come first.
        Assert.Equal({"/@fs/effects/fx_1.bmp:50", "/@fs/effects/nl2000.fx:60", "/@mydocs/flights/demo.flt:80",
                      "/readme.txt:6", "/scenery/a.bgl:3000", "/scenery/ehal_resample.bgl:70", "/tool.exe:40"},
                     FileList(package).OrderBy(Function(f) f, StringComparer.Ordinal))
    End Sub

    <Fact>
    Public Sub PackagePastMaxPackageSizeGoesIntoPartsAndStillInstalls()
        ' A 100-byte limit with a 3000-byte file forces several parts; the second part is named
        ' split_002, beside split.nl2 and without the extension.
        Dim packageFile = BuildPackage("split.nl2", maxPackageSize:=100)
        Assert.True(File.Exists(Path.Combine(myRoot, "split_002")))

        ' AssertInstalled checks a.bgl, which cannot fit in one part, so the install must join the
        ' parts.
        ReadPackage(packageFile).installPackage(packageFile, myInstall, mySimulators, False)
        AssertInstalled(Path.Combine(myInstall, "nl2k_v5_EHAM"))
    End Sub

    <Fact>
    Public Sub HeaderOnlyRecordKeepsInstallPathFileNameAndFiles()
        Dim package = ReadPackage(BuildPackage("pkg.nl2"))
        Dim record As String = Path.Combine(myRoot, "record.nl2")
        package.InstallPath = myInstall
        package.FileName = record
        ' A header-only save; the checks show that InstallPath, FileName and the file list all
        ' survive it.
        package.savePackage(record, False, 100000000)

        Dim readBack = ReadPackage(record)
        Assert.Equal(myInstall, readBack.InstallPath)
        Assert.Equal(record, readBack.FileName)
        Assert.Equal(FileList(package), FileList(readBack))
    End Sub

    <Fact>
    Public Sub CorrectdataAndObsoleteNamesSetSupportedSimulators()
        Dim builtFile = BuildPackage("pkg.nl2")
        ' The copy has the same bytes under a different name, so anything that changes on read
        ' comes from the file name, since the header still says "Test package".
        Dim eham As String = Path.Combine(myRoot, "nl2k_v5.01_eham.nl2")
        File.Copy(builtFile, eham)
        ' With correctdata, this name gives the name "NL2000 v5.0 EHAM", IdenticalPackage "NL2000
        ' v4.06 EHAM", and support for PREPAR3DV4 and PREPAR3DV5 only.
        Dim package = ReadPackage(eham, True)
        Assert.Equal("NL2000 v5.0 EHAM", package.Name)
        Assert.Equal("NL2000 v4.06 EHAM", package.IdenticalPackage)
        For Each simulator As FLIGHT_SIMULATORS In [Enum].GetValues(GetType(FLIGHT_SIMULATORS))
            Dim p3dv4v5 As Boolean = simulator = FLIGHT_SIMULATORS.PREPAR3DV4 Or simulator = FLIGHT_SIMULATORS.PREPAR3DV5
            Assert.Equal(p3dv4v5, package(simulator).SimulatorSupported)
        Next

        ' This file name instead gives FSX support and takes PREPAR3DV4 and PREPAR3DV5 away.
        Dim education As String = Path.Combine(myRoot, "nl2k_v4.03_ehdr.nl2")
        File.Copy(builtFile, education)
        package = ReadPackage(education, True)
        Assert.True(package(FLIGHT_SIMULATORS.FSX).SimulatorSupported)
        Assert.False(package(FLIGHT_SIMULATORS.PREPAR3DV4).SimulatorSupported)
        Assert.False(package(FLIGHT_SIMULATORS.PREPAR3DV5).SimulatorSupported)

        ' The original name matches no correction, so the header name and the all-supported
        ' simulators are kept.
        package = ReadPackage(builtFile, True)
        Assert.Equal("Test package", package.Name)
        Assert.True(package(FLIGHT_SIMULATORS.PREPAR3DV4).SimulatorSupported)
        Assert.True(package(FLIGHT_SIMULATORS.FSX).SimulatorSupported)
    End Sub

    <Fact>
    Public Sub ObsoleteNameWithoutCorrectdataLeavesPrepar3dV4Unsupported()
        ' Even without correctdata, the header name "NL2000 v4.0 3D" leaves PREPAR3DV4 unsupported
        ' while PREPAR3DV5 stays supported.
        Dim package = ReadPackage(BuildPackage("old.nl2", configure:=Sub(builder) builder.Name = "NL2000 v4.0 3D"))
        Assert.False(package(FLIGHT_SIMULATORS.PREPAR3DV4).SimulatorSupported)
        Assert.True(package(FLIGHT_SIMULATORS.PREPAR3DV5).SimulatorSupported)
    End Sub

    <Fact>
    Public Sub FileThatIsNoPackageFailsToRead()
        Dim other As String = Path.Combine(myRoot, "other.nl2")
        File.WriteAllText(other, "this is a plain text file and no package")
        ' A file in a foreign format sets FailedToRead instead of throwing.
        Assert.True(ReadPackage(other).FailedToRead)
    End Sub

    <Fact>
    Public Sub InstallPutsFilesUnderDestDirSimulatorAndSavedFlightFolders()
        Dim packageFile = BuildPackage("pkg.nl2")
        Dim lnk As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "tool.lnk")
        Try
            ' A fresh object is enough, because installPackage reads everything it needs from the
            ' package file.
            Call New NL2000_scenery_package().installPackage(packageFile, myInstall, mySimulators, False)
            AssertInstalled(Path.Combine(myInstall, "nl2k_v5_EHAM"))
            Assert.True(File.Exists(lnk))
            For Each simulator In mySimulators
                AssertSameBytes("@fs/effects/nl2000.fx", Path.Combine(simulator.ExePath, "effects", "nl2000.fx"))
                AssertSameBytes("@mydocs/flights/demo.flt", Path.Combine(simulator.SavedFlightPath, "flights", "demo.flt"))
            Next
            ' The @fs folder itself is not copied under the install folder; its contents go only
            ' to the simulators.
            Assert.False(Directory.Exists(Path.Combine(myInstall, "nl2k_v5_EHAM", "@fs")))
        Finally
            ' The shortcut sits outside myRoot, so Dispose would not remove it.
            File.Delete(lnk)
        End Try
    End Sub

    ''' <summary>
    ''' Installs, saves a header-only record, then uninstalls from a freshly read copy of that
    ''' record. storedFolderPath, when given, replaces a stored folder path before saving, so
    ''' uninstall gets a path chosen by the test.
    ''' </summary>
    Private Function InstallAndRecord(isUpdate As Boolean, Optional storedFolderPath As String = Nothing) As String
        Dim packageFile = BuildPackage("pkg.nl2", configure:=Sub(builder) builder.IsUpdatePackage = isUpdate)
        Dim package As New NL2000_scenery_package
        ' installPackage also fills this object from the package file, which is what lets it be
        ' saved as the record below.
        package.installPackage(packageFile, myInstall, mySimulators, False)
        Dim record As String = Path.Combine(myRoot, "record.nl2")
        package.InstallPath = myInstall
        package.FileName = record
        If storedFolderPath IsNot Nothing Then package.SourceDirectories(1).Path = storedFolderPath
        package.savePackage(record, False, 100000000)
        ' Uninstalling works only from the record as read from disk, and the tests expect the
        ' record file itself to be deleted too.
        ReadPackage(record).uninstallPackage(mySimulators)
        Return record
    End Function

    <Fact>
    Public Sub UninstallDeletesFilesFoldersShortcutAndRecordButKeepsReservedFiles()
        Dim record = InstallAndRecord(False)
        Assert.False(Directory.Exists(Path.Combine(myInstall, "nl2k_v5_EHAM")))
        Assert.False(File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "tool.lnk")))
        Assert.False(File.Exists(record))
        For Each simulator In mySimulators
            Assert.False(File.Exists(Path.Combine(simulator.ExePath, "effects", "nl2000.fx")))
            ' fx_1.bmp is kept after uninstall even though the package installed it.
            Assert.True(File.Exists(Path.Combine(simulator.ExePath, "effects", "fx_1.bmp")))
            Assert.False(File.Exists(Path.Combine(simulator.SavedFlightPath, "flights", "demo.flt")))
        Next
    End Sub

    <Fact>
    Public Sub UninstallRefusesAStoredFolderOutsideTheInstallFolder()
        Dim outside As String = Path.Combine(myRoot, "outside")
        Directory.CreateDirectory(outside)
        File.WriteAllText(Path.Combine(outside, "keep.txt"), "keep")
        ' Joined to install\nl2k_v5_EHAM, the path "\..\..\outside" climbs to myRoot\outside;
        ' uninstall must throw InvalidDataException and leave keep.txt in place.
        Assert.Throws(Of InvalidDataException)(Function() InstallAndRecord(False, "\..\..\outside"))
        Assert.True(File.Exists(Path.Combine(outside, "keep.txt")))
    End Sub

    <Fact>
    Public Sub UninstallOfUpdatePackageKeepsFolders()
        InstallAndRecord(True)
        ' For an update package, uninstall removes the files but keeps the folders.
        Assert.True(Directory.Exists(Path.Combine(myInstall, "nl2k_v5_EHAM", "scenery")))
        Assert.False(File.Exists(Path.Combine(myInstall, "nl2k_v5_EHAM", "scenery", "a.bgl")))
    End Sub

    <Fact>
    Public Sub ExportPutsEveryFileUnderDestDir()
        Dim export As String = Path.Combine(myRoot, "export")
        Dim package As New NL2000_scenery_package
        ' Export copies every file, @fs and @mydocs ones included, under export\DestDir with the
        ' source layout unchanged.
        package.exportPackage(BuildPackage("pkg.nl2"), export)
        Dim exported As String = Path.Combine(export, "nl2k_v5_EHAM")
        AssertInstalled(exported)
        AssertSameBytes("@fs/effects/fx_1.bmp", Path.Combine(exported, "@fs", "effects", "fx_1.bmp"))
        AssertSameBytes("@mydocs/flights/demo.flt", Path.Combine(exported, "@mydocs", "flights", "demo.flt"))
    End Sub

    <Fact>
    Public Sub TotalSizeTextFollowsThresholds()
        Dim previous = Threading.Thread.CurrentThread.CurrentCulture
        ' Invariant culture makes "." the decimal separator in the expected text; the previous
        ' culture is put back in Finally.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Try
            Dim package = ReadPackage(BuildPackage("pkg.nl2"))
            Dim files As New List(Of NL2000_file)
            For Each folder As NL2000_folder In package.SourceDirectories
                files.AddRange(folder.Files.Cast(Of NL2000_file))
            Next
            ' Units switch at decimal thresholds but divide by powers of 1024: 1001 / 1024 = 0.977
            ' gives "0.98 KB", 1000001 / 1048576 = 0.954 gives "0.95 MB", 1000000001 / 1073741824
            ' = 0.931 gives "0.93 GB", and 1000 bytes or less gives an empty string.
            For Each expected In {Tuple.Create(1000L, ""), Tuple.Create(1001L, "0.98 KB"), Tuple.Create(1000000L, "976.56 KB"),
                                  Tuple.Create(1000001L, "0.95 MB"), Tuple.Create(1000000000L, "953.67 MB"), Tuple.Create(1000000001L, "0.93 GB")}
                ' All lengths are zeroed before one is set, so the total that getTotalSize reports
                ' equals expected.Item1.
                For Each nl2file In files
                    nl2file.FileLength = 0
                Next
                files(0).FileLength = expected.Item1
                Assert.Equal(expected.Item2, package.getTotalSize())
            Next
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = previous
        End Try
    End Sub

    <Fact>
    Public Sub DataListsForCallersHoldTheirEntries()
        Dim conflicts As New NL2000_KnownPackageConflicts
        ' The conflict list holds the pair ehsb80 and ehsb in that order.
        Assert.Contains(conflicts.KnownConflicts, Function(c) c.package1 = "ehsb80" And c.package2 = "ehsb")
        Dim resample As New NL2000_resample_bgls
        ' The resample entries are lowercase paths without an extension.
        Assert.True(resample.ResampleBglsSummer.Contains("nl2k_v5_ehal\scenery\ehal_resample"))
        Assert.True(resample.ResampleBglsWinter.Contains("nl2k_v5_eham\scenery\nl_spl_7cm_resample_snow_14"))
        Assert.True(resample.ResampleDirs.Contains("nl2k_v4_resample_gr"))
    End Sub
End Class
