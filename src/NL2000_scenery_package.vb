' Builds, reads, installs, exports and uninstalls a scenery package file. The file starts with a
' binary header of identifier, simulator flags and length-prefixed metadata, then a folder and
' file listing, then zip data that may continue in numbered volume files. savePackage writes that
' layout and, when asked, scans a source tree and zips it. readOrInstallPackage parses the same
' fields in the same order and can stream each zip entry to disk through InstallFile. Fields such
' as mySourceDirectories, myTotalFileSize and the simulator dictionary are shared: parsing fills
' them, and uninstalling, size reporting and saving read them back.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Each instance holds one package's metadata. Callers subscribe to the events to follow parsing
''' and extraction, and set ShuttingDown to stop a running extraction between files or between 1 MiB
''' chunks.
''' </summary>
Public Class NL2000_scenery_package
	''' <summary>
	''' Raised once the header and the complete folder and file listing are parsed, before any zip
	''' data is touched, so listeners can show package details even when nothing gets installed.
	''' </summary>
	Public Event InfoAvailable()
	Public Event ZipFile(filename As String)
	Public Event UnzipFile(filename As String)
	''' <summary>
	''' Carries a whole-number percentage of myProcessedFileSize against myTotalFileSize, raised
	''' after every chunk that InstallFile or SkipInstallFile passes through.
	''' </summary>
	Public Event ProgressIndication(value As Integer)
	Public Event ProgressFilename(filename As String)
	''' <summary>
	''' Receives the full exception text when parsing or extraction in readOrInstallPackage fails;
	''' callers learn the outcome itself from FailedToRead.
	''' </summary>
	Public Event ShowError(message As String)
	''' <summary>
	''' Readers take the length of this first identifier for their opening read. The first and
	''' second identifiers are both 24 single-byte characters, so one fixed-length read at the file
	''' start tells the two header formats apart.
	''' </summary>
	Private Const myIdentifier1 As String = "NL2000 installer package"
	Private Const myIdentifier2 As String = "NL2000 install package 2"
	Private Const myIdentifier3 As String = "NL2000 install package 3"
	''' <summary>
	''' A blank value makes savePackage write the older header, without the simulator block and
	''' without Title, and readers set it to "" for that format. It must not be Nothing when saving,
	''' because savePackage trims it.
	''' </summary>
	Private myMinInstallerVersion As String
	Private myIsUpdatePackage As Boolean
	Private myName As String
	Private myTitle As String
	Private myComment As String
	Private myBmp As Bitmap
	Private myCheckSimulators As Boolean
	Private mySource As String
	Private myDestDir As String
	Private myPrerequired As String
	Private myRequired As Boolean
	Private myWarningPrerequired As Boolean
	Private myWarningConflict As Boolean
	Private myIdenticalPackage As String
	''' <summary>
	''' Holds one entry for every FLIGHT_SIMULATORS value, created in the constructor, so a lookup
	''' by any defined member succeeds without a key check. Reading a package only changes
	''' SimulatorSupported on these existing entries.
	''' </summary>
	Private mySimulatorData As Dictionary(Of NL2000_enums.FLIGHT_SIMULATORS, NL2000_scenery_package_simulatordata)
	''' <summary>
	''' Polled before each file and each 1 MiB chunk during extraction. When it is True, the running
	''' read, install or export returns early.
	''' </summary>
	Private myShuttingDown As Boolean
	''' <summary>
	''' Package-level file name taken from the header; uninstallPackage deletes the file at this
	''' path as its last step.
	''' </summary>
	Private myFileName As String = ""
	Private myInstallPath As String = ""
	''' <summary>
	''' Ordered list of NL2000_folder objects, with parents before children when scanDirectory
	''' builds it. The same order is used to write the zip entries and is expected on reading, since
	''' extraction pairs each listed file with the next entry in the stream.
	''' </summary>
	Private mySourceDirectories As Collection
	Private myZippedFiles As Collection
	''' <summary>
	''' Sum of the FileLength values in the listing, set while parsing and used as the denominator
	''' for progress percentages. myProcessedFileSize is reset together with it before each parse.
	''' </summary>
	Private myTotalFileSize As Double
	Private myProcessedFileSize As Double
	''' <summary>
	''' 1 MiB, the chunk size for copying an entry out of the zip stream; the copy buffers are
	''' declared with this as their upper bound.
	''' </summary>
	Private Const bufsize As Long = 1024 * 1024
	''' <summary>
	''' Target paths that could not be written directly and were diverted into myTempDir.
	''' installPackage creates a fresh list and reports its contents after the run.
	''' </summary>
	Private myFailedToWrite As List(Of String)
	Private myFailedToRead As Boolean
	''' <summary>
	''' Staging folder under the user temp path. Entries for simulator folders are extracted here
	''' first and then copied out, and failed writes land here as a fallback.
	''' </summary>
	Private myTempDir As String = ""
	''' <summary>
	''' Created on first need in savePackage and then reused for the rest of the save.
	''' </summary>
	Private myNL2000ResampleBgls As NL2000_resample_bgls = Nothing

	''' <summary>
	''' Fills mySimulatorData with a default entry per enum member, so saving writes a pair for each
	''' member and reading can index any member directly.
	''' </summary>
	Public Sub New()
		mySimulatorData = New Dictionary(Of NL2000_enums.FLIGHT_SIMULATORS, NL2000_scenery_package_simulatordata)

		For Each simulator As NL2000_enums.FLIGHT_SIMULATORS In System.Enum.GetValues(GetType(NL2000_enums.FLIGHT_SIMULATORS))
			mySimulatorData.Add(simulator, New NL2000_scenery_package_simulatordata(simulator))
		Next
	End Sub

	Public Property Name As String
		Get
			Name = myName
		End Get
		Set(value As String)
			myName = value
		End Set
	End Property

	Public Property Title As String
		Get
			Title = myTitle
		End Get
		Set(value As String)
			myTitle = value
		End Set
	End Property

	Public Property MinInstallerVersion As String
		Get
			MinInstallerVersion = myMinInstallerVersion
		End Get
		Set(value As String)
			myMinInstallerVersion = value
		End Set
	End Property

	Public Property CheckSimulators As Boolean
		Get
			CheckSimulators = myCheckSimulators
		End Get
		Set(value As Boolean)
			myCheckSimulators = value
		End Set
	End Property

	Public Property IsUpdatePackage As Boolean
		Get
			IsUpdatePackage = myIsUpdatePackage
		End Get
		Set(value As Boolean)
			myIsUpdatePackage = value
		End Set
	End Property

	''' <summary>
	''' Derived from the trimmed Name, so two packages whose names differ only in surrounding spaces
	''' give the same value. Name must be set first, since a Nothing name cannot be trimmed.
	''' </summary>
	Public ReadOnly Property Hash As Integer
		Get
			Hash = myName.Trim.GetHashCode
		End Get
	End Property

	Public Property Comment As String
		Get
			Comment = myComment
		End Get
		Set(value As String)
			myComment = value
		End Set
	End Property

	Public Property Bmp As Bitmap
		Get
			Bmp = myBmp
		End Get
		Set(value As Bitmap)
			myBmp = value
		End Set
	End Property

	Public Property Source As String
		Get
			Source = mySource
		End Get
		Set(value As String)
			mySource = value
		End Set
	End Property

	Public Property DestDir As String
		Get
			DestDir = myDestDir
		End Get
		Set(value As String)
			myDestDir = value
		End Set
	End Property

	Public Property Prerequired As String
		Get
			Prerequired = myPrerequired
		End Get
		Set(value As String)
			myPrerequired = value
		End Set
	End Property

	Public Property Required As Boolean
		Get
			Required = myRequired
		End Get
		Set(value As Boolean)
			myRequired = value
		End Set
	End Property

	Public Property WarningPrerequired As Boolean
		Get
			WarningPrerequired = myWarningPrerequired
		End Get
		Set(value As Boolean)
			myWarningPrerequired = value
		End Set
	End Property

	Public Property WarningConflict As Boolean
		Get
			WarningConflict = myWarningConflict
		End Get
		Set(value As Boolean)
			myWarningConflict = value
		End Set
	End Property

	''' <summary>
	''' Default indexer over mySimulatorData. Because the constructor adds every member, any defined
	''' simulator value returns its entry.
	''' </summary>
	Default Public ReadOnly Property SimulatorData(simulator As NL2000_enums.FLIGHT_SIMULATORS) As NL2000_scenery_package_simulatordata
		Get
			SimulatorData = mySimulatorData(simulator)
		End Get
	End Property

	Public Property FileName As String
		Get
			FileName = myFileName
		End Get
		Set(value As String)
			myFileName = value
		End Set
	End Property

	Public Property InstallPath As String
		Get
			InstallPath = myInstallPath
		End Get
		Set(value As String)
			myInstallPath = value
		End Set
	End Property

	''' <summary>
	''' Read-only because only correctpackagedata assigns it, based on the file name of the package
	''' being read. It stays Nothing for packages that match no case setting it.
	''' </summary>
	Public ReadOnly Property IdenticalPackage As String
		Get
			IdenticalPackage = myIdenticalPackage
		End Get
	End Property

	''' <summary>
	''' Setting this True makes extraction stop at its next check, which comes between files and
	''' between 1 MiB chunks.
	''' </summary>
	Public Property ShuttingDown As Boolean
		Get
			ShuttingDown = myShuttingDown
		End Get
		Set(value As Boolean)
			myShuttingDown = value
		End Set
	End Property

	''' <summary>
	''' Filled by parsing or by a building save. uninstallPackage, getTotalSize and a non-building
	''' save all walk it, so one of those fillers must have run first.
	''' </summary>
	Public ReadOnly Property SourceDirectories As Collection
		Get
			SourceDirectories = mySourceDirectories
		End Get
	End Property

	''' <summary>
	''' True when the identifier was not recognised or when an exception ended parsing or
	''' extraction. Only a readOrInstallPackage run that reaches its end sets it False.
	''' </summary>
	Public ReadOnly Property FailedToRead As Boolean
		Get
			FailedToRead = myFailedToRead
		End Get
	End Property

	''' <summary>
	''' Writes the header fields in the fixed order that readOrInstallPackage and exportPackage read
	''' them. When buildZipFile is True, it then rescans Source, records each file's length and
	''' volume number, and appends the zip data. When buildZipFile is False, it reuses the listing
	''' and file lengths already in mySourceDirectories, for example from an earlier readPackage,
	''' and writes only the header. MaxPackageSize controls when file data moves on to the next
	''' volume.
	''' </summary>
	Public Sub savePackage(filename As String, buildZipFile As Boolean, MaxPackageSize As Long)
		' Removes volume files from any earlier save, named _000 up to _1000 next to the target,
		' so a smaller rebuild leaves no older volumes behind. Example: "scen.nl2" gives
		' "scen_000", "scen_001" and so on.
		Dim i As Integer = 0
		Do
			Dim cabname As String = filename.Replace(".nl2", "_" & i.ToString("D3"))
			If (File.Exists(cabname)) Then File.Delete(cabname)
			i += 1
		Loop While i <= 1000
		' The first volume is the .nl2 file itself: header, listing and the zip data of volume 1
		' all go into this stream.
		Dim nl2 As New FileStream(filename, FileMode.Create, FileAccess.Write)
		Dim currentpackagesize As Long = 0
		Dim currentnr As Long = 1
		' A non-blank minimum installer version selects the second header format. Otherwise only
		' the first identifier is written, and readers then skip the version, the update flag and
		' the simulator block.
		If myMinInstallerVersion.Trim <> "" Then
			Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(myIdentifier2)
			nl2.Write(bytes, 0, bytes.Length)
			' Padding with spaces and cutting to 10 characters gives a fixed 10-byte field; for
			' example, "V4.0.96" becomes "V4.0.96" followed by three spaces. The reader trims it
			' back, and single-byte characters keep the UTF-8 form at exactly 10 bytes.
			Dim str As String = myMinInstallerVersion & "                                                                     "
			bytes = System.Text.Encoding.UTF8.GetBytes(str.Substring(0, 10))
			nl2.Write(bytes, 0, bytes.Length)
			If myIsUpdatePackage Then
				nl2.WriteByte(1)
			Else
				nl2.WriteByte(0)
			End If
			' A fixed 24-byte block. Byte 0 is the check flag, which the reader takes as True when
			' nonzero, and byte 1 is the number of pairs. Then come one simulator value and one
			' supported flag per pair, which leaves room for eleven pairs.
			ReDim bytes(23)
			Dim index As Integer = 0
			bytes(0) = myCheckSimulators
			bytes(1) = mySimulatorData.Count
			index += 2
			For Each keyvalue As KeyValuePair(Of NL2000_enums.FLIGHT_SIMULATORS, NL2000_scenery_package_simulatordata) In mySimulatorData
				Dim psimdata As NL2000_scenery_package_simulatordata = keyvalue.Value
				bytes(index) = psimdata.Simulator
				bytes(index + 1) = psimdata.SimulatorSupported
				index += 2
			Next
			' The whole block is written even when fewer pairs are filled. Unused bytes stay zero,
			' and the reader stops after the count given in byte 1.
			nl2.Write(bytes, 0, 24)
		Else
			' First-format header: only the identifier, with no version, update flag or simulator
			' data.
			Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(myIdentifier1)
			nl2.Write(bytes, 0, bytes.Length)
		End If

		' Each text field is a 4-byte length from int2bytes followed by that many UTF-8 bytes. On
		' the reading side, bytes2int decodes the length as little-endian.
		Dim stringbytes As Byte() = System.Text.Encoding.UTF8.GetBytes(myName)
		nl2.Write(int2bytes(stringbytes.Length), 0, 4)
		nl2.Write(stringbytes, 0, stringbytes.Length)

		' Title exists only in the second format, matching the reader, which reads it only after
		' the second identifier.
		If myMinInstallerVersion.Trim <> "" Then
			stringbytes = System.Text.Encoding.UTF8.GetBytes(myTitle)
			nl2.Write(int2bytes(stringbytes.Length), 0, 4)
			nl2.Write(stringbytes, 0, stringbytes.Length)
		End If

		stringbytes = System.Text.Encoding.UTF8.GetBytes(myComment)
		nl2.Write(int2bytes(stringbytes.Length), 0, 4)
		nl2.Write(stringbytes, 0, stringbytes.Length)

		stringbytes = System.Text.Encoding.UTF8.GetBytes(myFileName)
		nl2.Write(int2bytes(stringbytes.Length), 0, 4)
		nl2.Write(stringbytes, 0, stringbytes.Length)

		stringbytes = System.Text.Encoding.UTF8.GetBytes(myInstallPath)
		nl2.Write(int2bytes(stringbytes.Length), 0, 4)
		nl2.Write(stringbytes, 0, stringbytes.Length)

		' The preview image is stored as BMP bytes with a length prefix; Bmp must be set before
		' saving.
		Dim memstream As New MemoryStream
		myBmp.Save(memstream, ImageFormat.Bmp)
		stringbytes = memstream.ToArray
		nl2.Write(int2bytes(stringbytes.Length), 0, 4)
		nl2.Write(stringbytes, 0, stringbytes.Length)

		stringbytes = System.Text.Encoding.UTF8.GetBytes(mySource)
		nl2.Write(int2bytes(stringbytes.Length), 0, 4)
		nl2.Write(stringbytes, 0, stringbytes.Length)

		stringbytes = System.Text.Encoding.UTF8.GetBytes(myDestDir)
		nl2.Write(int2bytes(stringbytes.Length), 0, 4)
		nl2.Write(stringbytes, 0, stringbytes.Length)

		stringbytes = System.Text.Encoding.UTF8.GetBytes(myPrerequired)
		nl2.Write(int2bytes(stringbytes.Length), 0, 4)
		nl2.Write(stringbytes, 0, stringbytes.Length)
		' Stored as a 4-byte 1 or 0; the reader treats any nonzero value as True.
		If myRequired = True Then
			nl2.Write(int2bytes(1), 0, 4)
		Else
			nl2.Write(int2bytes(0), 0, 4)
		End If

		' A fixed value of 1 is written here; both readers read it and discard it.
		nl2.Write(int2bytes(1), 0, 4)
		' A building save collects the folder tree from Source afresh each time. scanDirectory
		' lists Source itself first, then each subfolder before its own children.
		If buildZipFile = True Then
			'scan build subfolders
			mySourceDirectories = New Collection
			scanDirectory(mySource)
		End If
		' From here on the listing needs mySourceDirectories to be set, either by the scan above
		' or by an earlier parse.
		nl2.Write(int2bytes(mySourceDirectories.Count), 0, 4)
		For Each nl2folder As NL2000_folder In mySourceDirectories
			' Folder paths are stored relative to Source. For example, Source "C:\pkg" and folder
			' "C:\pkg\scenery" give "\scenery", and Source itself gives "".
			Dim pathvar As String = nl2folder.Path.Replace(mySource, "")

			stringbytes = System.Text.Encoding.UTF8.GetBytes(pathvar)
			nl2.Write(int2bytes(stringbytes.Length), 0, 4)
			nl2.Write(stringbytes, 0, stringbytes.Length)
			If buildZipFile = True Then
				' getFiles stores full source paths. The full path is kept for reading the data
				' during zipping, while only the bare name goes into the listing below.
				nl2folder.Files = getFiles(nl2folder.Path)
			End If
			nl2.Write(int2bytes(nl2folder.Files.Count), 0, 4)

			For Each nl2file As NL2000_file In nl2folder.Files
				' Diagnostic only: a console warning when a file name mentions placement and the
				' target package name contains "3d". Nothing in the written output changes.
				If nl2file.FileName.ToLower.Contains("placement") And (filename.ToLower.Contains("3d")) Then
					Console.WriteLine("=================================")
					Console.WriteLine("WARNING: Placement package found: " & nl2file.FileName)
					Console.WriteLine("=================================")
				End If

				' Only the bare name is written; the folder entry written before the files gives
				' its location.
				Dim nestedfilename As String = Path.GetFileName(nl2file.FileName)
				stringbytes = System.Text.Encoding.UTF8.GetBytes(nestedfilename)
				nl2.Write(int2bytes(stringbytes.Length), 0, 4)
				nl2.Write(stringbytes, 0, stringbytes.Length)
				' Lengths are taken from disk only when building. Otherwise the FileLength already
				' in the listing is written back unchanged.
				If buildZipFile = True Then
					Dim fileinfo As New FileInfo(nl2file.FileName)
					nl2file.FileLength = fileinfo.Length
				End If
				nl2.Write(int2bytes(nl2file.FileLength), 0, 4)
				' The size check comes before the current file is added, so a volume is closed
				' only once it has exceeded the limit. Example with MaxPackageSize 100 and files
				' of 60, 60 and 30 bytes: the first two see totals of 0 and 60, stay in volume 1,
				' and leave the total at 120. The third sees 120 > 100 and goes to volume 2. A
				' volume can thus exceed the limit by up to one file.
				If (currentpackagesize > MaxPackageSize) Then
					currentnr += 1
					currentpackagesize = 0
				End If
				' The volume number is stored on the file object as well as written out, so the
				' zipping loop below switches streams at the same points.
				nl2file.CabFileNumber = currentnr
				nl2.Write(int2bytes(currentnr), 0, 4)
				currentpackagesize += nl2file.FileLength

				' Consistency check while saving. A file whose name contains "resample" is looked
				' up in the summer and winter lists as DestDir\scenery\name, minus its last four
				' characters and lower-cased. An unknown one is reported in a message box only
				' when running under one specific account name; the output is not changed.
				If nestedfilename.ToLower.Contains("resample") Then
					If myNL2000ResampleBgls Is Nothing Then myNL2000ResampleBgls = New NL2000_resample_bgls
					Dim fullfilename As String = myDestDir & "\scenery\" & nestedfilename
					If (Not myNL2000ResampleBgls.ResampleBglsSummer.Contains(fullfilename.Substring(0, fullfilename.Length - 4).ToLower()) And Not myNL2000ResampleBgls.ResampleBglsWinter.Contains(fullfilename.Substring(0, fullfilename.Length - 4).ToLower())) Then
						If Environment.UserName = "builduser" Then
							MessageBox.Show("Unknown resample bgl: " & fullfilename)
						End If
					End If
				End If
			Next
		Next
		' Zip data follows directly after the listing in the same stream, so readers can wrap the
		' stream at its current position once the listing is parsed.
		If buildZipFile = True Then
			Dim cab As New ZipOutputStream(nl2)
			cab.NameTransform = Nothing
			' The stream's name transform is cleared, and the library-wide default code page is
			' set to the same value that both readers set before decoding, so entry names are
			' encoded and decoded alike.
			ZipConstants.DefaultCodePage = 850

			' Volume numbering restarts at 1 because the first entries go into the .nl2 stream
			' opened above.
			currentnr = 1

			For Each nl2folder In mySourceDirectories
				Dim dir As String = nl2folder.Path.Replace(mySource, "")
				Console.WriteLine("Adding directory " & dir)
				For Each nl2file As NL2000_file In nl2folder.Files
					' When the recorded volume number changes, the current zip and file are closed
					' and volume N is opened as the package name with "_NNN" in place of ".nl2";
					' for example, volume 2 of "scen.nl2" is "scen_002". Files are visited in the
					' same order as when the numbers were assigned, so the number only ever rises
					' here.
					If nl2file.CabFileNumber <> currentnr Then
						currentnr = nl2file.CabFileNumber
						' Closing the zip stream completes that volume as an archive of its own;
						' the next entries start a new archive in the new file.
						cab.Close()
						nl2.Close()
						nl2 = New FileStream(filename.Replace(".nl2", "_" & currentnr.ToString("D3")), FileMode.Create)
						cab = New ZipOutputStream(nl2)
						cab.NameTransform = Nothing
						ZipConstants.DefaultCodePage = 850
					End If
					Dim nestedfilename As String = Path.GetFileName(nl2file.FileName)
					Console.WriteLine("Adding file " & nestedfilename)
					' Entry names are the relative folder, a backslash and the bare file name, for
					' example "\scenery\a.bgl". Readers rely on this leading backslash when they
					' put DestDir in front.
					Dim thisentry As New ZipEntry(dir & "\" & nestedfilename)
					cab.PutNextEntry(thisentry)
					Dim filebuffer() As Byte
					RaiseEvent ZipFile(nl2file.FileName)
					Dim binaryfile As New FileStream(nl2file.FileName, FileMode.Open)
					' The buffer holds the whole file at once and is sized from the FileLength
					' recorded earlier, not from a fresh look at the file.
					ReDim filebuffer(nl2file.FileLength)
					binaryfile.Read(filebuffer, 0, nl2file.FileLength)
					cab.Write(filebuffer, 0, nl2file.FileLength)
					binaryfile.Close()
				Next
			Next
			' Completes the archive of the last volume before the underlying file is closed.
			cab.Close()
		End If
		nl2.Close()
	End Sub

	''' <summary>
	''' Parses the package and extracts every entry under installDir or into the simulator folders
	''' in fscoll. It then lists in a message box every target that could not be written and was
	''' placed in the temp folder instead. correctdata is passed on so that correctpackagedata can
	''' adjust the metadata first.
	''' </summary>
	Public Sub installPackage(filename As String, installDir As String, fscoll As List(Of NL2000_flight_simulator), correctdata As Boolean)
		Dim committooldsimulator As Boolean = False
		myFailedToWrite = New List(Of String)
		' The staging path must be set before extraction, because simulator-folder entries are
		' always written here first and InstallFile falls back to it.
		myTempDir = System.IO.Path.GetTempPath & "NL2000_temp"
		' committooldsimulator is always False here, so the install flag passed on is always True.
		readOrInstallPackage(filename, correctdata, Not (committooldsimulator), installDir, fscoll)
		' myFailedToWrite was recreated above, so the message lists only this run's failures.
		If myFailedToWrite.Count > 0 Then
			Dim msg As String = "Failed to write file(s):" + vbCrLf
			For Each file As String In myFailedToWrite
				msg = msg & "    " & file & vbCrLf
			Next
			msg += vbCrLf + "Please copy these files manualy from " + myTempDir + " to the exact filelocation listed above."
			MsgBox(msg)
		End If
	End Sub

	Public Sub uninstallPackage(fscoll As List(Of NL2000_flight_simulator))
		Dim DirColl As New Collection
		Dim PreviousDir As String = Nothing
		Dim file As String = ""
		Dim nestedfile As String = ""
		For Each nl2folder As NL2000_folder In mySourceDirectories
			' Computed and checked for every folder, including the root, whose relative path ""
			' yields InstallPath plus DestDir. TargetInFolder throws if the combination leaves
			' InstallPath.
			Dim currentdir As String = TargetInFolder(myInstallPath, myDestDir & nl2folder.Path)
			For Each nl2file As NL2000_file In nl2folder.Files
				' Listing paths start with a backslash and file names are bare, so "\@fs\effects"
				' and "fx.bmp" give "\@fs\effects\fx.bmp".
				nestedfile = nl2folder.Path & "\" & nl2file.FileName
				' This test looks at the full relative name of each file, while the "@mydocs"
				' branch below tests only the folder path.
				If nestedfile.ToLower.Contains("@fs") Then
					For Each fsApp As NL2000_flight_simulator In fscoll
						If fsApp.ExePath <> "" Then
							' Dropping "@fs" and then the first character maps the file under each
							' simulator's program folder; simulators with an empty ExePath are
							' skipped.
							file = TargetInFolder(fsApp.ExePath, nestedfile.Replace("@fs", "").Substring(1))
							' The two names that ReservedFile matches are never deleted from a
							' simulator folder, even when this package installed them.
							If (Not ReservedFile(file)) Then
								If System.IO.File.Exists(file) Then System.IO.File.Delete(file)
							End If
						End If
					Next
				ElseIf nl2folder.Path.ToLower.Contains("@mydocs") Then
					For Each fsApp As NL2000_flight_simulator In fscoll
						If fsApp.SavedFlightPath <> "" Then
							file = TargetInFolder(fsApp.SavedFlightPath, nestedfile.Replace("@mydocs", "").Substring(1))
							If System.IO.File.Exists(file) Then System.IO.File.Delete(file)
						End If
					Next
				Else
					' Same target that installation used: InstallPath, then DestDir, then the
					' relative name.
					file = TargetInFolder(myInstallPath, myDestDir & nestedfile)
					If System.IO.File.Exists(file) Then
						System.IO.File.Delete(file)
						' Installation creates a shortcut for every .exe it writes, so removing an
						' .exe also removes that shortcut.
						If (Path.GetExtension(file).ToLower = ".exe") Then NL2000_shortcut.RemoveShortcut(file)
					End If
				End If
			Next

			If IsNothing(DirColl) Then
				DirColl = New Collection
				DirColl.Add(currentdir)
			Else
				' Each directory is keyed by its path and inserted before the one added
				' previously, so the collection ends up in reverse listing order. Subfolders,
				' which scanDirectory lists after their parents, thus come before those parents.
				' The first add, with PreviousDir still Nothing, simply appends.
				DirColl.Add(currentdir, currentdir, PreviousDir)
				PreviousDir = currentdir
			End If
		Next
		' Directories are deleted recursively, children first. Any failure, such as a folder in
		' use, is ignored and the loop moves on.
		For Each directoryname As String In DirColl
			Try
				' Update packages keep their folders in place; only their own files were removed
				' above.
				If Not (myIsUpdatePackage) Then
					If System.IO.Directory.Exists(directoryname) Then System.IO.Directory.Delete(directoryname, True)
				End If
			Catch ex As Exception

			End Try
		Next
		' Deletes the file at the path held in FileName, which comes from the header rather than
		' from the package path that was parsed.
		System.IO.File.Delete(myFileName)
	End Sub

	''' <summary>
	''' Returns baseDir, a backslash and relativeName. First it resolves that path and baseDir plus
	''' a backslash to full paths, and it throws InvalidDataException unless the first starts,
	''' ignoring case, with the second. Example: base "C:\Games\Sim" with "..\Other\x.dll" resolves
	''' to "C:\Games\Other\x.dll", which lacks the prefix "C:\Games\Sim\" and throws. The trailing
	''' separator also stops "C:\Games\SimX" from passing. The unresolved string is returned, so
	''' callers keep the form they passed in.
	''' </summary>
	Private Function TargetInFolder(baseDir As String, relativeName As String) As String
		Dim root As String = System.IO.Path.GetFullPath(baseDir & "\")
		Dim fullTarget As String = System.IO.Path.GetFullPath(baseDir & "\" & relativeName)
		If Not fullTarget.StartsWith(root, StringComparison.OrdinalIgnoreCase) Then
			Throw New InvalidDataException("Package entry lies outside the target folder: " & relativeName)
		End If
		Return baseDir & "\" & relativeName
	End Function

	''' <summary>
	''' Matches only the bare file names fx_1.bmp and fx_2.bmp, case-insensitively, whatever folder
	''' they are in.
	''' </summary>
	Private Function ReservedFile(filename As String) As Boolean
		If System.IO.Path.GetFileName(filename).ToLower = "fx_1.bmp" Then Return True
		If System.IO.Path.GetFileName(filename).ToLower = "fx_2.bmp" Then Return True
		Return False
	End Function

	''' <summary>
	''' Parses the header and listing only and leaves the zip data unread; InfoAvailable fires and
	''' FailedToRead reports the outcome.
	''' </summary>
	Public Sub readPackage(filename As String, correctdata As Boolean)
		readOrInstallPackage(filename, correctdata, False)
	End Sub

	''' <summary>
	''' Shared parser for reading and installing. It fills every metadata field, the simulator flags
	''' and the folder listing in the order savePackage writes them, lets correctpackagedata
	''' override metadata by file name if asked, and raises InfoAvailable. With installSceneryFiles
	''' True it then walks the zip entries across all volumes. Any exception is reported through
	''' ShowError and sets FailedToRead, and only a full run clears that flag. fscoll must be
	''' supplied when installing, since its count is read for every entry.
	''' </summary>
	Private Sub readOrInstallPackage(filename As String, correctdata As Boolean, Optional installSceneryFiles As Boolean = False, Optional installDir As String = "", Optional fscoll As List(Of NL2000_flight_simulator) = Nothing)
		Dim nl2 As FileStream = Nothing
		Try
			nl2 = New FileStream(filename, FileMode.Open, FileAccess.Read)
			' Five bytes are allocated but every read fills only the first four, so the fifth
			' stays zero and adds nothing in bytes2int.
			Dim int1(4) As Byte
			' One scratch buffer serves every field. Each field is decoded from only its first
			' stringlength bytes, so bytes left over from a longer earlier field are ignored.
			Dim buf(65536) As Byte
			' Both known identifiers are 24 single-byte characters, so one 24-byte read at the
			' start covers either format.
			nl2.Read(buf, 0, myIdentifier1.Length)
			Dim identifier As String = System.Text.Encoding.UTF8.GetString(buf, 0, myIdentifier1.Length)
			If identifier = myIdentifier1 Then
				myMinInstallerVersion = ""
			ElseIf identifier = myIdentifier2 Then
				nl2.Read(buf, 0, 10)
				myMinInstallerVersion = System.Text.Encoding.UTF8.GetString(buf, 0, 10).Trim
				nl2.Read(buf, 0, 1)
				If buf(0) = 0 Then
					myIsUpdatePackage = False
				Else
					myIsUpdatePackage = True
				End If
				' The 24-byte simulator block is always consumed, so that the stream lands on the
				' name field even when the check flag is off.
				nl2.Read(buf, 0, 24)
				myCheckSimulators = Not (buf(0) = 0)
				If (myCheckSimulators) Then
					Dim nrOfSimulators As Integer = buf(1)
					Dim simulatorCount As Integer = 0
					Dim index As Integer = 2
					' All entries are first marked unsupported, so a simulator missing from the
					' stored pairs counts as unsupported rather than keeping its earlier value.
					For Each simulator In System.Enum.GetValues(GetType(NL2000_enums.FLIGHT_SIMULATORS))
						mySimulatorData(simulator).SimulatorSupported = False
					Next
					' Byte 1 gives the pair count, and each pair is a simulator value followed by
					' a flag. Example: a count of 2 with pairs (3, 1) and (5, 0) marks the member
					' with value 3 supported and the one with value 5 unsupported.
					For simulatorCount = 0 To nrOfSimulators - 1
						Dim simulator As NL2000_enums.FLIGHT_SIMULATORS = buf(index)
						mySimulatorData(simulator).SimulatorSupported = Not (buf(index + 1) = 0)
						index += 2
					Next
				End If
			Else
				myFailedToRead = True
				nl2.Close()
				Exit Sub
			End If

			' Each string field is a 4-byte length followed by UTF-8 bytes; the length decides how
			' much of buf is decoded.
			nl2.Read(int1, 0, 4)
			Dim stringlength As Integer = bytes2int(int1)
			nl2.Read(buf, 0, stringlength)
			Me.Name = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)
			' Only the second format carries a title; first-format packages keep whatever Title
			' the instance already had.
			If identifier = myIdentifier2 Then
				nl2.Read(int1, 0, 4)
				stringlength = bytes2int(int1)
				nl2.Read(buf, 0, stringlength)
				Me.Title = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)
			End If

			'File version expiration control
			If NL2000_ObsoletePackages.IsObsolete(Me.Name, Me.Title) Then
				' Obsolete packages are forced into simulator checking with PREPAR3DV4 support
				' turned off. When correctdata is True, correctpackagedata runs later and assigns
				' the PREPAR3DV4 entry on every path that returns, so this setting does not
				' survive then.
				myCheckSimulators = True
				mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV4).SimulatorSupported = False
			End If

			nl2.Read(int1, 0, 4)
			stringlength = bytes2int(int1)
			nl2.Read(buf, 0, stringlength)
			myComment = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

			nl2.Read(int1, 0, 4)
			stringlength = bytes2int(int1)
			nl2.Read(buf, 0, stringlength)
			myFileName = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

			nl2.Read(int1, 0, 4)
			stringlength = bytes2int(int1)
			nl2.Read(buf, 0, stringlength)
			myInstallPath = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

			nl2.Read(int1, 0, 4)
			stringlength = bytes2int(int1)
			nl2.Read(buf, 0, stringlength)
			' The bitmap is built over a copy of the whole buffer. A Bitmap keeps using its source
			' stream, and the copy stays unchanged while later fields overwrite buf.
			Dim memstream As New MemoryStream(CType(buf.Clone(), Byte()))
			myBmp = New Bitmap(memstream)

			nl2.Read(int1, 0, 4)
			stringlength = bytes2int(int1)
			nl2.Read(buf, 0, stringlength)
			mySource = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

			nl2.Read(int1, 0, 4)
			stringlength = bytes2int(int1)
			nl2.Read(buf, 0, stringlength)
			myDestDir = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

			nl2.Read(int1, 0, 4)
			stringlength = bytes2int(int1)
			nl2.Read(buf, 0, stringlength)
			myPrerequired = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

			' Nonzero means required; the value is read like a length but is only compared with
			' zero.
			nl2.Read(int1, 0, 4)
			stringlength = bytes2int(int1)
			If stringlength = 0 Then
				myRequired = False
			Else
				myRequired = True
			End If

			' The fixed value that savePackage writes after the required flag; it is read only to
			' advance the stream.
			nl2.Read(int1, 0, 4)
			stringlength = bytes2int(int1)

			' Runs after all header fields are set, so its assignments replace what the file said.
			' It works only from the file's name, not its content.
			If correctdata = True Then correctpackagedata(filename)

			nl2.Read(int1, 0, 4)
			Dim nrFolders As Integer = bytes2int(int1)
			Dim index2 As Integer
			Dim index3 As Integer
			myTotalFileSize = 0
			myProcessedFileSize = 0

			' A fresh collection on each parse, so reading a second package does not append to the
			' first one's listing.
			mySourceDirectories = New Collection
			For index2 = 0 To nrFolders - 1
				nl2.Read(int1, 0, 4)
				stringlength = bytes2int(int1)
				nl2.Read(buf, 0, stringlength)
				Dim nl2folder As New NL2000_folder
				nl2folder.Path = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

				nl2.Read(int1, 0, 4)
				Dim nrFiles As Integer = bytes2int(int1)
				nl2folder.Files = New Collection
				For index3 = 0 To nrFiles - 1
					nl2.Read(int1, 0, 4)
					stringlength = bytes2int(int1)
					nl2.Read(buf, 0, stringlength)
					Dim nl2file As New NL2000_file
					nl2file.FileName = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

					nl2.Read(int1, 0, 4)
					nl2file.FileLength = bytes2int(int1)

					nl2.Read(int1, 0, 4)
					nl2file.CabFileNumber = bytes2int(int1)
					' Totals the declared lengths, which later serve as the base for the progress
					' percentage.
					myTotalFileSize += nl2file.FileLength
					nl2folder.Files.Add(nl2file)
				Next
				mySourceDirectories.Add(nl2folder)
			Next
			' Raised after the listing and before extraction, in installs as well as plain reads.
			RaiseEvent InfoAvailable()

			If installSceneryFiles = True Then
				' The zip stream starts at the current position of nl2, right after the listing,
				' so the header must be read completely before this point.
				Dim zipfile As New ZipInputStream(nl2)
				ZipConstants.DefaultCodePage = 850
				Dim zipentry As ZipEntry
				Dim cabnumber As Integer = 1
				For Each nl2folder As NL2000_folder In mySourceDirectories
					For Each nl2file As NL2000_file In nl2folder.Files
						' A short pause before each file, then the stop flag is checked. On a stop
						' the method returns at once and leaves FailedToRead unchanged.
						Threading.Thread.Sleep(10)
						If (myShuttingDown = True) Then Exit Sub

						RaiseEvent ProgressFilename(nl2file.FileName)

						' Volume switching mirrors savePackage: a change in the recorded number
						' closes the current zip and opens the "_NNN" file. Entries are taken
						' strictly in sequence, so the listing order must match the order in which
						' the entries were written.
						If (nl2file.CabFileNumber <> cabnumber) Then
							zipfile.Close()
							nl2.Close()
							cabnumber = nl2file.CabFileNumber
							nl2 = New FileStream(filename.Replace(".nl2", "_" & cabnumber.ToString("D3")), FileMode.Open, FileAccess.Read)
							zipfile = New ZipInputStream(nl2)
							ZipConstants.DefaultCodePage = 850
						End If
						' The next entry is taken to belong to the listed file, but the entry's
						' own name, not the listing's, decides the target.
						zipentry = zipfile.GetNextEntry
						Dim numberOfFSApps As Integer = fscoll.Count

						' Entries whose names contain "@fs" are extracted once into the staging
						' folder and then copied into each simulator's program folder from fscoll,
						' creating missing folders. The staged copy is deleted afterwards.
						If zipentry.Name.ToLower.Contains("@fs") Then
							' Example: "\@fs\effects\fx.bmp" loses "@fs" and then its first
							' character, becoming "\effects\fx.bmp".
							Dim zipname As String = zipentry.Name.Replace("@fs", "").Substring(1)
							' TargetInFolder keeps the staged copy inside the temp folder and
							' throws for a name that would leave it.
							Dim targetname As String = TargetInFolder(myTempDir, zipname)
							If System.IO.File.Exists(targetname) Then System.IO.File.Delete(targetname)
							InstallFile(zipfile, zipentry, targetname, 1)
							' Each simulator gets its own copy. An existing file there is deleted
							' first, because File.Copy without overwrite fails when the target
							' exists.
							For Each fsApp As NL2000_flight_simulator In fscoll
								Dim finaltargetname As String = TargetInFolder(fsApp.ExePath, zipname)

								If System.IO.File.Exists(finaltargetname) Then System.IO.File.Delete(finaltargetname)
								If Not (System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(finaltargetname))) Then System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(finaltargetname))
								System.IO.File.Copy(targetname, finaltargetname)
							Next
							System.IO.File.Delete(targetname)
						ElseIf zipentry.Name.ToLower.Contains("@mydocs") Then
							Dim zipname As String = zipentry.Name.Replace("@mydocs", "").Substring(1)
							Dim targetname As String = TargetInFolder(myTempDir, zipname)
							If System.IO.File.Exists(targetname) Then System.IO.File.Delete(targetname)
							InstallFile(zipfile, zipentry, targetname, 1)
							For Each fsApp As NL2000_flight_simulator In fscoll
								Dim finaltargetname As String = TargetInFolder(fsApp.SavedFlightPath, zipname)
								If System.IO.File.Exists(finaltargetname) Then System.IO.File.Delete(finaltargetname)
								If Not (System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(finaltargetname))) Then System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(finaltargetname))
								System.IO.File.Copy(targetname, finaltargetname)
							Next
							System.IO.File.Delete(targetname)
						Else
							' All other entries go to installDir, then DestDir, then the entry
							' name. For example, DestDir "nl2k_v5_EHAL" with entry
							' "\scenery\a.bgl" gives installDir\nl2k_v5_EHAL\scenery\a.bgl; the
							' entry's leading backslash supplies the separator.
							Dim targetName As String = TargetInFolder(installDir, myDestDir & zipentry.Name)
							InstallFile(zipfile, zipentry, targetName, 1)
							' Executables written here get a shortcut, which uninstallPackage
							' removes again.
							If (Path.GetExtension(targetName).ToLower = ".exe") Then NL2000_shortcut.CreateShortcut(targetName)
						End If
					Next
				Next
				zipfile.Close()

			End If
			nl2.Close()
		Catch ex As Exception
			' Any failure, including one raised by correctpackagedata or TargetInFolder, ends the
			' whole run; files already extracted stay on disk.
			RaiseEvent ShowError(ex.ToString)
			' nl2 is still Nothing when the open itself failed, so the close is guarded and its
			' own error ignored.
			Try
				nl2.Close()
			Catch ex0 As Exception
			End Try
			myFailedToRead = True
			Exit Sub
		End Try
		' Only a run without an exception or an early exit reaches this point.
		myFailedToRead = False
	End Sub

	''' <summary>
	''' Copies the current zip entry to targetFullPath in 1 MiB chunks and raises progress after
	''' each chunk. If opening or writing fails, it writes the entry to myTempDir under its bare
	''' file name instead. It then records the intended path in myFailedToWrite, whether or not that
	''' fallback write succeeded. NumberOfFsApps divides the progress credit, and every call shown
	''' passes 1.
	''' </summary>
	Private Sub InstallFile(zipfile As ZipInputStream, Zipentry As ZipEntry, targetFullPath As String, NumberOfFsApps As Integer)
		Dim i As Integer
		Dim DirectoryName As String = System.IO.Path.GetDirectoryName(targetFullPath)
		' The folder is created before the Try, so a failure here is not diverted to the temp
		' folder but ends the caller's run.
		If Not (System.IO.Directory.Exists(DirectoryName)) Then System.IO.Directory.CreateDirectory(DirectoryName)
		RaiseEvent UnzipFile(targetFullPath)
		Dim targetName As String = targetFullPath
		Try
			Dim targetFile As New FileStream(targetName, FileMode.Create)
			Dim filebuffer(bufsize) As Byte
			Dim bytesResting As Long = Zipentry.Size
			' Example: an entry of 2.5 MiB runs the loop twice, leaving 1.5 MiB and then 0.5 MiB,
			' and the final 0.5 MiB is copied after the loop. An entry of exactly 1 MiB skips the
			' loop.
			While bytesResting > bufsize
				If (myShuttingDown = True) Then Exit Sub
				zipfile.Read(filebuffer, 0, bufsize)
				targetFile.Write(filebuffer, 0, bufsize)
				bytesResting -= bufsize
				myProcessedFileSize += bufsize / NumberOfFsApps
				' Example: with myTotalFileSize at 10 MiB, after the first chunk the value is 1
				' MiB × 100 / 10 MiB = 10. The Double result is rounded when it is stored in the
				' Integer.
				i = myProcessedFileSize * 100 / myTotalFileSize
				RaiseEvent ProgressIndication(i)
			End While
			zipfile.Read(filebuffer, 0, bytesResting)
			targetFile.Write(filebuffer, 0, bytesResting)
			myProcessedFileSize += bytesResting / NumberOfFsApps
			i = (myProcessedFileSize * 100) / myTotalFileSize
			RaiseEvent ProgressIndication(i)
			targetFile.Close()
		Catch ex As Exception
			Try
				System.IO.Directory.CreateDirectory(myTempDir)
				' The fallback keeps only the file name under myTempDir; the folder structure of
				' the target is dropped.
				Dim targetFile As New FileStream(myTempDir & "\" & System.IO.Path.GetFileName(targetFullPath), FileMode.Create)
				Dim filebuffer(bufsize) As Byte
				Dim bytesResting As Long = Zipentry.Size
				While bytesResting > bufsize
					If (myShuttingDown = True) Then Exit Sub
					zipfile.Read(filebuffer, 0, bufsize)
					targetFile.Write(filebuffer, 0, bufsize)
					bytesResting -= bufsize
					myProcessedFileSize += bufsize / NumberOfFsApps
					i = myProcessedFileSize * 100 / myTotalFileSize
					RaiseEvent ProgressIndication(i)
				End While
				zipfile.Read(filebuffer, 0, bytesResting)
				targetFile.Write(filebuffer, 0, bytesResting)
				myProcessedFileSize += bytesResting / NumberOfFsApps
				i = (myProcessedFileSize * 100) / myTotalFileSize
				RaiseEvent ProgressIndication(i)
				targetFile.Close()

			Catch ex1 As Exception
			End Try
			' Recorded even if the fallback write failed too; installPackage lists these paths
			' afterwards.
			myFailedToWrite.Add(targetFullPath)
		End Try
	End Sub

	''' <summary>
	''' Moves the zip stream past the current entry in 1 MiB chunks without writing anything, still
	''' crediting progress, and ignores any read error.
	''' </summary>
	Private Sub SkipInstallFile(zipfile As ZipInputStream, Zipentry As ZipEntry, NumberOfFsApps As Integer)
		Dim i As Integer
		Dim filebuffer(bufsize) As Byte
		Dim bytesResting As Long = Zipentry.Size
		Try
			While bytesResting > bufsize
				If (myShuttingDown = True) Then Exit Sub
				zipfile.Read(filebuffer, 0, bufsize)
				bytesResting -= bufsize
				myProcessedFileSize += bufsize / NumberOfFsApps
				i = myProcessedFileSize * 100 / myTotalFileSize
				RaiseEvent ProgressIndication(i)
			End While
			zipfile.Read(filebuffer, 0, bytesResting)
			myProcessedFileSize += bytesResting / NumberOfFsApps
			i = (myProcessedFileSize * 100) / myTotalFileSize
			RaiseEvent ProgressIndication(i)
		Catch ex As Exception
		End Try
	End Sub


	Public Sub exportPackage(filename As String, exportdir As String)
		Dim nl2 As New FileStream(filename, FileMode.Open, FileAccess.Read)
		Dim int1(4) As Byte
		Dim buf(65536) As Byte
		nl2.Read(buf, 0, myIdentifier1.Length)
		Dim identifier As String = System.Text.Encoding.UTF8.GetString(buf, 0, myIdentifier1.Length)
		If identifier = myIdentifier1 Then
			myMinInstallerVersion = ""
		ElseIf identifier = myIdentifier2 Then
			nl2.Read(buf, 0, 10)
			myMinInstallerVersion = System.Text.Encoding.UTF8.GetString(buf, 0, 10).Trim
			nl2.Read(buf, 0, 1)
			If buf(0) = 0 Then
				myIsUpdatePackage = False
			Else
				myIsUpdatePackage = True
			End If
			' The simulator block is consumed but not parsed, so the simulator flags keep their
			' previous values.
			nl2.Read(buf, 0, 24)
		Else
			nl2.Close()
			Exit Sub
		End If


		nl2.Read(int1, 0, 4)
		Dim stringlength As Integer = bytes2int(int1)
		nl2.Read(buf, 0, stringlength)
		Me.Name = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)
		If identifier = myIdentifier2 Then
			nl2.Read(int1, 0, 4)
			stringlength = bytes2int(int1)
			nl2.Read(buf, 0, stringlength)
			Me.Title = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)
		End If


		nl2.Read(int1, 0, 4)
		stringlength = bytes2int(int1)
		nl2.Read(buf, 0, stringlength)
		myComment = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

		nl2.Read(int1, 0, 4)
		stringlength = bytes2int(int1)
		nl2.Read(buf, 0, stringlength)
		myFileName = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

		nl2.Read(int1, 0, 4)
		stringlength = bytes2int(int1)
		nl2.Read(buf, 0, stringlength)
		myInstallPath = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

		nl2.Read(int1, 0, 4)
		stringlength = bytes2int(int1)
		nl2.Read(buf, 0, stringlength)
		Dim memstream As New MemoryStream(CType(buf.Clone(), Byte()))
		myBmp = New Bitmap(memstream)

		nl2.Read(int1, 0, 4)
		stringlength = bytes2int(int1)
		nl2.Read(buf, 0, stringlength)
		mySource = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

		nl2.Read(int1, 0, 4)
		stringlength = bytes2int(int1)
		nl2.Read(buf, 0, stringlength)
		myDestDir = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

		nl2.Read(int1, 0, 4)
		stringlength = bytes2int(int1)
		nl2.Read(buf, 0, stringlength)
		myPrerequired = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

		nl2.Read(int1, 0, 4)
		stringlength = bytes2int(int1)
		If stringlength = 0 Then
			myRequired = False
		Else
			myRequired = True
		End If

		' The fixed value after the required flag, read only to advance the stream.
		nl2.Read(int1, 0, 4)
		stringlength = bytes2int(int1)

		nl2.Read(int1, 0, 4)
		Dim nrFolders As Integer = bytes2int(int1)
		Dim index As Integer
		Dim index2 As Integer
		myTotalFileSize = 0
		myProcessedFileSize = 0

		mySourceDirectories = New Collection
		For index = 0 To nrFolders - 1
			nl2.Read(int1, 0, 4)
			stringlength = bytes2int(int1)
			nl2.Read(buf, 0, stringlength)
			Dim nl2folder As New NL2000_folder
			nl2folder.Path = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

			nl2.Read(int1, 0, 4)
			Dim nrFiles As Integer = bytes2int(int1)
			nl2folder.Files = New Collection
			For index2 = 0 To nrFiles - 1
				nl2.Read(int1, 0, 4)
				stringlength = bytes2int(int1)
				nl2.Read(buf, 0, stringlength)
				Dim nl2file As New NL2000_file
				nl2file.FileName = System.Text.Encoding.UTF8.GetString(buf, 0, stringlength)

				nl2.Read(int1, 0, 4)
				nl2file.FileLength = bytes2int(int1)

				nl2.Read(int1, 0, 4)
				nl2file.CabFileNumber = bytes2int(int1)
				myTotalFileSize += nl2file.FileLength
				nl2folder.Files.Add(nl2file)
			Next
			mySourceDirectories.Add(nl2folder)
		Next
		RaiseEvent InfoAvailable()

		' As in readOrInstallPackage, the zip data begins right where the listing ends, and
		' volumes are switched by their recorded numbers.
		Dim zipfile As New ZipInputStream(nl2)
		ZipConstants.DefaultCodePage = 850
		Dim zipentry As ZipEntry
		Dim cabnumber As Integer = 1
		Dim targetName As String

		For Each nl2folder As NL2000_folder In mySourceDirectories
			For Each nl2file As NL2000_file In nl2folder.Files
				Threading.Thread.Sleep(10)
				If (myShuttingDown = True) Then Exit Sub

				RaiseEvent ProgressFilename(nl2file.FileName)

				If (nl2file.CabFileNumber <> cabnumber) Then
					zipfile.Close()
					nl2.Close()
					cabnumber = nl2file.CabFileNumber
					nl2 = New FileStream(filename.Replace(".nl2", "_" & cabnumber.ToString("D3")), FileMode.Open, FileAccess.Read)
					zipfile = New ZipInputStream(nl2)
					ZipConstants.DefaultCodePage = 850
				End If
				zipentry = zipfile.GetNextEntry
				' Every entry, including those with "@fs" or "@mydocs" in their names, lands under
				' exportdir plus DestDir with its stored relative name.
				targetName = TargetInFolder(exportdir, myDestDir & zipentry.Name)
				InstallFile(zipfile, zipentry, targetName, 1)

			Next
		Next
		zipfile.Close()
		nl2.Close()
	End Sub

	''' <summary>
	''' Adds the folder itself, then recurses into each subfolder, so a parent always comes before
	''' its children. Example: Source with subfolders a, which contains b, and c gives Source, a,
	''' a\b, c, with siblings in the order that GetDirectories returns them.
	''' </summary>
	Private Sub scanDirectory(path As String)
		Dim nl2folder As New NL2000_folder
		nl2folder.Path = path
		mySourceDirectories.Add(nl2folder)
		For Each directoryname As String In Directory.GetDirectories(path)
			scanDirectory(directoryname)
		Next
	End Sub

	''' <summary>
	''' Lists the files directly in one folder as NL2000_file objects holding full paths.
	''' </summary>
	Private Function getFiles(path As String) As Collection
		Dim filelist As New Collection
		For Each filename As String In Directory.GetFiles(path)
			Dim filenamepart As String = System.IO.Path.GetFileName(filename).ToLower
			' scenery.dat and thumbs.db are left out in any letter case and so never enter a
			' package.
			If ((filenamepart <> "scenery.dat") AndAlso (filenamepart <> "thumbs.db")) Then
				Dim nl2file As New NL2000_file
				nl2file.FileName = filename
				filelist.Add(nl2file)
			End If
		Next
		getFiles = filelist
	End Function

	''' <summary>
	''' Four bytes in the platform's native order; the readers decode them with bytes2int as
	''' little-endian.
	''' </summary>
	Private Function int2bytes(i As Integer) As Byte()
		Return BitConverter.GetBytes(i)
	End Function

	''' <summary>
	''' Treats the array as a little-endian unsigned number: each byte is multiplied by 256 raised
	''' to its index, and the results are summed in a Double. Example: 16, 39, 0, 0 gives 16 + 39 ×
	''' 256 = 10000. A value of 2^31 or more does not fit the Integer result, so its conversion
	''' throws an OverflowException.
	''' </summary>
	Private Function bytes2int(b As Byte()) As Integer
		Dim db As Double

		For index = 0 To b.Length - 1
			db += (b(index) * 256 ^ index)
		Next
		bytes2int = db
	End Function

	''' <summary>
	''' Sums the listed FileLength values and formats them with two decimals in the current culture.
	''' The thresholds are powers of 1000 but the divisors are powers of 1024. Example: 1 500 000
	''' bytes passes the MB threshold and shows 1 500 000 / 1 048 576 = 1.43 MB, and 1010 bytes
	''' shows 0.99 KB. A total of 1000 bytes or fewer gives an empty string.
	''' </summary>
	Public Function getTotalSize() As String
		Dim filesize As Double = 0
		Dim nrfiles As Long = 0
		For Each folder As NL2000_folder In mySourceDirectories
			For Each file As NL2000_file In folder.Files
				filesize += file.FileLength
				nrfiles += 1
			Next
		Next
		getTotalSize = ""
		If filesize > 1000000000 Then
			Dim totalGB = filesize / (1024 * 1024 * 1024)
			getTotalSize = totalGB.ToString("N2") & " GB"
		ElseIf filesize > 1000 * 1000 Then
			Dim totalMB = filesize / (1024 * 1024)
			getTotalSize = totalMB.ToString("N2") & " MB"
		ElseIf filesize > 1000 Then
			Dim totalKB = filesize / (1024)
			getTotalSize = totalKB.ToString("N2") & " KB"
		End If
	End Function

	''' <summary>
	''' Overrides metadata and simulator support based only on the package's file name. Each case
	''' may set Name, Title, DestDir, prerequisite, minimum installer version or IdenticalPackage.
	''' Afterwards the two flags chosen by the case decide which simulators are marked supported,
	''' and myCheckSimulators ends True on every path that returns.
	''' </summary>
	Private Sub correctpackagedata(filename As String)
		Dim isEducation As Boolean = False
		Dim isPrepar3dV4 As Boolean = False
		Dim normalizedFileName As String = Path.GetFileName(filename).ToLower
		' Lower-casing plus this loop turn "nl2k_v5.NN" with NN from 02 to 99 into "nl2k_v5.xx".
		' For example, "NL2K_v5.03_EHAL.nl2" becomes "nl2k_v5.xx_ehal.nl2", while
		' "nl2k_v5.01_ehal.nl2" is left alone because the loop starts at 02.
		For i As Integer = 2 To 99
			Dim currentversion As String = i.ToString("00")
			normalizedFileName = normalizedFileName.Replace("nl2k_v5." & currentversion, "nl2k_v5.xx")
		Next
		' Cases with an empty body keep the header values. Setting neither flag, they fall into
		' the final block that marks every simulator supported.
		Select Case normalizedFileName
			Case "nl2k_v4_3d.nl2"
			Case "nl2k_v4_education.nl2"
				' IdenticalPackage is assigned nowhere but in this method; here it gets a fixed
				' text tied to this file name.
				myIdenticalPackage = "NL2000 v5.0 education"
				' The education flag makes the final blocks mark the seven older members supported
				' and PREPAR3DV4 and PREPAR3DV5 unsupported.
				isEducation = True
			Case "nl2k_v4_ehal.nl2"
				isEducation = True
			Case "nl2k_v4_ehbd.nl2"
				isEducation = True
			Case "nl2k_v4_ehbk.nl2"
				isEducation = True
			Case "nl2k_v4_ehdp.nl2"
				isEducation = True
			Case "nl2k_v4_ehdr.nl2"
				isEducation = True
			Case "nl2k_v4_eheh.nl2"
				isEducation = True
			Case "nl2k_v4_ehgg.nl2"
				isEducation = True
			Case "nl2k_v4_ehho.nl2"
				isEducation = True
			Case "nl2k_v4_ehhv.nl2"
				isEducation = True
			Case "nl2k_v4_ehkd.nl2"
				isEducation = True
			Case "nl2k_v4_ehle.nl2"
				isEducation = True
			Case "nl2k_v4_ehlw.nl2"
				isEducation = True
			Case "nl2k_v4_ehmz.nl2"
				isEducation = True
			Case "nl2k_v4_ehnp.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHNP"
				isEducation = True
			Case "nl2k_v4_ehow.nl2"
				isEducation = True
			Case "nl2k_v4_ehrd.nl2"
				isEducation = True
			Case "nl2k_v4_ehsb.nl2"
				isEducation = True
			Case "nl2k_v4_ehsb80.nl2"
				isEducation = True
			Case "nl2k_v4_ehse.nl2"
				isEducation = True
			Case "nl2k_v4_ehst.nl2"
				isEducation = True
			Case "nl2k_v4_ehte.nl2"
				isEducation = True
			Case "nl2k_v4_ehtw.nl2"
				isEducation = True
			Case "nl2k_v4_ehtw_active.nl2"
				isEducation = True
			Case "nl2k_v4_ehtx.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHTX"
				isEducation = True
			Case "nl2k_v4_ehvb.nl2"
				isEducation = True
			Case "nl2k_v4_ehvb_closed.nl2"
				isEducation = True
			Case "nl2k_v4_ehvk.nl2"
				isEducation = True
			Case "nl2k_v4_fotoscenery_object_excludes.nl2"
			Case "nl2k_v4_libraries.nl2"
			Case "nl2k_v4_resample_dr.nl2"
			Case "nl2k_v4_resample_fl.nl2"
			Case "nl2k_v4_resample_fr.nl2"
			Case "nl2k_v4_resample_ge.nl2"
			Case "nl2k_v4_resample_gr.nl2"
			Case "nl2k_v4_resample_li.nl2"
			Case "nl2k_v4_resample_nb.nl2"
			Case "nl2k_v4_resample_nh.nl2"
			Case "nl2k_v4_resample_ov.nl2"
			Case "nl2k_v4_resample_ut.nl2"
			Case "nl2k_v4_resample_ze.nl2"
			Case "nl2k_v4_resample_zh.nl2"
			Case "nl2k_v4_traffic.nl2"
			Case "nl2k_v4.01_3d.nl2"
			Case "nl2k_v4.01_ehbd.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehbk.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehdp.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehdr.nl2"
				isEducation = True
			Case "nl2k_v4.01_eheh.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehgg.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehgr.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehkd.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehle.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehlw.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehow.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehrd.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehsb.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehsb80.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehte.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehtw.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehtw_active.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehvb.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehvb_closed.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehvk.nl2"
				isEducation = True
			Case "nl2k_v4.01_ehwo.nl2"
				isEducation = True
			Case "nl2k_v4.01_heliports.nl2"
				isEducation = True
			Case "nl2k_v4.01_libraries.nl2"
			Case "nl2k_v4.01_tree_upgrade.nl2"
			Case "nl2k_v4.02_3d.nl2"
			Case "nl2k_v4.02_ehal.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehbk.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehdl.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehdp.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehdr.nl2"
				isEducation = True
			Case "nl2k_v4.02_eheh.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehgg.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehgr.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehkd.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehle.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehlw.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehrd.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehsb.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehsb80.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehte.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehtl.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHTL"
				isEducation = True
			Case "nl2k_v4.02_ehtw.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehtw_active.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehvb.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHVB"
				isEducation = True
			Case "nl2k_v4.02_ehvb_closed.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHVB closed"
				isEducation = True
			Case "nl2k_v4.02_ehvk.nl2"
				isEducation = True
			Case "nl2k_v4.02_ehwo.nl2"
				isEducation = True
			Case "nl2k_v4.02_heliports.nl2"
				isEducation = True
			Case "nl2k_v4.02_libraries.nl2"
			Case "nl2k_v4.02_tree_upgrade.nl2"
			Case "nl2k_v4.03_3d.nl2"
			Case "nl2k_v4.03_axel.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehbk.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehdl.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehdr.nl2"
				isEducation = True
			Case "nl2k_v4.03_eheh.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehgg.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehgr.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehho.nl2"
				' Some cases replace the header's Title with a fixed text and leave Name as read.
				myTitle = "NL2000 v4.03 EHHO"
				isEducation = True
			Case "nl2k_v4.03_ehlw.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehmz.nl2"
				myTitle = "NL2000 v4.03 EHMZ"
				isEducation = True
			Case "nl2k_v4.03_ehow.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehrd.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehsb.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehsb80.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehse.nl2"
				myTitle = "NL2000 v4.03 EHSE"
				myIdenticalPackage = "NL2000 v5.01 EHSE"
				isEducation = True
			Case "nl2k_v4.03_ehst.nl2"
				myTitle = "NL2000 v4.03 EHST"
				isEducation = True
			Case "nl2k_v4.03_ehte.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehtw.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehtw_active.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehvk.nl2"
				isEducation = True
			Case "nl2k_v4.03_ehwo.nl2"
				isEducation = True
			Case "nl2k_v4.03_libraries.nl2"
			Case "nl2k_v4.03_resample_gr.nl2"
			Case "nl2k_v4.03_tree_upgrade.nl2"
			Case "nl2k_v4.04_3d.nl2"
			Case "nl2k_v4.04_ehdr.nl2"
				isEducation = True
			Case "nl2k_v4.04_libraries.nl2"
			Case "nl2k_v4.04_resample_dr.nl2"
			Case "nl2k_v4.04_resample_fl.nl2"
			Case "nl2k_v4.04_resample_fr.nl2"
			Case "nl2k_v4.04_resample_ge.nl2"
			Case "nl2k_v4.04_resample_gr.nl2"
			Case "nl2k_v4.04_resample_li.nl2"
			Case "nl2k_v4.04_resample_nb.nl2"
			Case "nl2k_v4.04_resample_nh.nl2"
			Case "nl2k_v4.04_resample_ov.nl2"
			Case "nl2k_v4.04_resample_ut.nl2"
			Case "nl2k_v4.04_resample_ze.nl2"
			Case "nl2k_v4.04_resample_zh.nl2"
			Case "nl2k_v4.05_3d.nl2"
			Case "nl2k_v4.05_eheh.nl2"
				isEducation = True
			Case "nl2k_v4.05_ehkd.nl2"
				isEducation = True
			Case "nl2k_v4.05_ehlw.nl2"
				isEducation = True
			Case "nl2k_v4.05_ehow.nl2"
				isEducation = True
			Case "nl2k_v4.05_ehsb.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHSB"
				isEducation = True
			Case "nl2k_v4.05_ehsb80.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHSB 1980"
				isEducation = True
			Case "nl2k_v4.05_ehtw.nl2"
				isEducation = True
			Case "nl2k_v4.05_ehtw_active.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHTW active"
				isEducation = True
			Case "nl2k_v4.05_ehvk.nl2"
				isEducation = True
			Case "nl2k_v4.05_heliports.nl2"
				isEducation = True
			Case "nl2k_v4.05_libraries.nl2"
			Case "nl2k_v4.05_middenmeer.nl2"
				isEducation = True
			Case "nl2k_v4.05_traffic.nl2"
			Case "nl2k_v4.06_3d.nl2"
			Case "nl2k_v4.06_eham.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHAM"
				isEducation = True
			Case "nl2k_v4.06_eham_hd_rwy.nl2"
				isEducation = True
			Case "nl2k_v4.06_eham_towersim.nl2"
				isEducation = True
			Case "nl2k_v4.06_eheh.nl2"
				isEducation = True
			Case "nl2k_v4.06_ehgg.nl2"
				isEducation = True
			Case "nl2k_v4.06_ehlw.nl2"
				isEducation = True
			Case "nl2k_v4.06_ehst.nl2"
				myTitle = "NL2000 v4.06 EHST"
				isEducation = True
			Case "nl2k_v4.06_glidersites.nl2"
				isEducation = True
			Case "nl2k_v4.06_libraries.nl2"
			Case "nl2k_v4.06_resample_gr.nl2"
			Case "nl2k_v4.07_3d.nl2"
			Case "nl2k_v4.07_eham_beta_met_gates.nl2"
				isEducation = True
			Case "nl2k_v4.07_ehdl.nl2"
				isEducation = True
			Case "nl2k_v4.07_eheh.nl2"
				isEducation = True
			Case "nl2k_v4.07_ehgg.nl2"
				isEducation = True
			Case "nl2k_v4.07_ehhv.nl2"
				myTitle = "NL2000 v4.07 EHHV"
				isEducation = True
			Case "nl2k_v4.07_ehlw.nl2"
				isEducation = True
			Case "nl2k_v4.07_ehmz.nl2"
				myTitle = "NL2000 v4.07 EHMZ"
				myIdenticalPackage = "NL2000 v5.01 EHMZ"
				isEducation = True
			Case "nl2k_v4.07_ehte.nl2"
				isEducation = True
			Case "nl2k_v4.07_ehvo.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHVO"
				isEducation = True
			Case "nl2k_v4.07_fireworks.nl2"
			Case "nl2k_v4.07_glidersites.nl2"
				myIdenticalPackage = "NL2000 v5.01 Glidersites"
				isEducation = True
			Case "nl2k_v4.07_heliports.nl2"
				isEducation = True
			Case "nl2k_v4.07_libraries.nl2"
			Case "nl2k_v4.07_middenmeer.nl2"
				isEducation = True
			Case "nl2k_v4.08_axel.nl2"
				myIdenticalPackage = "NL2000 v5.01 Axel"
				isEducation = True
			Case "nl2k_v4.08_ehal.nl2"
				isEducation = True
			Case "nl2k_v4.08_ehbd.nl2"
				isEducation = True
			Case "nl2k_v4.08_ehbk.nl2"
				isEducation = True
			Case "nl2k_v4.08_ehdl.nl2"
				isEducation = True
			Case "nl2k_v4.08_ehdp.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHDP"
				isEducation = True
			Case "nl2k_v4.08_ehdr.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHDR"
				isEducation = True
			Case "nl2k_v4.08_eheh.nl2"
				isEducation = True
			Case "nl2k_v4.08_ehgg.nl2"
				isEducation = True
			Case "nl2k_v4.08_ehgr.nl2"
				isEducation = True
			Case "nl2k_v4.08_ehho.nl2"
				myTitle = "NL2000 v4.08 EHHO"
				isEducation = True
			Case "nl2k_v4.08_ehhv.nl2"
				myTitle = "NL2000 v4.08 EHHV"
				myIdenticalPackage = "NL2000 v5.01 EHHV"
				isEducation = True
			Case "nl2k_v4.08_fireworks.nl2"
			Case "nl2k_v4.08_libraries.nl2"
			Case "nl2k_v4.08_middenmeer.nl2"
				myIdenticalPackage = "NL2000 v5.01 Middenmeer"
				isEducation = True
			Case "nl2k_v4.08_traffic.nl2"
			Case "nl2k_v4.08_traffic_prepar3d.nl2"
			Case "nl2k_v4.09_3d.nl2"
			Case "nl2k_v4.09_autogen_upgrade.nl2"
			Case "nl2k_v4.09_eheh.nl2"
				isEducation = True
			Case "nl2k_v4.09_ehgg.nl2"
				isEducation = True
			Case "nl2k_v4.09_ehgr.nl2"
				isEducation = True
			Case "nl2k_v4.09_ehkd.nl2"
				isEducation = True
			Case "nl2k_v4.09_ehow.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHOW"
				isEducation = True
			Case "nl2k_v4.09_ehrd.nl2"
				isEducation = True
			Case "nl2k_v4.09_ehst.nl2"
				myTitle = "NL2000 v4.09 EHST"
				myIdenticalPackage = "NL2000 v5.01 EHST"
				isEducation = True
			Case "nl2k_v4.09_ehte.nl2"
				isEducation = True
			Case "nl2k_v4.09_libraries.nl2"
			Case "nl2k_v4.10_3d.nl2"
			Case "nl2k_v4.10_ehbk.nl2"
				isEducation = True
			Case "nl2k_v4.10_eheh.nl2"
				isEducation = True
			Case "nl2k_v4.10_ehgg.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHGG"
				isEducation = True
			Case "nl2k_v4.10_ehho.nl2"
				myTitle = "NL2000 v4.10 EHHO"
				myIdenticalPackage = "NL2000 v5.01 EHHO"
				isEducation = True
			Case "nl2k_v4.10_ehkd.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHKD"
				isEducation = True
			Case "nl2k_v4.10_ehrd.nl2"
				isEducation = True
			Case "nl2k_v4.10_ehte.nl2"
				isEducation = True
			Case "nl2k_v4.10_heliports.nl2"
				myIdenticalPackage = "NL2000 v5.01 Heliports"
				isEducation = True
			Case "nl2k_v4.10_libraries.nl2"
			Case "nl2k_v4.11_3d.nl2"
			Case "nl2k_v4.11_ehal.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHAL"
				isEducation = True
			Case "nl2k_v4.11_ehbd.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHBD"
				isEducation = True
			Case "nl2k_v4.11_ehbk.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHBK"
				isEducation = True
			Case "nl2k_v4.11_ehdl.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHDL"
				isEducation = True
			Case "nl2k_v4.11_eheh.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHEH"
				isEducation = True
			Case "nl2k_v4.11_ehgr.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHGR"
				isEducation = True
			Case "nl2k_v4.11_ehle.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHLE"
				isEducation = True
			Case "nl2k_v4.11_ehlw.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHLW"
				isEducation = True
			Case "nl2k_v4.11_ehrd.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHRD"
				isEducation = True
			Case "nl2k_v4.11_ehte.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHTE"
				isEducation = True
			Case "nl2k_v4.11_ehtw.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHTW"
				isEducation = True
			Case "nl2k_v4.11_ehvk.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHVK"
				isEducation = True
			Case "nl2k_v4.11_ehwo.nl2"
				myIdenticalPackage = "NL2000 v5.01 EHWO"
				isEducation = True
			Case "nl2k_v4.11_libraries.nl2"
			Case "nl2k_v4.12_libraries.nl2"
			Case "nl2k_v4.12_windparken.nl2"
			Case "nl2k_v5.01_3d.nl2"
			Case "nl2k_v5.01_ehal.nl2"
				' The 5.01 cases rewrite most header fields: Name, Title, DestDir, minimum
				' installer version and prerequisite. The install folder therefore follows this
				' table rather than the file, and a later savePackage writes these values in the
				' second header format, since the version is then non-blank.
				myName = "NL2000 v5.0 EHAL"
				myTitle = "NL2000 v5.01 EHAL"
				myDestDir = "nl2k_v5_EHAL"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.11 EHAL"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_eham.nl2"
				myName = "NL2000 v5.0 EHAM"
				myTitle = "NL2000 v5.01 EHAM"
				myDestDir = "nl2k_v5_EHAM"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.06 EHAM"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehbd.nl2"
				myName = "NL2000 v5.0 EHBD"
				myTitle = "NL2000 v5.01 EHBD"
				myDestDir = "nl2k_v5_EHBD"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.11 EHBD"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehbk.nl2"
				myName = "NL2000 v5.0 EHBK"
				myTitle = "NL2000 v5.01 EHBK"
				myDestDir = "nl2k_v5_EHBK"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.11 EHBK"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehdl.nl2"
				myName = "NL2000 v5.0 EHDL"
				myTitle = "NL2000 v5.01 EHDL"
				myDestDir = "nl2k_v5_EHDL"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.11 EHDL"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehdp.nl2"
				myName = "NL2000 v5.0 EHDP"
				myTitle = "NL2000 v5.01 EHDP"
				myDestDir = "nl2k_v5_EHDP"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.08 EHDP"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehdr.nl2"
				myName = "NL2000 v5.0 EHDR"
				myTitle = "NL2000 v5.01 EHDR"
				myDestDir = "nl2k_v5_EHDR"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.08 EHDR"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_eheh.nl2"
				myName = "NL2000 v5.0 EHEH"
				myTitle = "NL2000 v5.01 EHEH"
				myDestDir = "nl2k_v5_EHEH"
				myPrerequired = "NL2000 v5.01 libraries"
				myMinInstallerVersion = "V4.0.96"
				myIdenticalPackage = "NL2000 v4.11 EHEH"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehgg.nl2"
				myName = "NL2000 v5.0 EHGG"
				myTitle = "NL2000 v5.01 EHGG"
				myDestDir = "nl2k_v5_EHGG"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.10 EHGG"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehgr.nl2"
				myName = "NL2000 v5.0 EHGR"
				myTitle = "NL2000 v5.01 EHGR"
				myDestDir = "nl2k_v5_EHGR"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.11 EHGR"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehho.nl2"
				myName = "NL2000 v5.0 EHHO"
				myTitle = "NL2000 v5.01 EHHO"
				myDestDir = "nl2k_v5_EHHO"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.10 EHHO"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehhv.nl2"
				myName = "NL2000 v5.0 EHHV"
				myTitle = "NL2000 v5.01 EHHV"
				myDestDir = "nl2k_v5_EHHV"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.08 EHHV"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehkd.nl2"
				myName = "NL2000 v5.0 EHKD"
				myTitle = "NL2000 v5.01 EHKD"
				myDestDir = "nl2k_v5_EHKD"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.10 EHKD"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehle.nl2"
				myName = "NL2000 v5.0 EHLE"
				myTitle = "NL2000 v5.01 EHLE"
				myDestDir = "nl2k_v5_EHLE"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.11 EHLE"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehlw.nl2"
				myName = "NL2000 v5.0 EHLW"
				myTitle = "NL2000 v5.01 EHLW"
				myDestDir = "nl2k_v5_EHLW"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.11 EHLW"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehmz.nl2"
				myName = "NL2000 v5.0 EHMZ"
				myTitle = "NL2000 v5.01 EHMZ"
				myDestDir = "nl2k_v5_EHMZ"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.07 EHMZ"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehnp.nl2"
				myName = "NL2000 v5.0 EHNP"
				myTitle = "NL2000 v5.01 EHNP"
				myDestDir = "nl2k_v5_EHNP"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.0 EHNP"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehow.nl2"
				myName = "NL2000 v5.0 EHOW"
				myTitle = "NL2000 v5.01 EHOW"
				myDestDir = "nl2k_v5_EHOW"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.09 EHOW"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehrd.nl2"
				myName = "NL2000 v5.0 EHRD"
				myTitle = "NL2000 v5.01 EHRD"
				myDestDir = "nl2k_v5_EHRD"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.11 EHRD"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehsb.nl2"
				myName = "NL2000 v5.0 EHSB"
				myTitle = "NL2000 v5.01 EHSB"
				myDestDir = "nl2k_v5_EHSB"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.05 EHSB"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehsb80.nl2"
				myName = "NL2000 v5.0 EHSB 1980"
				myTitle = "NL2000 v5.01 EHSB 1980"
				myDestDir = "nl2k_v5_EHSB80"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.05 EHSB 1980"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehse.nl2"
				myName = "NL2000 v5.0 EHSE"
				myTitle = "NL2000 v5.01 EHSE"
				myDestDir = "nl2k_v5_EHSE"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.03 EHSE"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehst.nl2"
				myName = "NL2000 v5.0 EHST"
				myTitle = "NL2000 v5.01 EHST"
				myDestDir = "nl2k_v5_EHST"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.09 EHST"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehte.nl2"
				myName = "NL2000 v5.0 EHTE"
				myTitle = "NL2000 v5.01 EHTE"
				myDestDir = "nl2k_v5_EHTE"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.11 EHTE"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehtl.nl2"
				myName = "NL2000 v5.0 EHTL"
				myTitle = "NL2000 v5.01 EHTL"
				myDestDir = "nl2k_v5_EHTL"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.02 EHTL"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehtw.nl2"
				myName = "NL2000 v5.0 EHTW"
				myTitle = "NL2000 v5.01 EHTW"
				myDestDir = "nl2k_v5_EHTW"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.11 EHTW"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehtw_active.nl2"
				myName = "NL2000 v5.0 EHTW active"
				myTitle = "NL2000 v5.01 EHTW active"
				myDestDir = "nl2k_v5_EHTW_active"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.05 EHTW active"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehtx.nl2"
				myName = "NL2000 v5.0 EHTX"
				myTitle = "NL2000 v5.01 EHTX"
				myDestDir = "nl2k_v5_EHTX"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.0 EHTX"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehvb.nl2"
				myName = "NL2000 v5.0 EHVB"
				myTitle = "NL2000 v5.01 EHVB"
				myDestDir = "nl2k_v5_EHVB"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.02 EHVB"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehvb_closed.nl2"
				myName = "NL2000 v5.0 EHVB closed"
				myTitle = "NL2000 v5.01 EHVB closed"
				myDestDir = "nl2k_v5_EHVB_closed"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.02 EHVB closed"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehvk.nl2"
				myName = "NL2000 v5.0 EHVK"
				myTitle = "NL2000 v5.01 EHVK"
				myDestDir = "nl2k_v5_EHVK"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.11 EHVK"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehvo.nl2"
				myName = "NL2000 v5.0 EHVO"
				myTitle = "NL2000 v5.01 EHVO"
				myDestDir = "nl2k_v5_EHVO"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.07 EHVO"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_ehwo.nl2"
				myIdenticalPackage = "NL2000 v4.11 EHWO"
				myName = "NL2000 v5.0 EHWO"
				myTitle = "NL2000 v5.01 EHWO"
				myDestDir = "nl2k_v5_EHWO"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_libraries.nl2"
			Case "nl2k_v5.01_resample_dr.nl2"
			Case "nl2k_v5.01_resample_dr_50cm.nl2"
			Case "nl2k_v5.01_resample_fl.nl2"
			Case "nl2k_v5.01_resample_fl_50cm.nl2"
			Case "nl2k_v5.01_resample_fr.nl2"
			Case "nl2k_v5.01_resample_fr_50cm.nl2"
			Case "nl2k_v5.01_resample_ge.nl2"
			Case "nl2k_v5.01_resample_ge_50cm.nl2"
			Case "nl2k_v5.01_resample_gr.nl2"
			Case "nl2k_v5.01_resample_gr_50cm.nl2"
			Case "nl2k_v5.01_resample_li.nl2"
			Case "nl2k_v5.01_resample_li_50cm.nl2"
			Case "nl2k_v5.01_resample_nb.nl2"
			Case "nl2k_v5.01_resample_nb_50cm.nl2"
			Case "nl2k_v5.01_resample_nh.nl2"
			Case "nl2k_v5.01_resample_nh_50cm.nl2"
			Case "nl2k_v5.01_resample_ov.nl2"
			Case "nl2k_v5.01_resample_ov_50cm.nl2"
			Case "nl2k_v5.01_resample_ut.nl2"
			Case "nl2k_v5.01_resample_ut_50cm.nl2"
			Case "nl2k_v5.01_resample_ze.nl2"
			Case "nl2k_v5.01_resample_ze_50cm.nl2"
			Case "nl2k_v5.01_resample_zh.nl2"
			Case "nl2k_v5.01_resample_zh_50cm.nl2"
			Case "nl2k_v5.01_traffic_prepar3d.nl2"
			Case "nl2k_v5.01_education.nl2"
				myName = "NL2000 v5.0 education"
				myTitle = "NL2000 v5.01 education"
				myDestDir = "nl2k_v5_education"
				myMinInstallerVersion = "V4.0.96"
				myPrerequired = "NL2000 v5.01 libraries"
				myIdenticalPackage = "NL2000 v4.0 education"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_axel.nl2"
				myName = "NL2000 v5.0 Axel"
				myTitle = "NL2000 v5.01 Axel"
				myDestDir = "nl2k_v5_Axel"
				myPrerequired = "NL2000 v5.01 libraries"
				myMinInstallerVersion = "V4.0.96"
				myIdenticalPackage = "NL2000 v4.08 Axel"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_glidersites.nl2"
				myName = "NL2000 v5.0 Glidersites"
				myTitle = "NL2000 v5.01 Glidersites"
				myDestDir = "nl2k_v5_Glidersites"
				myPrerequired = "NL2000 v5.01 libraries"
				myMinInstallerVersion = "V4.0.96"
				myIdenticalPackage = "NL2000 v4.07 Glidersites"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_heliports.nl2"
				myName = "NL2000 v5.0 Heliports"
				myTitle = "NL2000 v5.01 Heliports"
				myDestDir = "nl2k_v5_Heliports"
				myPrerequired = "NL2000 v5.01 libraries"
				myMinInstallerVersion = "V4.0.96"
				myIdenticalPackage = "NL2000 v4.10 Heliports"
				isPrepar3dV4 = True
			Case "nl2k_v5.01_middenmeer.nl2"
				myName = "NL2000 v5.0 Middenmeer"
				myTitle = "NL2000 v5.01 Middenmeer"
				myDestDir = "nl2k_v5_Middenmeer"
				myPrerequired = "NL2000 v5.01 libraries"
				myMinInstallerVersion = "V4.0.96"
				myIdenticalPackage = "NL2000 v4.08 Middenmeer"
				isPrepar3dV4 = True
			' Releases 5.02 to 5.99 ending in the same suffix share one case here, thanks to the
			' normalisation above.
			Case "nl2k_v5.xx_3d.nl2"
			Case "nl2k_v5.xx_libraries.nl2"
			Case "nl2k_v5.xx_ehal.nl2"
				' For releases from 5.02 on, only Name is replaced; Title, DestDir and the other
				' fields come from the header.
				myName = "NL2000 v5.0 EHAL"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_eham.nl2"
				myName = "NL2000 v5.0 EHAM"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehbd.nl2"
				myName = "NL2000 v5.0 EHBD"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehbk.nl2"
				myName = "NL2000 v5.0 EHBK"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehdl.nl2"
				myName = "NL2000 v5.0 EHDL"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehdp.nl2"
				myName = "NL2000 v5.0 EHDP"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehdr.nl2"
				myName = "NL2000 v5.0 EHDR"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_eheh.nl2"
				myName = "NL2000 v5.0 EHEH"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehgg.nl2"
				myName = "NL2000 v5.0 EHGG"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehgr.nl2"
				myName = "NL2000 v5.0 EHGR"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehho.nl2"
				myName = "NL2000 v5.0 EHHO"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehhv.nl2"
				myName = "NL2000 v5.0 EHHV"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehkd.nl2"
				myName = "NL2000 v5.0 EHKD"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehle.nl2"
				myName = "NL2000 v5.0 EHLE"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehlw.nl2"
				myName = "NL2000 v5.0 EHLW"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehmz.nl2"
				myName = "NL2000 v5.0 EHMZ"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehow.nl2"
				myName = "NL2000 v5.0 EHOW"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehrd.nl2"
				myName = "NL2000 v5.0 EHRD"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehsb.nl2"
				myName = "NL2000 v5.0 EHSB"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehsb80.nl2"
				myName = "NL2000 v5.0 EHSB 1980"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehse.nl2"
				myName = "NL2000 v5.0 EHSE"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehst.nl2"
				myName = "NL2000 v5.0 EHST"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehte.nl2"
				myName = "NL2000 v5.0 EHTE"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehtl.nl2"
				myName = "NL2000 v5.0 EHTL"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehtw.nl2"
				myName = "NL2000 v5.0 EHTW"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehtw_active.nl2"
				myName = "NL2000 v5.0 EHTW active"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehtx.nl2"
				myName = "NL2000 v5.0 EHTX"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehvb.nl2"
				myName = "NL2000 v5.0 EHVB"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehvb_closed.nl2"
				myName = "NL2000 v5.0 EHVB closed"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehvk.nl2"
				myName = "NL2000 v5.0 EHVK"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehvo.nl2"
				myName = "NL2000 v5.0 EHVO"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_ehwo.nl2"
				myName = "NL2000 v5.0 EHWO"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_resample_dr.nl2"
			Case "nl2k_v5.xx_resample_dr_50cm.nl2"
			Case "nl2k_v5.xx_resample_fl.nl2"
			Case "nl2k_v5.xx_resample_fl_50cm.nl2"
			Case "nl2k_v5.xx_resample_fr.nl2"
			Case "nl2k_v5.xx_resample_fr_50cm.nl2"
			Case "nl2k_v5.xx_resample_ge.nl2"
			Case "nl2k_v5.xx_resample_ge_50cm.nl2"
			Case "nl2k_v5.xx_resample_gr.nl2"
			Case "nl2k_v5.xx_resample_gr_50cm.nl2"
			Case "nl2k_v5.xx_resample_li.nl2"
			Case "nl2k_v5.xx_resample_li_50cm.nl2"
			Case "nl2k_v5.xx_resample_nb.nl2"
			Case "nl2k_v5.xx_resample_nb_50cm.nl2"
			Case "nl2k_v5.xx_resample_nh.nl2"
			Case "nl2k_v5.xx_resample_nh_50cm.nl2"
			Case "nl2k_v5.xx_resample_ov.nl2"
			Case "nl2k_v5.xx_resample_ov_50cm.nl2"
			Case "nl2k_v5.xx_resample_ut.nl2"
			Case "nl2k_v5.xx_resample_ut_50cm.nl2"
			Case "nl2k_v5.xx_resample_ze.nl2"
			Case "nl2k_v5.xx_resample_ze_50cm.nl2"
			Case "nl2k_v5.xx_resample_zh.nl2"
			Case "nl2k_v5.xx_resample_zh_50cm.nl2"
			Case "nl2k_v5.xx_traffic_prepar3d.nl2"
			Case "nl2k_v5.xx_education.nl2"
				myName = "NL2000 v5.0 education"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_axel.nl2"
				myName = "NL2000 v5.0 Axel"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_glidersites.nl2"
				myName = "NL2000 v5.0 Glidersites"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_heliports.nl2"
				myName = "NL2000 v5.0 Heliports"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_middenmeer.nl2"
				myName = "NL2000 v5.0 Middenmeer"
				isPrepar3dV4 = True
			Case "nl2k_v5.xx_moving_objects.nl2"
				isPrepar3dV4 = True
			' For unknown file names, a message is shown and the process exits with code 1, but
			' only under one specific account name. For anyone else, the method continues as for
			' an empty case and marks all simulators supported.
			Case Else
				If Environment.UserName = "builduser" Then
					MessageBox.Show("Error in correctpackagedata missing: " & Path.GetFileName(filename))
					Environment.Exit(1)
				End If

		End Select
		' Each of the three blocks writes all nine listed members, so the outcome does not depend
		' on the header's flags. No single case sets both the education flag and the PREPAR3DV4
		' flag.
		If isEducation Then
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.ESP).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.FSW).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.FSX).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.FSXSTEAM).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3D).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV2).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV3).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV4).SimulatorSupported = False
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV5).SimulatorSupported = False
			myCheckSimulators = True
		End If

		' Packages flagged for PREPAR3DV4 mark only PREPAR3DV4 and PREPAR3DV5 as supported.
		If isPrepar3dV4 Then
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.ESP).SimulatorSupported = False
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.FSW).SimulatorSupported = False
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.FSX).SimulatorSupported = False
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.FSXSTEAM).SimulatorSupported = False
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3D).SimulatorSupported = False
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV2).SimulatorSupported = False
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV3).SimulatorSupported = False
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV4).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV5).SimulatorSupported = True
			myCheckSimulators = True
		End If
		'Needed for upgrading the shipment table
		If Not (isPrepar3dV4) And Not (isEducation) Then
			' Packages with neither flag, including unknown names outside that specific account,
			' are marked supported on all nine members.
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.ESP).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.FSW).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.FSX).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.FSXSTEAM).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3D).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV2).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV3).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV4).SimulatorSupported = True
			mySimulatorData(NL2000_enums.FLIGHT_SIMULATORS.PREPAR3DV5).SimulatorSupported = True
			myCheckSimulators = True
		End If
	End Sub
End Class
