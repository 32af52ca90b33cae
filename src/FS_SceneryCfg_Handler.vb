Imports System.Text
Imports System.IO

''' <summary>
''' Reads and rewrites the simulator's scenery.cfg. Load must run first, because myFileName and
''' myAreas stay Nothing until it does.
''' </summary>
Public Class FS_SceneryCfg_Handler
    Private myFileName As String
    Private myAreas As Collection
    Private myFlightSimulatorType As NL2000_enums.FLIGHT_SIMULATORS
    ''' <summary>
    ''' ISO-8859-1 maps every byte 0-255 to one character, so lines read and written back keep their
    ''' original bytes.
    ''' </summary>
    Private myEncoding As Encoding = Encoding.GetEncoding("ISO-8859-1")

    Private myKnownPackages As NL2000_KnownPackages

    Public Sub New(ByVal flightSimulatorType As NL2000_enums.FLIGHT_SIMULATORS, knownPackages As NL2000_KnownPackages)
        MyBase.New()
        myFlightSimulatorType = flightSimulatorType
        myKnownPackages = knownPackages
    End Sub

    ''' <summary>
    ''' A line belongs to the most recent [Area.] header, so lines before the first header are
    ''' ignored. Integer.Parse and CBool throw on malformed values.
    ''' </summary>
    Public Sub Load(ByVal FileName As String)
        Dim oSR As System.IO.StreamReader
        Dim sLine As String
        Dim sArea As FS_SceneryArea = Nothing

        myFileName = FileName
        myAreas = New Collection

        oSR = New System.IO.StreamReader(FileName, myEncoding)
        Try
            While Not oSR.EndOfStream
                sLine = oSR.ReadLine
                ' A length above 9 needs at least "[Area." plus four characters, as in "[Area.001]"
                ' (10 characters).
                If sLine.Length > 9 AndAlso sLine.Substring(0, 6).ToLower = "[area." Then
                    sArea = New FS_SceneryArea
                    myAreas.Add(sArea)
                    ' Example: "[Area.012]" becomes "012]", then "012", then 12.
                    sArea.Area = Integer.Parse(sLine.Substring(6).Replace("]", "").Trim)
                End If
                If Not IsNothing(sArea) Then
                    If sLine.Length > 6 AndAlso sLine.Substring(0, 6).ToLower = "title=" Then sArea.Title = sLine.Substring(6)
                    If sLine.Length > 11 AndAlso sLine.Substring(0, 11).ToLower = "texture_id=" Then sArea.Texture_ID = sLine.Substring(11)
                    If sLine.Length > 6 AndAlso sLine.Substring(0, 6).ToLower = "local=" Then sArea.Local = sLine.Substring(6)
                    If sLine.Length > 6 AndAlso sLine.Substring(0, 6).ToLower = "layer=" Then sArea.Layer = sLine.Substring(6)
                    ' A length above 10 admits "Active=TRUE" (11 characters). CBool accepts True/False
                    ' text in any case and throws on anything else.
                    If sLine.Length > 10 AndAlso sLine.Substring(0, 7).ToLower = "active=" Then sArea.Active = CBool(sLine.Substring(7).Trim)
                    If sLine.Length > 12 AndAlso sLine.Substring(0, 9).ToLower = "required=" Then sArea.Required = CBool(sLine.Substring(9).Trim)
                End If
            End While
        Finally
            oSR.Close()
        End Try

    End Sub

    ''' <summary>
    ''' The match is exact and case-sensitive against the untrimmed title text, and the first match
    ''' is returned. Returns Nothing when no area matches.
    ''' </summary>
    Public Function findArea(title As String) As FS_SceneryArea
        For Each area As FS_SceneryArea In myAreas
            If area.Title = title Then Return area
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Rewrites the file into a .nl2 copy. Existing nl2000/nl2k blocks are dropped, areas and
    ''' layers at or after the insertion point are shifted up by packages.Count, and the packages
    ''' are written at that point. Without an insertion point they are appended at the end. The copy
    ''' then replaces the original and is reloaded.
    ''' </summary>
    Public Sub applyNL2000(packages As Collection, nl2000Path As String)
        ' insert las packages
        Dim allLines As New Collection
        Dim sl As String
        Dim areas As New Collection
        Dim sa As FS_SceneryArea = Nothing
        Dim newFileName As String = myFileName + ".nl2"
        Dim oSR As StreamReader = New StreamReader(myFileName, myEncoding)
        Try
            While Not oSR.EndOfStream
                sl = oSR.ReadLine
                If sl.Length > 9 AndAlso sl.Substring(0, 6).ToLower = "[area." Then
                    sa = New FS_SceneryArea
                    areas.Add(sa)
                    sa.Area = Integer.Parse(sl.Substring(6).Replace("]", "").Trim)
                End If
                If Not IsNothing(sa) Then
                    If sl.Length > 6 AndAlso sl.Substring(0, 6).ToLower = "title=" Then sa.Title = sl.Substring(6)
                    ' CInt throws if a Layer value is not numeric.
                    If sl.Length > 6 AndAlso sl.Substring(0, 6).ToLower = "layer=" Then sa.Layer = CInt(sl.Substring(6))
                    If sl.Length > 6 AndAlso sl.Substring(0, 6).ToLower = "local=" Then sa.Local = sl.Substring(6)
                End If

                allLines.Add(sl)
            End While
        Finally
            oSR.Close()
        End Try

        ' find the highest area number
        Dim MaxNumber As Integer = -1
        For Each sa In areas
            If sa.Area > MaxNumber Then MaxNumber = sa.Area
        Next

        Dim MaxLayer As Integer = -1
        For Each sa In areas
            If sa.Layer > MaxLayer Then MaxLayer = sa.Layer
        Next

        ' find the nl2000 files
        Dim areaNl2000 As New Collection
        Dim MinNumberNl2000 As Integer = 99999
        Dim MinLayerNl2000 As Integer = 99999
        Dim MaxNumberNl2000 As Integer = -99999
        Dim MaxLayerNl2000 As Integer = -99999
        For Each sa In areas
            If Not IsNothing(sa.Title) AndAlso (sa.Title.ToLower.Contains("nl2000") Or sa.Title.ToLower.Contains("nl2k")) Then
                ' Keyed by area number, so a number that appears twice is counted once.
                If Not areaNl2000.Contains("k" & sa.Area) Then
                    areaNl2000.Add(sa, "k" & sa.Area)
                    ' on some occations there might ba nl2000 files before the starter ones
                    ' the index of nl2000starter and the nl2000 like files needs to be consistent
                    ' therefore, search for the lowest and highest
                    If sa.Layer < MinLayerNl2000 Then MinLayerNl2000 = sa.Layer
                    If sa.Layer > MaxLayerNl2000 Then MaxLayerNl2000 = sa.Layer
                    If sa.Area < MinNumberNl2000 Then MinNumberNl2000 = sa.Area
                    If sa.Area > MaxNumberNl2000 Then MaxNumberNl2000 = sa.Area
                End If
            End If
        Next

        ' find the ftx files
        Dim areaFtx As New Collection
        Dim MinNumberFtx As Integer = 99999
        Dim MinLayerFtx As Integer = 99999
        For Each sa In areas
            If Not IsNothing(sa.Title) AndAlso sa.Title.ToLower.Contains("ftx_") Then
                If Not areaFtx.Contains("k" & sa.Area) Then
                    areaFtx.Add(sa, "k" & sa.Area)
                    If sa.Layer < MinLayerFtx Then MinLayerFtx = sa.Layer
                    If sa.Area < MinNumberFtx Then MinNumberFtx = sa.Area
                End If
            End If
        Next

        ' define the first package insertion
        ' the first nl2000 file should be omitted
        Dim firstSceneryInsert As Integer = 99999
        Dim firstLayerInsert As Integer = 99999
        ' if there are no nl2000 files, the starter is the actual first nl2000 file
        If MinNumberNl2000 <> 99999 Then
            ' With no nl2000 block, both values stay 99999. No header matches that number, so the
            ' packages are appended at the end instead.
            firstSceneryInsert = MinNumberNl2000
            firstLayerInsert = MinLayerNl2000
        End If
        ' in that case Ftx comes first
        If MinNumberFtx <> 99999 Then
            ' An ftx_ block takes precedence over nl2000 blocks for the insertion point, even when
            ' it lies after them.
            firstSceneryInsert = MinNumberFtx
            firstLayerInsert = MinLayerFtx
        End If

        Dim f_inserted As Boolean = False

        Dim sw As New StreamWriter(newFileName, False, myEncoding)
        Dim lastline As String = ""
        Dim SkipLine As Boolean = False
        Dim nextSceneryInsert As Integer = firstSceneryInsert
        Dim nextLayerInsert As Integer = firstLayerInsert
        For Each l As String In allLines

            ' check to see if we are in the area
            If l.Length > 6 AndAlso l.Substring(0, 6).ToLower = "[area." Then
                ' The packages are written before this header line, so they take the numbers
                ' starting at firstSceneryInsert and the existing area moves up.
                Dim tmp As Integer = Integer.Parse(l.Substring(6).Replace("]", "").Trim)
                ' tmp is the current area
                ' if we found our first insertion point, insert our packages (while we are still in thaaaaaat section)
                If tmp = firstSceneryInsert Then
                    f_inserted = True
                    ' it clears that when the user adds or removes packages AFTER the first one, the activation order of all these packages are disturbed
                    ' therefore,...
                    writeNl2000Lines(packages, nextSceneryInsert, nextLayerInsert, sw, nl2000Path, lastline)
                End If
                ' check if we are in an nl2000 area
                If areaNl2000.Contains("k" & tmp) Then
                    ' now that we identified that we are in the nl2000 section, the number need to be increased
                    ' this is not done here (too early probably) 
                    SkipLine = True
                Else
                    ' SkipLine stays set until the next header, so an entire existing nl2000
                    ' block, header included, is left out of the copy. Lines before the first
                    ' header are always kept.
                    SkipLine = False
                End If
            End If
            ' if we are not in an existing nl2000 block, increase the area number of all areas after the first nl2000 file
            If Not SkipLine Then
                If l.Length > 6 Then
                    If l.Substring(0, 6).ToLower = "[area." Then
                        Dim tmp As Integer = Integer.Parse(l.Substring(6).Replace("]", "").Trim)
                        ' tmp is the current area
                        ' if we are not in the section that must be removed, 
                        If tmp >= firstSceneryInsert Then
                            tmp += packages.Count
                            ' Example: insertion at 10 with 3 packages turns "[Area.012]" into
                            ' "[Area.015]". D3 pads to at least three digits.
                            l = "[Area." + tmp.ToString("D3") + "]"
                        End If
                    End If
                    ' Every Layer line that is written out is reformatted as "Layer=" with D3
                    ' digits, even when its value is unchanged.
                    If l.Substring(0, 6).ToLower = "layer=" Then
                        Dim tmp As Integer = CInt(l.Substring(6))
                        If tmp >= firstLayerInsert Then
                            tmp += packages.Count
                        End If
                        l = "Layer=" + tmp.ToString("D3")
                    End If
                End If

                sw.WriteLine(l)
                ' Remembered so that writeNl2000Lines knows whether a separator line is needed
                ' before the new blocks.
                lastline = l
            End If
        Next

        ' insert nl2000 at the end of the scenery cfg, if no nl2000 exists
        If Not f_inserted Then

            ' On a file with no areas, MaxNumber and MaxLayer are -1, so numbering starts at 0.
            nextSceneryInsert = MaxNumber + 1
            nextLayerInsert = MaxLayer + 1
            writeNl2000Lines(packages, nextSceneryInsert, nextLayerInsert, sw, nl2000Path, lastline)
        End If

        sw.Close()

        IO.File.Delete(myFileName)
        IO.File.Move(newFileName, myFileName)
        ' Reload so that myAreas reflects the new numbering.
        Load(myFileName)
    End Sub

    ''' <summary>
    ''' Priorities run from 250 down to 1, so a higher-priority package gets a lower area number:
    ''' libraries (59) comes before eham (1). Packages with priority -1, update packages and
    ''' packages unsupported on this simulator are never written. getPriority is called 250 times
    ''' per package.
    ''' </summary>
    Private Sub writeNl2000Lines(packages As Collection, startArea As Integer, startLayer As Integer, sw As StreamWriter, nl2000Path As String, lastline As String)
        Dim nextSceneryInsert As Integer = startArea
        Dim nextLayerInsert As Integer = startLayer

        ' for the last entry in the last line, add a blank line, that will disappear in the FS people ini file (at least when not empty)
        ' in case the last line is empty, no extra lines are needed.
        If lastline.Trim <> "" Then
            ' Written as a single space, so the next call's lastline check still sees non-blank
            ' content.
            sw.WriteLine(" ")
        End If

        Dim p As NL2000_scenery_package
        ' loop thru the priorities
        ' priorities now start at 1 and increase up to the number of packages being updated/installed
        For priority = 250 To 1 Step -1
            For Each p In packages
                Dim doWrite As Boolean = True
                If p.IsUpdatePackage Then doWrite = False
                If p.CheckSimulators Then
                    doWrite = doWrite AndAlso p(myFlightSimulatorType).SimulatorSupported
                End If
                ' A package has exactly one priority, so it is written at most once.
                If doWrite AndAlso myKnownPackages.getPriority(p.DestDir + ".nl2") = priority Then
                    sw.WriteLine("[Area." + nextSceneryInsert.ToString("D3") + "]")
                    If p.Title Is Nothing Then
                        sw.WriteLine("Title=" + p.Name)
                    Else
                        sw.WriteLine("Title=" + p.Title)
                    End If
                    sw.WriteLine("Local=" + nl2000Path + "\" + p.DestDir)
                    sw.WriteLine("Layer=" + nextLayerInsert.ToString("D3"))
                    sw.WriteLine("Active=" + CStr(p(myFlightSimulatorType).IsActive))
                    sw.WriteLine("Required=FALSE")
                    sw.WriteLine(" ")
                    nextSceneryInsert += 1
                    nextLayerInsert += 1
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Removes every block carrying the area number cached by the last Load, and leaves the file
    ''' untouched when the title is not found. There is no reload, so myAreas still lists the
    ''' removed area until Load runs again.
    ''' </summary>
    Public Sub deleteArea(title As String)
        Dim area = findArea(title)
        If Not IsNothing(area) Then
            Dim newFileName As String = myFileName + ".nl2"
            Dim oSR As StreamReader = New StreamReader(myFileName, myEncoding)
            Dim oSW As StreamWriter = New StreamWriter(newFileName, False, myEncoding)
            Dim SkipLine As Boolean = False
            Dim l As String
            While Not oSR.EndOfStream
                l = oSR.ReadLine
                If l.Length > 9 AndAlso l.Substring(0, 6).ToLower = "[area." Then
                    ' Lines before the first header are always kept.
                    If Integer.Parse(l.Substring(6).Replace("]", "").Trim) = area.Area Then
                        SkipLine = True
                    Else
                        SkipLine = False
                    End If
                End If
                If Not SkipLine Then
                    oSW.WriteLine(l)
                End If
            End While
            oSW.Close()
            oSR.Close()
            System.IO.File.Delete(myFileName)
            System.IO.File.Move(newFileName, myFileName)
        End If
    End Sub

    ''' <summary>
    ''' Only existing Active= lines are rewritten, and the Local= line of the matching block is
    ''' repointed. The match flag is set from a Title line and stays on until the next Title line.
    ''' </summary>
    Public Sub activateArea(package As NL2000_scenery_package, active As Boolean, nl2000Path As String)
        ' just activate by either writing an active line, or by changing the active line

        Dim tmpFileName As String = myFileName + ".nl2"
        Dim sr As StreamReader = New StreamReader(myFileName, myEncoding)
        Dim sw As StreamWriter = New StreamWriter(tmpFileName, False, myEncoding)
        Dim activateThisArea = False
        Dim l As String
        While Not sr.EndOfStream
            l = sr.ReadLine
            If l.Length > 6 AndAlso l.Substring(0, 6).ToLower = "title=" Then
                Dim t As String = l.Substring(6).Trim
                activateThisArea = (t = package.Name) Or (t = package.Title)
            End If
            If activateThisArea Then
                If l.Length > 10 AndAlso l.Substring(0, 7).ToLower = "active=" Then
                    ' The key is written in lowercase, which is harmless because every reader here
                    ' compares keys case-insensitively.
                    l = "active=" + active.ToString.ToUpper
                End If
                If l.Length > 6 AndAlso l.Substring(0, 6).ToLower = "local=" Then
                    l = "Local=" + nl2000Path + "\" + package.DestDir
                End If
            End If
            sw.WriteLine(l)
        End While
        sw.Close()
        sr.Close()
        IO.File.Delete(myFileName)
        IO.File.Move(tmpFileName, myFileName)
    End Sub

    ''' <summary>
    ''' Returns the first Active value that follows a Title equal to title or name. Returns Nothing
    ''' when there is no such pair.
    ''' </summary>
    Public Function getActive(name As String, title As String) As Boolean?
        Dim sr As StreamReader = New StreamReader(myFileName, myEncoding)
        Dim activateThisArea = False
        Dim l As String
        While Not sr.EndOfStream
            l = sr.ReadLine
            If l.Length > 6 AndAlso l.Substring(0, 6).ToLower = "title=" Then
                Dim t As String = l.Substring(6).Trim
                activateThisArea = (t = title) Or (t = name)
            End If
            If l.Length > 10 AndAlso l.Substring(0, 7).ToLower = "active=" Then
                If activateThisArea Then
                    sr.Close()
                    ' CBool throws on text that is not a Boolean; the reader is closed before
                    ' returning.
                    Return CBool(l.Substring(7).Trim)
                End If
            End If
        End While
        sr.Close()
        Return Nothing
    End Function
End Class
