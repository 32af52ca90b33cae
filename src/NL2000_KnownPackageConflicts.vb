''' <summary>
''' Holds pairs of package identifier fragments, filled by the constructor in a fixed order; each
''' pair keeps its two strings as given, and one fragment can appear in several pairs, as
''' traffic_prepar3d does with both traffic. and traffic_fsx.
''' </summary>
Public Class NL2000_KnownPackageConflicts
    ''' <summary>
    ''' A public, mutable list, so callers can read the seven built-in pairs or add more.
    ''' </summary>
    Public KnownConflicts As New List(Of NL2000_KnownPackageConflict)
    Public Sub New()
        KnownConflicts.Add(New NL2000_KnownPackageConflict("ehsb80", "ehsb"))
        KnownConflicts.Add(New NL2000_KnownPackageConflict("ehtw_active", "ehtw"))
        KnownConflicts.Add(New NL2000_KnownPackageConflict("ehvb_closed", "ehvb"))
        KnownConflicts.Add(New NL2000_KnownPackageConflict("_3d", "exclude"))
        KnownConflicts.Add(New NL2000_KnownPackageConflict("traffic_prepar3d", "traffic."))
        KnownConflicts.Add(New NL2000_KnownPackageConflict("traffic_fsx", "traffic."))
        KnownConflicts.Add(New NL2000_KnownPackageConflict("traffic_prepar3d", "traffic_fsx"))
    End Sub
End Class

Public Class NL2000_KnownPackageConflict
    Public package1 As String
    Public package2 As String
    Public Sub New(p1 As String, p2 As String)
        package1 = p1
        package2 = p2
    End Sub
End Class
