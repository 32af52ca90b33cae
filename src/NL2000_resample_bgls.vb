''' <summary>
''' Builds three fixed lookup lists of relative scenery paths (summer files, snow files and whole
''' directories) when an instance is created, covering the nl2k_v4 and nl2k_v5 trees. The
''' constructor fills all three collections at once through three small helpers, each of which
''' stores the path exactly as written and uses its lowercase form as the key. Callers can then test
''' membership or fetch entries by key, or walk the items in insertion order. Nothing else changes
''' the lists after construction, so every instance holds the same contents.
''' </summary>
Public Class NL2000_resample_bgls
    ''' <summary>
    ''' Holds 99 entries: 48 from the v4 tree, 48 matching v5 entries, and 3 extra v5_3D entries.
    ''' The keys are lowercased paths, and the values keep the original casing, such as "Scenery"
    ''' versus "scenery".
    ''' </summary>
    Public ResampleBglsSummer As New Collection
    ''' <summary>
    ''' Holds 28 entries, which are the 14 snow-numbered EHAM files for v4 and for v5. Each summer
    ''' EHAM file nl_SPL_7cm_resample_N has a snow counterpart with the same N, from 1 to 14.
    ''' </summary>
    Public ResampleBglsWinter As New Collection
    ''' <summary>
    ''' Holds 24 entries, which are the same 12 two-letter suffixes under both the v4 and v5
    ''' prefixes. These are single directory names rather than paths with separators.
    ''' </summary>
    Public ResampleDirs As New Collection

    ''' <summary>
    ''' Populates all three collections in a fixed order. Because Collection.Add throws on a
    ''' duplicate key, any repeated path here (compared after lowercasing) would make construction
    ''' itself fail. The current entries are all distinct, for example EHTW and EHTW_active, or EHVE
    ''' and EHVO sharing a file name under different folders.
    ''' </summary>
    Public Sub New()
        ' The v4 summer block runs from here through the two Heliports lines. EHAM contributes 14
        ' numbered files, and most other folders contribute one file whose name is the lowercased
        ' folder code plus "_resample".
        AddBglSummer("nl2k_v4_EHAL\scenery\ehal_resample")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_1")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_2")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_3")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_4")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_5")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_6")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_7")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_8")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_9")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_10")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_11")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_12")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_13")
        AddBglSummer("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_14")
        AddBglSummer("nl2k_v4_EHBD\scenery\ehbd_resample")
        AddBglSummer("nl2k_v4_EHBK\scenery\ehbk_resample")
        AddBglSummer("nl2k_v4_EHDL\scenery\ehdl_resample")
        AddBglSummer("nl2k_v4_EHDP\scenery\ehdp_resample")
        AddBglSummer("nl2k_v4_EHDR\scenery\ehdr_resample")
        AddBglSummer("nl2k_v4_EHEH\scenery\eheh_resample")
        AddBglSummer("nl2k_v4_EHGG\scenery\ehgg_resample")
        AddBglSummer("nl2k_v4_EHGR\scenery\ehgr_resample")
        AddBglSummer("nl2k_v4_EHHO\scenery\ehho_resample")
        AddBglSummer("nl2k_v4_EHHV\scenery\ehhv_resample")
        AddBglSummer("nl2k_v4_EHKD\scenery\ehkd_resample")
        AddBglSummer("nl2k_v4_EHLE\scenery\ehle_resample")
        AddBglSummer("nl2k_v4_EHLW\scenery\ehlw_resample")
        AddBglSummer("nl2k_v4_EHMZ\scenery\ehmz_resample")
        AddBglSummer("nl2k_v4_EHOW\scenery\ehow_resample")
        AddBglSummer("nl2k_v4_EHRD\scenery\ehrd_resample")
        AddBglSummer("nl2k_v4_EHSB\scenery\ehsb_resample")
        AddBglSummer("nl2k_v4_EHSB80\scenery\ehsb80_resample")
        AddBglSummer("nl2k_v4_EHSE\scenery\ehse_resample")
        AddBglSummer("nl2k_v4_EHST\scenery\ehst_resample")
        AddBglSummer("nl2k_v4_EHTE\scenery\ehte_resample")
        AddBglSummer("nl2k_v4_EHTL\scenery\ehtl_resample")
        AddBglSummer("nl2k_v4_EHTW\scenery\ehtw_resample")
        ' Shares the file name ehtw_resample with the line above. The entry stays unique only
        ' because its folder differs, so the key includes the full relative path.
        AddBglSummer("nl2k_v4_EHTW_active\scenery\ehtw_resample")
        AddBglSummer("nl2k_v4_EHTX\scenery\ehtx_resample")
        AddBglSummer("nl2k_v4_EHVB\scenery\ehvb_resample")
        AddBglSummer("nl2k_v4_EHVB_closed\scenery\ehvb_resample")
        AddBglSummer("nl2k_v4_EHVE\scenery\venlo-trafficport_resample")
        AddBglSummer("nl2k_v4_EHVO\scenery\venlo-trafficport_resample")
        AddBglSummer("nl2k_v4_EHVK\scenery\ehvk_resample")
        AddBglSummer("nl2k_v4_EHWO\scenery\ehwo_resample")
        AddBglSummer("nl2k_v4_Heliports\scenery\ehha_inset_resample")
        AddBglSummer("nl2k_v4_Heliports\scenery\ehha_resample")

        ' The v4 snow block is listed in the same 1 to 14 order as the summer EHAM files.
        ' Insertion order decides the order in which an enumeration of this collection returns
        ' them.
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_1")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_2")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_3")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_4")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_5")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_6")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_7")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_8")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_9")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_10")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_11")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_12")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_13")
        AddBglWinter("nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_snow_14")

        ' Adds the v4 directory names. Only the v4/v5 prefix separates this block from the v5 one
        ' below.
        AddDir("nl2k_v4_resample_NH")
        AddDir("nl2k_v4_resample_UT")
        AddDir("nl2k_v4_resample_FL")
        AddDir("nl2k_v4_resample_ZH")
        AddDir("nl2k_v4_resample_GE")
        AddDir("nl2k_v4_resample_NB")
        AddDir("nl2k_v4_resample_ZE")
        AddDir("nl2k_v4_resample_LI")
        AddDir("nl2k_v4_resample_OV")
        AddDir("nl2k_v4_resample_DR")
        AddDir("nl2k_v4_resample_FR")
        AddDir("nl2k_v4_resample_GR")

        ' Repeats the v4 summer list line for line with the v5 prefix. If a file is added to one
        ' tree, the matching entry has to be added here too, or the two trees will be treated
        ' differently.
        AddBglSummer("nl2k_v5_EHAL\scenery\ehal_resample")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_1")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_2")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_3")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_4")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_5")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_6")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_7")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_8")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_9")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_10")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_11")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_12")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_13")
        AddBglSummer("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_14")
        AddBglSummer("nl2k_v5_EHBD\scenery\ehbd_resample")
        AddBglSummer("nl2k_v5_EHBK\scenery\ehbk_resample")
        AddBglSummer("nl2k_v5_EHDL\scenery\ehdl_resample")
        AddBglSummer("nl2k_v5_EHDP\scenery\ehdp_resample")
        AddBglSummer("nl2k_v5_EHDR\scenery\ehdr_resample")
        AddBglSummer("nl2k_v5_EHEH\scenery\eheh_resample")
        AddBglSummer("nl2k_v5_EHGG\scenery\ehgg_resample")
        AddBglSummer("nl2k_v5_EHGR\scenery\ehgr_resample")
        AddBglSummer("nl2k_v5_EHHO\scenery\ehho_resample")
        AddBglSummer("nl2k_v5_EHHV\scenery\ehhv_resample")
        AddBglSummer("nl2k_v5_EHKD\scenery\ehkd_resample")
        AddBglSummer("nl2k_v5_EHLE\scenery\ehle_resample")
        AddBglSummer("nl2k_v5_EHLW\scenery\ehlw_resample")
        AddBglSummer("nl2k_v5_EHMZ\scenery\ehmz_resample")
        AddBglSummer("nl2k_v5_EHOW\scenery\ehow_resample")
        AddBglSummer("nl2k_v5_EHRD\scenery\ehrd_resample")
        AddBglSummer("nl2k_v5_EHSB\scenery\ehsb_resample")
        AddBglSummer("nl2k_v5_EHSB80\scenery\ehsb80_resample")
        AddBglSummer("nl2k_v5_EHSE\scenery\ehse_resample")
        AddBglSummer("nl2k_v5_EHST\scenery\ehst_resample")
        AddBglSummer("nl2k_v5_EHTE\scenery\ehte_resample")
        AddBglSummer("nl2k_v5_EHTL\scenery\ehtl_resample")
        AddBglSummer("nl2k_v5_EHTW\scenery\ehtw_resample")
        AddBglSummer("nl2k_v5_EHTW_active\scenery\ehtw_resample")
        AddBglSummer("nl2k_v5_EHTX\scenery\ehtx_resample")
        AddBglSummer("nl2k_v5_EHVB\scenery\ehvb_resample")
        AddBglSummer("nl2k_v5_EHVB_closed\scenery\ehvb_resample")
        AddBglSummer("nl2k_v5_EHVE\scenery\venlo-trafficport_resample")
        AddBglSummer("nl2k_v5_EHVO\scenery\venlo-trafficport_resample")
        AddBglSummer("nl2k_v5_EHVK\scenery\ehvk_resample")
        AddBglSummer("nl2k_v5_EHWO\scenery\ehwo_resample")
        AddBglSummer("nl2k_v5_Heliports\scenery\ehha_inset_resample")
        AddBglSummer("nl2k_v5_Heliports\scenery\ehha_resample")

        ' Adds the v5 snow block, mirroring the v4 block entry for entry.
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_1")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_2")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_3")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_4")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_5")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_6")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_7")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_8")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_9")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_10")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_11")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_12")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_13")
        AddBglWinter("nl2k_v5_EHAM\Scenery\nl_SPL_7cm_resample_snow_14")

        ' These three v5_3D entries have no v4 equivalent. The ehha file names also appear under
        ' v5_Heliports, but the different folder keeps the keys unique.
        AddBglSummer("nl2k_v5_3D\scenery\ehhe_resample")
        AddBglSummer("nl2k_v5_3D\scenery\ehha_inset_resample")
        AddBglSummer("nl2k_v5_3D\scenery\ehha_resample")

        ' Adds the v5 directory names, closing out the 24 entries of ResampleDirs.
        AddDir("nl2k_v5_resample_NH")
        AddDir("nl2k_v5_resample_UT")
        AddDir("nl2k_v5_resample_FL")
        AddDir("nl2k_v5_resample_ZH")
        AddDir("nl2k_v5_resample_GE")
        AddDir("nl2k_v5_resample_NB")
        AddDir("nl2k_v5_resample_ZE")
        AddDir("nl2k_v5_resample_LI")
        AddDir("nl2k_v5_resample_OV")
        AddDir("nl2k_v5_resample_DR")
        AddDir("nl2k_v5_resample_FR")
        AddDir("nl2k_v5_resample_GR")
    End Sub

    ''' <summary>
    ''' Adds a summer path with its lowercase form as the key. For example,
    ''' "nl2k_v4_EHAM\Scenery\nl_SPL_7cm_resample_1" gets the key
    ''' "nl2k_v4_eham\scenery\nl_spl_7cm_resample_1". Two paths that differ only in case would
    ''' therefore collide and throw.
    ''' </summary>
    Private Sub AddBglSummer(ByVal name As String)
        ResampleBglsSummer.Add(name, name.ToLower)
    End Sub
    ''' <summary>
    ''' Does the same for snow paths, keyed by the lowercase path. Because it writes to a separate
    ''' collection, a summer and a winter entry with the same text would not clash.
    ''' </summary>
    Private Sub AddBglWinter(ByVal name As String)
        ResampleBglsWinter.Add(name, name.ToLower)
    End Sub
    ''' <summary>
    ''' Does the same for directory names, so a caller looking up a directory can pass a lowercased
    ''' name as the key.
    ''' </summary>
    Private Sub AddDir(ByVal name As String)
        ResampleDirs.Add(name, name.ToLower)
    End Sub

End Class
