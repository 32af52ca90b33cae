' Plays the caller of the library: builds a package from a folder, reads it back, installs it and
' writes it into a scenery.cfg.
' Usage: NL2000Example.exe <source folder> <package.nl2> <install folder> <scenery.cfg>
Module Program
    Sub Main(args As String())
        ' Exactly four arguments are required; any other count prints the usage line and ends with
        ' exit code 1 before any file is touched.
        If args.Length <> 4 Then
            Console.WriteLine("Usage: NL2000Example.exe <source folder> <package.nl2> <install folder> <scenery.cfg>")
            Environment.Exit(1)
        End If
        ' The first three paths are resolved against the current directory, so the package stores
        ' and installs from fixed absolute locations.
        Dim source As String = System.IO.Path.GetFullPath(args(0))
        Dim packageFile As String = System.IO.Path.GetFullPath(args(1))
        Dim installDir As String = System.IO.Path.GetFullPath(args(2))

        Dim builder As New NL2000_scenery_package With {.Name = "NL2000 v5.0 EHAM", .Title = "NL2000 v5.01 EHAM",
            .Comment = "Example package", .Source = source, .DestDir = "nl2k_v5_EHAM", .Prerequired = "",
            .MinInstallerVersion = "V4.0.96", .Bmp = New System.Drawing.Bitmap(16, 16)}
        ' True writes the file contents as well as the header; beyond 104,857,600 bytes (100 *
        ' 1024 * 1024) the package is written in several parts.
        builder.savePackage(packageFile, True, 100 * 1024 * 1024)

        Dim package As New NL2000_scenery_package
        ' The new package is read into a fresh object with no name or simulator correction; a file
        ' that is not a package sets FailedToRead instead of throwing.
        package.readPackage(packageFile, False)
        If package.FailedToRead Then
            Console.WriteLine("Could not read " & packageFile)
            Environment.Exit(1)
        End If
        Console.WriteLine("Name:  " & package.Name)
        Console.WriteLine("Title: " & package.Title)
        Console.WriteLine("Size:  " & package.getTotalSize())
        For Each folder As NL2000_folder In package.SourceDirectories
            For Each file As NL2000_file In folder.Files
                Console.WriteLine("  " & folder.Path & "\" & file.FileName & " (" & file.FileLength & " bytes)")
            Next
        Next

        ' The simulator list is empty, so there are no simulator or saved-flight folders to
        ' receive files; the other files land under installDir and DestDir.
        package.installPackage(packageFile, installDir, New List(Of NL2000_flight_simulator), False)
        Console.WriteLine("Installed into " & installDir)

        Dim sceneryCfg As New FS_SceneryCfg_Handler(FLIGHT_SIMULATORS.PREPAR3DV4, New NL2000_KnownPackages)
        sceneryCfg.Load(args(3))
        Dim packages As New Collection
        packages.Add(package)
        ' Replaces the config's NL2000 blocks with a block for the package, whose Local is
        ' installDir, a backslash and DestDir.
        sceneryCfg.applyNL2000(packages, installDir)
        Console.WriteLine("Written into " & args(3))
    End Sub
End Module
