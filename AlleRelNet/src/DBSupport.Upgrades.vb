Imports System.IO

Namespace AlleRel.Net
Partial Module DBSupport

    ' The lookup-table upgrades of DoContestUpgrades. Each loads one bundled lookup list (a string
    ' resource, or a .sec file that UserFileInitializationManager copies into the support folder)
    ' into the Admin database's lookup table. A list is loaded when Force is True or when its type
    ' (the Type= line at its top) has no rows yet, so a start-up does not reload what is there.

    Public Sub UpgradeCounties(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.QSOPartyCounty, My.Resources.QSOParty, Force)
    End Sub

    Public Sub UpgradeStatesAndProvinces(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.StatesAndProvinces, My.Resources.StatesAndProvinces, Force)
    End Sub

    Public Sub UpgradeBARTG(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.BARTG, My.Resources.bartg, Force)
    End Sub

    Public Sub UpgradeExchPoints(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.EXCHPOINT, My.Resources.Exchpoints, Force)
    End Sub

    Public Sub UpgradeEAProvince(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("EAProvMults", Force)
    End Sub

    Public Sub Upgrade9adx(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("9ADX", Force)
    End Sub

    Public Sub UpgradeYudx(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("YUDX", Force)
    End Sub

    Public Sub UpgradeIARU(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("IARU", Force)
    End Sub

    Public Sub UpgradeEUDXC(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.EUDXC, My.Resources.EUDXC, Force)
    End Sub

    Public Sub UpgradeEUPSK(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.EUAREACDS, My.Resources.EUAREACDS, Force)
    End Sub

    Public Sub UpgradeHACounties(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.HACounties, My.Resources.HACounties, Force)
    End Sub

    Public Sub UpgradeJA(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.JA, My.Resources.JA, Force)
    End Sub

    Public Sub UpgradePAProvincie(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.PAProvincie, My.Resources.PAProvincie, Force)
    End Sub

    Public Sub UpgradePortugal(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.CT, My.Resources.CT, Force)
    End Sub

    Public Sub UpgradeWWPMC(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.WWPmc, My.Resources.wwpmc, Force)
    End Sub

    ''' <summary>
    ''' The King of Spain contest checks provinces against the CNCW lists.
    ''' </summary>
    Public Sub UpgradeKINGEA(Optional ByVal Force As Boolean = False)
        UpgradeCNCW(Force)
    End Sub

    Public Sub UpgradeNAUR(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.Naur, My.Resources.Naur, Force)
    End Sub

    Public Sub UpgradeNRAU(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("Nrau", Force)
    End Sub

    Public Sub UpgradeOKOMDX(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.OKOMDX, My.Resources.OKOMDX, Force)
    End Sub

    Public Sub UpgradeRDAC(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.RDAC, My.Resources.RDAC, Force)
    End Sub

    Public Sub UpgradeRSGB(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("RSGB", Force)
    End Sub

    Public Sub UpgradeOblast(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.Oblast, My.Resources.oblast, Force)
    End Sub

    Public Sub UpgradeSPProv(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("SPProv", Force)
    End Sub

    Public Sub UpgradeSPDxProv(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("SPDxProv", Force)
    End Sub

    Public Sub UpgradeUkrainian(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.Ukr, My.Resources.Ukrainian, Force)
    End Sub

    Public Sub UpgradeUKEI(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("UKEI", Force)
    End Sub

    Public Sub UpgradeVOLTA(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("Volta", Force)
    End Sub

    Public Sub Upgrade0150(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_0150", Force)
    End Sub

    Public Sub Upgrade0151(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_0151", Force)
    End Sub

    Public Sub UpgradeUNDX(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.KDAC, My.Resources.KDAC, Force)
    End Sub

    Public Sub UpgradeWAE(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.Wae, My.Resources.WAE, Force)
    End Sub

    Public Sub UpgradeON(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("OnSec", Force)
    End Sub

    Public Sub UpgradeUBASect(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("UBASect", Force)
    End Sub

    Public Sub UpgradeDOKSect(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("DOKSect", Force)
    End Sub

    Public Sub UpgradeSection(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromFile(FilePathMgr.ArrlSections, My.Resources.ARRLSections, Force)
    End Sub

    Public Sub UpgradeCNCW(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("cncw", Force)
        UpgradeLookupFromResource("cncw_hq", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_0099Resource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_0099", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_ANATOLResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_ANATOL", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_ARIResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_ARI", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_BFRRCHAMPResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_BFRRCHAMP", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_BRASILResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_BRASIL", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_CISDXResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_CISDX", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_HELVETIAResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_HELVETIA", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_HOLYLANDResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_HOLYLAND", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_IOTAResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_IOTA", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_JAResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_JA", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_LZDXResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_LZDX", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_RCCResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_RCC", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_RDACSPLOResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_RDACSPLO", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_RDACUA2Resource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_RDACUA2", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_REFResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_REF", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_RRTCResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_RRTC", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_SACResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_SAC", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_SCANDResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_SCAND", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_XEResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_XE", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_YEARSResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_YEARS", Force)
    End Sub

    Public Sub UpgradeLookupTableFrom_YOResource(Optional ByVal Force As Boolean = False)
        UpgradeLookupFromResource("_YO", Force)
    End Sub

    ''' <summary>
    ''' Loads a lookup list held as a string resource.
    ''' </summary>
    Private Sub UpgradeLookupFromResource(ByVal resourceName As String, ByVal Force As Boolean)
        Dim text As String = Nothing
        Try
            text = My.Resources.ResourceManager.GetString(resourceName)
        Catch ex As Exception When TypeOf ex Is Resources.MissingManifestResourceException OrElse TypeOf ex Is InvalidOperationException
        End Try
        If text Is Nothing Then
            LogError("Lookup list " & resourceName & " is not in the program's resources.")
            Return
        End If
        If Force OrElse Not IsLookupTypeLoaded(text) Then ImportLookupFromResources(resourceName, "", False, True, True)
    End Sub

    ''' <summary>
    ''' Loads a lookup list from its .sec file in the support folder; a missing file is first
    ''' written from the bundled copy.
    ''' </summary>
    Private Sub UpgradeLookupFromFile(ByVal file As NorveNix.FilePathManagerBase.FileDetails, ByVal bundled As Byte(), ByVal Force As Boolean)
        If Not file.Exists AndAlso bundled IsNot Nothing Then
            Directory.CreateDirectory(file.DirectoryPath)
            IO.File.WriteAllBytes(file.FilePath, bundled)
        End If
        If Not file.Exists Then
            LogError("Lookup list " & file.FilePath & " is missing.")
            Return
        End If
        If Force OrElse Not IsLookupTypeLoaded(IO.File.ReadAllText(file.FilePath)) Then ImportLookup(file.FilePath, "", False, True, True, True)
    End Sub

    ''' <summary>
    ''' True when the type named by the list's first Type= line already has rows.
    ''' </summary>
    Private Function IsLookupTypeLoaded(ByVal listText As String) As Boolean
        For Each line As String In listText.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If InStr(UCase(line), "TYPE=") > 0 Then
                Dim typ As String = GetLookupType(ReplaceAll(line, vbTab, " "))
                Dim dr As SQLite.SQLiteDataReader = Nothing
                Try
                    dr = AdminDb.LookupTable.SelectByType(typ, "", "")
                    Return dr.HasRows
                Finally
                    CloseSQLiteDataReader(dr)
                End Try
            End If
        Next
        Return False
    End Function

End Module
End Namespace
