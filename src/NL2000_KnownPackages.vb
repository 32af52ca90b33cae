Public Class NL2000_KnownPackages
    Private myPackages As New Collection

    Public Sub New()
        Init()
    End Sub

    ''' <summary>
    ''' The order of the calls here is the priority: the n-th identifier added gets priority n, so
    ''' eham is 1 and libraries is 59. Inserting or removing a line shifts every later priority.
    ''' </summary>
    Private Sub Init()

        ' main files - NL2000_starter uses the priority of the package to decide if a reference to it should be added in scenery.cfg
        ' the numbers are decreased starting at 250
        ' should an icaooxx package not be included in the next release, getPriority will implicitly corresponds with the number of files in a release. 
        ' if icaooxx is not included, its place will be taken by the folowing package (essentially update at higher priority)

        AddPackage("eham")
        AddPackage("ehal")
        AddPackage("ehbd")
        AddPackage("ehbk")
        AddPackage("ehdl")
        AddPackage("ehdp")
        AddPackage("ehdr")
        AddPackage("eheh")
        AddPackage("ehgg")
        AddPackage("ehgr")
        AddPackage("ehho")
        AddPackage("ehhv")
        AddPackage("ehkd")
        AddPackage("ehle")
        AddPackage("ehlw")
        AddPackage("ehmz")
        AddPackage("ehnp")
        AddPackage("ehow")
        AddPackage("ehrd")
        AddPackage("ehsb")
        AddPackage("ehsb80")
        AddPackage("ehse")
        AddPackage("ehst")
        AddPackage("ehte")
        AddPackage("ehtl")
        AddPackage("ehtw")
        AddPackage("ehtw_active")
        AddPackage("ehtx")
        AddPackage("ehvb")
        AddPackage("ehvb_closed")
        AddPackage("ehvk")
        AddPackage("ehvo")
        AddPackage("ehwo")
        AddPackage("axel")
        AddPackage("heliports")
        AddPackage("middenmeer")
        AddPackage("glidersites")
        AddPackage("windparken")
        AddPackage("3d")
        AddPackage("fireworks")
        AddPackage("moving_objects")
        AddPackage("fotoscenery_object_excludes")
        AddPackage("traffic")
        AddPackage("education")
        AddPackage("tree_upgrade")
        AddPackage("autogen_upgrade")
        AddPackage("resample_dr")
        AddPackage("resample_fl")
        AddPackage("resample_fr")
        AddPackage("resample_ge")
        AddPackage("resample_gr")
        AddPackage("resample_li")
        AddPackage("resample_nb")
        AddPackage("resample_nh")
        AddPackage("resample_ov")
        AddPackage("resample_ut")
        AddPackage("resample_ze")
        AddPackage("resample_zh")
        AddPackage("libraries")
    End Sub

    ''' <summary>
    ''' Identifiers must be lowercase, because getPriority compares them against a lowercased
    ''' filename.
    ''' </summary>
    Private Sub AddPackage(identifier As String)
        myPackages.Add(identifier)
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the last identifier found anywhere in the filename, or -1
    ''' when none match. Example: "ehsb80.nl2" contains both "ehsb" (20) and "ehsb80" (21), so the
    ''' result is 21.
    ''' </summary>
    Public Function getPriority(filename As String) As Integer
        Dim packagename As String
        Dim teller = 0
        Dim result As Integer = -1
        ' filename must not be Nothing, because ToLower would throw.
        For Each packagename In myPackages
            teller += 1
            ' This is a substring match, so a longer identifier listed after its prefix, such as
            ' ehtw_active after ehtw, wins.
            If filename.ToLower.IndexOf(packagename) <> -1 Then
                result = teller 'maximum is highest
            End If
        Next

        ' if the package has no prio, the package is unknown, and will always be present. DO NOT TAMper in the scenery.cfg if we end up here...
        If result = -1 Then
            If Environment.UserName = "Renlavio" Then Stop
        End If

        Return result
    End Function
End Class
