''' <summary>
''' Only the exact, case-sensitive names listed are obsolete. packagetitle is never consulted, and
''' every other name returns False.
''' </summary>
Public Class NL2000_ObsoletePackages
    ' packages to uninstall

    ' yes, naïve, the following code needs to be replaced by a list, loaded from a csv file
    ' consider not setting the version of a package, but setting if a package is OBSOLETE

    Public Shared Function IsObsolete(packagename As String, packagetitle As String)
        ' unqiue identifires are name (without version number) an detorypath
        If packagename = "NL2000 v4.0 libraries" Then Return True
        If packagename = "NL2000 v4.0 3D" Then Return True
        If packagename = "NL2000 v4.0 Traffic Prepar3D" Then Return True
        If packagename = "NL2000 v4.0 Traffic" Then Return True
        Return False
    End Function
End Class
