' Turns a contest ID into a scoring handler, registers each built-in handler class with the log
' database, and runs a fixed series of contest data upgrades. CObj_Renamed matches the first token
' of the ID against built-in IDs, then scans the user-defined contest files, and otherwise returns
' a CDx handler. The scan works through shared UserDefContest fields, overwriting the current file
' name and contest name as it goes. AddNewContests wraps every registration in one DXLogDb
' transaction and passes each handler to AddNewContest, which initializes it with a fresh
' ContestPlugInAPI. DoContestUpgrades only calls the upgrade routines in order.
Namespace AlleRel.Net
''' <summary>
''' The module declares no fields of its own, so all state these routines read or change lives in
''' UserDefContest, FilePathMgr and DXLogDb. Its public members can be called without qualification
''' from anywhere in the namespace.
''' </summary>
Module SetupContests
    ''' <summary>
    ''' Returns the handler for a contest ID. Every path assigns obj, so the result is never
    ''' Nothing. IDs that match no built-in or user-defined contest get a CDx handler. IsSilent only
    ''' suppresses the message boxes; the fallback happens either way.
    ''' </summary>
    Public Function CObj_Renamed(ByRef aStr As String, Optional ByVal IsSilent As Boolean = False) As AlleRel.Net.IContest
        ' Starts as Nothing so that the single Return at the end always has a defined value. Only
        ' a user-defined match leaves the function earlier, with its own Return.
        Dim obj As IContest = Nothing
        ' This runs on every call, before any branch is chosen, so it also runs when a built-in
        ' contest is returned.
        ClearUDCvariables()
        ' Built-in contests are chosen by the text before the first space only. Several IDs often
        ' share one handler class, so the ID alone does not identify the class.
        Select Case FirstToken(aStr, " ")
            ' Worked example: aStr = "9ADX EXTRA" has the first token "9ADX", matches this case
            ' and yields a C9ACW. "9ACW" reaches the same class by the same route.
            Case "9ACW", "9ADX"
                obj = New C9ACW
            Case "ALLASIACW", "ALLASIASSB"
                obj = New CAA
            Case "AGCW"
                obj = New CAGCW
            Case "ANATOLRTTY"
                obj = New CAnatRTTY
            Case "ANARTSRTTY", "DRCGWWRTTY"
                obj = New CAnarts
            Case "APSCW", "APSSSB"
                obj = New CAPSprint
            Case "ARCI"
                obj = New CArci
            Case "ARIDX"
                obj = New CARIDx
            Case "ARRLDXSSB", "ARRLDXCW"
                obj = New CArrlDx
            ' The matched token is never passed to a constructor. A handler built here is created
            ' the same way whether ARRLRTTY, 10MRTTY or FTROUNDUP selected it, so this function
            ' gives the new object no sign of which of the three IDs was used.
            Case "ARRLRTTY", "10MRTTY", "FTROUNDUP"
                obj = New CArrlRtty
            Case "ARRL-SCR"
                obj = New cArrlSru
            Case "ARRL10M"
                obj = New CArrl10m
            ' Seven IDs, covering several bands and one non-ARRL name, all produce the same
            ' CARRLVHF object. Adding an ID to a shared handler only needs the ID added to a list
            ' like this one; no new case or class is required.
            Case "ARRLVHFJAN", "ARRLVHFJUN", "ARRLVHFSEP", "CQWWVHF", "ARRLUHFAUG", "ARRL10GHZ", "ARRL-222"
                obj = New CARRLVHF
            Case "ARRL160"
                obj = New CArrl160
            Case "ARRLIDC"
                obj = New CARRLIDC
            Case "ASRUCHAMP"
                obj = New CAsRuChamp
            Case "BARTGSRTTY"
                obj = New CBARTGSpring
            Case "BARTGRTTYS", "DMCRTTY", "BAR75RTTYS", "BARTGPSKS"
                obj = New CBARTGSprint
            Case "BALTIC"
                obj = New CBaltic
            Case "BFRRCHCW", "BFRRCHSSB", "BFRRCHMIX", "BFRRCUPVHF"
                obj = New CBFRRChamp
            Case "BSCI"
                obj = New CBSCI
            Case "CVADXCW", "CVADXSSB"
                obj = New CCVADX
            Case "CQM"
                obj = New CCQM
            Case "CQMMDX"
                obj = New CCQMMDX
            Case "CQSASSB"
                obj = New CCQSA
            ' SASPRINT is grouped with the WPX IDs and gets a CCqWpx. The class for an ID cannot
            ' be inferred from the ID's spelling, so search the whole Select before adding a case
            ' for an ID.
            Case "CQWPXCW", "CQWPXSSB", "CQWPXRTTY", "SASPRINT"
                obj = New CCqWpx
            ' GACW shares CCqWw with the CQWW IDs. This is another case where the ID and the class
            ' name have nothing in common.
            Case "CQWWCW", "CQWWSSB", "CQWWRTTY", "GACW"
                obj = New CCqWw
            Case "CQ160CW", "CQ160SSB"
                obj = New CCQ160
            Case "CISDXCW", "CISDXSSB", "CISDXRTTY", "CISDXQPSK"
                obj = New CCISDX
            Case "CLARA"
                obj = New CCLARA
            Case "CME"
                obj = New CCME
            Case "CNCW"
                obj = New CCNCW
            Case "CWJFMM"
                obj = New CCWJFMM
            ' FOCBWQP goes to CCWOPS here, while FOCCW further down goes to CFOC. IDs that share a
            ' prefix can still land on different classes.
            Case "CWOPS", "FOCBWQP", "CWOPSOPEN"
                obj = New CCWOPS
            Case "DARC10M", "DARC10MDIG"
                obj = New CDARC10M
            Case "DIGCW", "DIGSSB"
                obj = New CDIG
            Case "DLDXRTTY"
                obj = New CDLDX
            Case "DDFM50"
                obj = New CDDFM50
            Case "DRUZHBA", "SRR-JR"
                obj = New CDruzhba
            ' An explicit "DX" returns the same class as the fallback for unknown IDs. The caller
            ' cannot tell the two apart from the type of the result, only from the ID it passed.
            Case "DX"
                obj = New CDx
            Case "EARTTY", "EAPSK"
                obj = New CEARtty
            Case "ECLIPSE"
                obj = New CECLIPSEQSO
            Case "EQSO"
                obj = New CEQSO
            Case "EUDXC"
                obj = New CEUDXC
            Case "EUHFC", "KVP"
                obj = New CEUHFC
            Case "EPCWWDX"
                obj = New CEPCWWDX
            Case "EUPSKDX"
                obj = New CEUPSKDX
            Case "EPCPSK63QP"
                obj = New CEPCPSK63
            Case "EPCRUDX"
                obj = New CEPCRUDX
            Case "EUSCW", "EUSSSB"
                obj = New CEUSprint
            ' FD, WFD and FDGOTA use CFd, while the regional field-day IDs in the next case use
            ' CFdReg1. The choice depends on the exact token, not on a shared "FD" prefix.
            Case "FD", "WFD", "FDGOTA"
                obj = New CFd
            Case "FDREG1", "NRRLNFD", "FD-RCC-CW", "FD-RCC-SSB"
                obj = New CFdReg1
            Case "FOCCW"
                obj = New CFOC
            Case "FMHPOC"
                obj = New CFMHPOC
            Case "GCUP"
                obj = New CGCUP
            Case "HADX"
                obj = New CHADX
            Case "HAMSPIRCW", "HAMSPIRSSB", "HAMSPIRIT"
                obj = New CHamSpirit
            Case "HBC"
                obj = New CHBC
            Case "HELVETIA"
                obj = New CHelvetia
            Case "HOLYLAND"
                obj = New CHOLYLAND
            Case "HSCCW"
                obj = New CHSCCW
            Case "IARU"
                obj = New CIaru
            Case "IOTA"
                obj = New CIOTA
            Case "JADOMESTIC"
                obj = New CJADOMESTIC
            Case "JARTSWWRTY"
                obj = New CJARTSWW
            Case "JIDXCW", "JIDXSSB"
                obj = New CJIDX
            Case "JTDX", "JTDXRTTY"
                obj = New CJTDx
            Case "KINGEACW", "KINGEASSB"
                obj = New CKINGEA
            Case "LOTWRTTY", "LOTWCW", "LOTWSSB"
                obj = New CLotW
            Case "LZDX"
                obj = New CLZDX
            Case "MAKRORTTY"
                obj = New CMAKRORTTY
            Case "NAQPCW", "NAQPSSB", "NAQPRTTY"
                obj = New CNaQso
            Case "NAURYZDX"
                obj = New CNaur
            Case "NAVAL"
                obj = New CNaval
            Case "NRAUCW", "NRAUSSB", "NRAU10M", "NRAUVHF"
                obj = New CNRAU
            Case "NRRLVINTER", "NRRLFYLKE"
                obj = New CNRRL
            Case "OCEANIACW", "OCEANIASSB"
                obj = New COceania
            Case "OKOMDX"
                obj = New COKOMDX
            Case "OKDXRTTY"
                obj = New COKDXRTTY
            Case "PABEKERCW", "PABEKERSSB"
                obj = New CPABEKER
            Case "PACC"
                obj = New CPacc
            Case "PORTUGAL"
                obj = New CPortugal
            Case "QCWAQSO"
                obj = New CQCWAQSO
            Case "QSOPARTY"
                obj = New CQSOpartyNr
            Case "RAC"
                obj = New CRAC
            Case "RAEM"
                obj = New CRAEM
            Case "RCCCUP"
                obj = New CRCC
            Case "RDAC"
                obj = New CRDAC
            Case "REFCW", "REFSSB"
                obj = New CREF
            Case "REGIOVHF"
                obj = New CREGIOVHF
            ' EUAS-CHAMP and SRRCUPDIGI use CRFC, but RFCHAMPCW and RFCHAMPSSB in the next case
            ' use CRFChamp. Names that look alike may still map to different classes.
            Case "RFCCW", "RFCSSB", "RFCDIGI", "SRRCUPDIGI", "EUAS-CHAMP"
                obj = New CRFC
            Case "RFCHAMPCW", "RFCHAMPSSB", "SAMOVAR"
                obj = New CRFChamp
            Case "DZCUP"
                obj = New CDZCUP
            Case "ROPOCO", "LZOPEN", "LZFIELD60", "LZDOMESTIC", "LZBALCHIK"
                obj = New CROPOCO
            Case "RRCW", "RRSSB", "RRRTTY"
                obj = New CArrlRR
            Case "RRTC", "RRTCT"
                obj = New CRRTC
            Case "RSGB160CW", "RSGB1ST160", "RSGB2ND160"
                obj = New CRSGB160
            Case "RSGB2128"
                obj = New CRSGB2128
            Case "RSGBDX"
                obj = New CRSGBDX
            Case "RSGB80MCC"
                obj = New CRSGB80MCC
            Case "RSGBBERU"
                obj = New CRSGBJubilee
            Case "RSGBLP"
                obj = New CRSGBLP
            ' Seven IDs across several modes and names map to CRusDx. Any mode difference between
            ' them is left entirely to that class.
            Case "RUSSIANDX", "RUSDXRTTY", "RUSDXPSK", "KPC", "RUS-WW-MM", "RUS-WW-DIG", "RUS-WW-PSK"
                obj = New CRusDx
            Case "RUSYLOM", "MOROZ", "RUSFIELD"
                obj = New CRusYLOM
            Case "RUCUPRTTY"
                obj = New CRUCupRTTY
            Case "SACCW", "SACSSB"
                obj = New cSAC
            Case "SARTGNYRTY"
                obj = New CSartgNYRTY
            Case "SARTGRTTY"
                obj = New CSARTGRTTY
            Case "SCCRTTY"
                obj = New CSccRTTY
            Case "SCRY"
                obj = New CSCRY
            Case "SPDX", "SPDXRTTY"
                obj = New CSPDx
            ' Here the mode in the ID does choose the class. SPRINTSSB and the related IDs go to
            ' CNASprint, while SPRINTCW and SPRINTRTTY in the next case go to CNASprintCWRTTY.
            Case "SPRINTSSB", "SPRINTLADD", "SPRINTNS", "NSRTTYDUPE"
                obj = New CNASprint
            Case "SPRINTCW", "SPRINTRTTY"
                obj = New CNASprintCWRTTY
            Case "SSCW", "SSSSB"
                obj = New CArrlSs
            Case "STEWPERRY", "RUSSIAN160"
                obj = New CStewPerry
            Case "SYLRA"
                obj = New CSYLRA
            Case "TARAGRID"
                obj = New CTaraGrid
            Case "TARAPSK"
                obj = New CTaraPSKR
            Case "TARARTTY"
                obj = New CTaraRtty
            Case "TRCDX", "TRCDIGI"
                obj = New CTRCDX
            Case "UA2QP"
                obj = New CUA2QP
            Case "UBACW", "UBASSB"
                obj = New CUbaDx
            Case "UBAON", "UBASPRING", "UBAWINTER"
                obj = New CUBAON
            Case "UKRAINDX", "UKRAINDIGI", "UKRAINRTTY"
                obj = New CUkrainian
            Case "UKRCHRTTY", "UKRCHCW", "UKRCHSSB", "UKRRTTYOPN", "UKRCUPLP"
                obj = New CUkrChamp
            Case "UNDX"
                obj = New CUNDXC
            Case "UKSMG"
                obj = New CUKSMG
            Case "UKEIDXCW", "UKEIDXSSB"
                obj = New CUKEIDx
            ' Four VHF IDs, including national variants, share CVHFREG1. VHFCFO and VHFDZCUP in
            ' the next case use a separate CVHFCFO.
            Case "VHFREG1", "VHFHELV26", "VHFHGOB", "VHFNAC"
                obj = New CVHFREG1
            Case "VHFCFO", "VHFDZCUP"
                obj = New CVHFCFO
            Case "VOLTARTTY"
                obj = New CVoltaRTTY
            Case "WAECW", "WAESSB", "WAERTTY"
                obj = New CWAE
            Case "WAG"
                obj = New CWAG
            Case "WRTC"
                obj = New CWRTC2010
            ' FTC is scored by CWWDIGI, the same class that handles WWDIGI.
            Case "WWDIGI", "FTC"
                obj = New CWWDIGI
            Case "WWPMC"
                obj = New CWWPMC
            Case "WWIH"
                obj = New CWWIH
            Case "XERTTY"
                obj = New CXERTTY
            Case "XMAS"
                obj = New CXMAS
            Case "YOHFDX"
                obj = New CYOHFDX
            Case "YUDX"
                obj = New CYUDX
            Case "YV"
                obj = New CYV

            ' These IDs have no dedicated class and are all scored by the generic CDx handler.
            Case "DXSERIAL", "DXPEDITION", "DXSATELLIT", "VHFDX", "VHFSERIAL", "RSGBAFS-C", "RSGBAFS-S", "RSGBCLUB", "MINITESTCW", "MINITEST40", "MINITEST80", "DELETEDQS"
                ' Listing these IDs here keeps them out of Case Else. They therefore never trigger
                ' the file scan or a message box, even though the class returned is the same CDx
                ' as the fallback.
                obj = New Global.AlleRel.Net.CDx
            ' Only IDs whose first token matched none of the cases above get here. A user-defined
            ' contest named like a built-in ID, for example CQWWCW, can therefore never be
            ' returned by this function, because the built-in case wins first.
            Case Else
                ' An empty ID returns CDx at once, without reading user-defined files or showing a
                ' message.
                If aStr = "" Then 'Dummy contest. Used to create contest based filter.
                    ' Only an exactly empty aStr takes this branch. A string of spaces is not
                    ' equal to "", so it goes on to the file scan like any other unknown name.
                    obj = New Global.AlleRel.Net.CDx
                ElseIf UserDefContest.NumOfUDCFiles >= 0 Then
                    ' The loop bound is inclusive, so with NumOfUDCFiles = 2 it checks
                    ' FileNames(0), FileNames(1) and FileNames(2), three files in all.
                    For i As Integer = 0 To UserDefContest.NumOfUDCFiles
                        ' CONFileName is a shared field, rewritten on every pass. After a match it
                        ' still names the matching file when GetContest is called without
                        ' arguments. After a full scan with no match, it names the last file
                        ' tried.
                        UserDefContest.CONFileName = FilePathMgr.FolderPathUserUdc & "\" & UserDefContest.FileNames(i)
                        ' Dir returns an empty string for a missing file. In that case CName is
                        ' not re-read and keeps the value it held before this iteration.
                        If Len(Dir(UserDefContest.CONFileName, FileAttribute.Normal)) > 0 Then
                            ' The name is upper-cased and the comparison below is case-sensitive,
                            ' so a user-defined contest is found only when aStr is passed in upper
                            ' case. A file with no Name setting is read as "DEFAULT".
                            UserDefContest.CName = UCase(UserDefContest.GetContestSetting("Name", "Default"))
                        End If
                        ' The whole of aStr is compared here, not its first token, so a contest ID
                        ' followed by extra text can still select a built-in handler but will
                        ' never match a user-defined one.
                        If UserDefContest.CName = aStr Then
                            ' GetContest runs before CUserChoice is constructed and before
                            ' UpgradeUDCSections. Returning here means the first file whose name
                            ' matches wins when names are duplicated.
                            UserDefContest.GetContest()
                            ' The handler is built only after GetContest has loaded the matching
                            ' contest.
                            obj = New CUserChoice
                            ' Only this branch runs UpgradeUDCSections. Built-in handlers and
                            ' every CDx fallback return without it.
                            UpgradeUDCSections()
                            ' Returning here skips both the message box and the CDx assignment
                            ' that follow the loop.
                            Return obj
                        End If
                    Next
                    ' No user-defined file gave a matching name, so the generic CDx handler is
                    ' used instead.
                    If Not IsSilent Then
                        ' Shown once, after every file has been checked, not once per file. The
                        ' message quotes aStr exactly as it was passed in.
                        MsgBox("User Defined Contest file for " & aStr & " contest is missing.", MsgBoxStyle.Critical, "File was not found.")
                    End If
                    ' The caller gets a working CDx even though it asked for a user-defined
                    ' contest, so it cannot rely on the result being a CUserChoice.
                    obj = New Global.AlleRel.Net.CDx
                Else
                    ' There are no user-defined files at all. The result is the same CDx fallback
                    ' as above, with a different message.
                    If Not IsSilent Then
                        ' Reached only when NumOfUDCFiles is negative, meaning no user-defined
                        ' files are listed at all.
                        MsgBox("This contest can not be configured. Perhaps User Defined Contest file for " & aStr & " contest is missing.", MsgBoxStyle.Critical, "Contest not found.")
                    End If
                    obj = New Global.AlleRel.Net.CDx
                End If
        End Select

        ' Every built-in case, the empty-ID case and both fallbacks reach this Return.
        Return obj
    End Function

    ''' <summary>
    ''' Creates one instance of each built-in handler class and hands it to AddNewContest, then
    ''' loads the user-defined contests. It takes no arguments and returns nothing. There is no Try
    ''' block, so an exception from a constructor or from Initialize leaves this method with the
    ''' transaction it began still uncommitted. Nothing here rolls it back.
    ''' </summary>
    Public Sub AddNewContests()

        ' Every registration below, including the user-defined contests, runs inside this one
        ' transaction. Nothing is committed until all of them have been processed.
        DXLogDb.BeginTransaction()

        ' Each handler class is registered once here, not once per contest ID. A class reached
        ' from the Select in CObj_Renamed but left out of this list is never passed to
        ' AddNewContest.
        Dim ic As IContest = New C9ACW
        ' ic is reused for every registration. Each New replaces it with a fresh instance, and the
        ' previous instance is not kept by this method once AddNewContest returns.
        AddNewContest(ic)
        ic = New CAA()
        AddNewContest(ic)
        ic = New CAGCW()
        AddNewContest(ic)
        ic = New CAnarts()
        AddNewContest(ic)
        ic = New CAnatRTTY()
        AddNewContest(ic)
        ic = New CAPSprint()
        AddNewContest(ic)
        ic = New CArci()
        AddNewContest(ic)
        ic = New CARIDx()
        AddNewContest(ic)
        ic = New CArrl10m()
        AddNewContest(ic)
        ic = New CArrl160() 'Must do 160 before DX which is why it is here.
        AddNewContest(ic)
        ic = New CArrlDx()
        AddNewContest(ic)
        ic = New CArrlRR
        AddNewContest(ic)
        ic = New CArrlRtty()
        AddNewContest(ic)
        ic = New cArrlSru()
        AddNewContest(ic)
        ic = New CArrlSs()
        AddNewContest(ic)
        ic = New CARRLVHF()
        AddNewContest(ic)
        ic = New CArrl160()
        AddNewContest(ic)
        ic = New CARRLIDC
        AddNewContest(ic)
        ic = New CAsRuChamp()
        AddNewContest(ic)
        ic = New CBaltic()
        AddNewContest(ic)
        ic = New CBARTGSpring()
        AddNewContest(ic)
        ic = New CBARTGSprint()
        AddNewContest(ic)
        ic = New CBFRRChamp()
        AddNewContest(ic)
        ic = New CBSCI()
        AddNewContest(ic)

        ' The registrations are grouped roughly by initial letter, but the order is not strictly
        ' alphabetical. The only stated ordering rule is CArrl160 before CArrlDx, so keep the
        ' existing relative order when inserting a class.
        ic = New CCISDX()
        AddNewContest(ic)
        ic = New CCLARA()
        AddNewContest(ic)
        ic = New CCME()
        AddNewContest(ic)
        ic = New CCNCW()
        AddNewContest(ic)
        ic = New CCQ160()
        AddNewContest(ic)
        ic = New CDDFM50
        AddNewContest(ic)
        ic = New CDIG()
        AddNewContest(ic)
        ic = New CEARtty()
        AddNewContest(ic)
        ic = New CCQM()
        AddNewContest(ic)
        ic = New CCQMMDX()
        AddNewContest(ic)
        ic = New CCQSA
        AddNewContest(ic)
        ic = New CCqWpx()
        AddNewContest(ic)
        ic = New CCqWw()
        AddNewContest(ic)
        ic = New CCVADX
        AddNewContest(ic)
        ic = New CDARC10M()
        AddNewContest(ic)
        ic = New CDLDX()
        AddNewContest(ic)
        ic = New CCWJFMM
        AddNewContest(ic)
        ic = New CCWOPS()
        AddNewContest(ic)

        ic = New CDDFM50()
        AddNewContest(ic)
        ic = New CDruzhba()
        AddNewContest(ic)
        ' CDx, the class CObj_Renamed falls back to, is registered here like any other built-in
        ' handler.
        ic = New CDx()
        AddNewContest(ic)
        ic = New CEPCWWDX
        AddNewContest(ic)
        ic = New CEQSO()
        AddNewContest(ic)
        ic = New CECLIPSEQSO()
        AddNewContest(ic)
        ic = New CEUPSKDX
        AddNewContest(ic)
        ic = New CEPCPSK63
        AddNewContest(ic)
        ic = New CEPCRUDX
        AddNewContest(ic)
        ic = New CEUSprint()
        AddNewContest(ic)
        ic = New CEUDXC()
        AddNewContest(ic)
        ic = New CEUHFC()
        AddNewContest(ic)


        ic = New CFd()
        AddNewContest(ic)
        ic = New CFdReg1()
        AddNewContest(ic)
        ic = New CFMHPOC()
        AddNewContest(ic)
        ic = New CFOC()
        AddNewContest(ic)

        ic = New CGCUP()
        AddNewContest(ic)

        ic = New CHADX()
        AddNewContest(ic)
        ic = New CHamSpirit()
        AddNewContest(ic)
        ic = New CHBC()
        AddNewContest(ic)
        ic = New CHelvetia()
        AddNewContest(ic)
        ic = New CHOLYLAND()
        AddNewContest(ic)
        ic = New CHSCCW()
        AddNewContest(ic)

        ic = New CIaru()
        AddNewContest(ic)
        ic = New CIOTA()
        AddNewContest(ic)

        ic = New CJADOMESTIC()
        AddNewContest(ic)
        ic = New CJARTSWW()
        AddNewContest(ic)
        ic = New CJIDX()
        AddNewContest(ic)
        ic = New CJTDx
        AddNewContest(ic)

        ic = New CKINGEA()
        AddNewContest(ic)

        ic = New CLotW()
        AddNewContest(ic)
        ic = New CLZDX()
        AddNewContest(ic)

        ic = New CMAKRORTTY()
        AddNewContest(ic)

        ic = New CNaQso()
        AddNewContest(ic)
        ic = New CNASprint()
        AddNewContest(ic)
        ic = New CNASprintCWRTTY()
        AddNewContest(ic)

        ic = New CNaur()
        AddNewContest(ic)
        ic = New CNaval()
        AddNewContest(ic)
        ic = New CNRAU()
        AddNewContest(ic)
        ic = New CNRRL()
        AddNewContest(ic)

        ic = New COceania()
        AddNewContest(ic)
        ic = New COKOMDX()
        AddNewContest(ic)
        ic = New COKDXRTTY()
        AddNewContest(ic)

        ic = New CPABEKER()
        AddNewContest(ic)
        ic = New CPacc()
        AddNewContest(ic)
        ic = New CPortugal()
        AddNewContest(ic)

        ic = New CQCWAQSO
        AddNewContest(ic)
        ic = New CQSOpartyNr
        AddNewContest(ic)

        ic = New CRAC
        AddNewContest(ic)
        ic = New CRAEM
        AddNewContest(ic)
        ic = New CRDAC
        AddNewContest(ic)
        ic = New CRCC
        AddNewContest(ic)
        ic = New CREF
        AddNewContest(ic)
        ic = New CREGIOVHF
        AddNewContest(ic)
        ic = New CRFC()
        AddNewContest(ic)
        ic = New CRFChamp()
        AddNewContest(ic)
        ic = New CDZCUP()
        AddNewContest(ic)
        ic = New CROPOCO
        AddNewContest(ic)
        ic = New CRRTC
        AddNewContest(ic)

        ic = New CRSGB80MCC()
        AddNewContest(ic)
        ic = New CRSGB160()
        AddNewContest(ic)
        ic = New CRSGB2128()
        AddNewContest(ic)
        ic = New CRSGBDX()
        AddNewContest(ic)
        ic = New CRSGBLP()
        AddNewContest(ic)
        ic = New CRSGBJubilee()
        AddNewContest(ic)

        ic = New CRusDx()
        AddNewContest(ic)
        ic = New CRUCupRTTY()
        AddNewContest(ic)
        ic = New CRusYLOM()
        AddNewContest(ic)

        ic = New cSAC()
        AddNewContest(ic)
        ic = New CSPDx()
        AddNewContest(ic)
        ic = New CSartgNYRTY()
        AddNewContest(ic)
        ic = New CSARTGRTTY()
        AddNewContest(ic)
        ic = New CSccRTTY()
        AddNewContest(ic)
        ic = New CSCRY()
        AddNewContest(ic)

        ic = New CStewPerry()
        AddNewContest(ic)
        ic = New CSYLRA()
        AddNewContest(ic)

        ic = New CTaraPSKR()
        AddNewContest(ic)
        ic = New CTaraGrid()
        AddNewContest(ic)
        ic = New CTaraRtty()
        AddNewContest(ic)
        ic = New CTRCDX()
        AddNewContest(ic)

        ic = New CUA2QP()
        AddNewContest(ic)
        ic = New CUbaDx()
        AddNewContest(ic)
        ic = New CUBAON()
        AddNewContest(ic)
        ic = New CUKEIDx()
        AddNewContest(ic)
        ic = New CUkrainian()
        AddNewContest(ic)
        ic = New CUkrChamp()
        AddNewContest(ic)
        ic = New CUKSMG()
        AddNewContest(ic)
        ic = New CUNDXC()
        AddNewContest(ic)

        ic = New CVHFREG1()
        AddNewContest(ic)
        ic = New CVHFCFO()
        AddNewContest(ic)
        ic = New CVoltaRTTY()
        AddNewContest(ic)

        ic = New CWAE()
        AddNewContest(ic)
        ic = New CWAG()
        AddNewContest(ic)

        ic = New CXERTTY()
        AddNewContest(ic)
        ic = New CXMAS()
        AddNewContest(ic)

        ic = New CWWDIGI()
        AddNewContest(ic)
        ic = New CWWPMC()
        AddNewContest(ic)
        ic = New CWWIH()
        AddNewContest(ic)
        ic = New CWRTC2010()
        AddNewContest(ic)

        ic = New CYOHFDX()
        AddNewContest(ic)
        ic = New CYUDX()
        AddNewContest(ic)
        ic = New CYV
        ' This is the last built-in registration. LoadUserChoiceContest and CommitTransaction must
        ' stay after it, in that order.
        AddNewContest(ic)

        ' User-defined contests are loaded after all built-ins, inside the same transaction.
        UserDefContest.LoadUserChoiceContest()

        ' This is reached only if every AddNewContest call and the user-defined load return
        ' normally.
        DXLogDb.CommitTransaction()

    End Sub
    ''' <summary>
    ''' Runs the lookup and section upgrades in a fixed order. Each routine that takes an argument
    ''' is passed False.
    ''' </summary>
    Public Sub DoContestUpgrades()
        ' The routines run strictly in the order written. Nothing here checks a result, and an
        ' exception from any one of them stops all the later ones. Nothing calls this method from
        ' AddNewContests or CObj_Renamed; it is a separate entry point.
        UpgradeCounties(False)
        UpgradeBARTG(False)
        UpgradeExchPoints(False)
        UpgradeEAProvince(False)
        Upgrade9adx(False)
        UpgradeYudx(False)
        UpgradeIARU(False)
        UpgradeEUDXC(False)
        UpgradeEUPSK(False)
        UpgradeHACounties(False)
        UpgradeJA(False)
        UpgradePAProvincie(False)
        UpgradePortugal(False)
        UpgradeStatesAndProvinces(False)
        UpgradeWWPMC(False)
        UpgradeKINGEA(False)
        UpgradeCNCW(False)
        ' UpgradeNAUR is called with no argument, unlike the routines around it.
        UpgradeNAUR()
        UpgradeNRAU(False)
        UpgradeOKOMDX(False)
        UpgradeRDAC(False)
        UpgradeRSGB(False)
        UpgradeOblast(False)
        UpgradeSPProv(False)
        UpgradeSPDxProv(False)
        UpgradeUkrainian(False)
        UpgradeUKEI(False)
        UpgradeVOLTA(False)
        Upgrade0150(False)
        Upgrade0151(False)
        UpgradeUNDX(False)
        ' UpgradeWAE and the three calls after it take no argument.
        UpgradeWAE()
        UpgradeON()
        UpgradeUBASect()
        UpgradeDOKSect()
        ' The lookup tables loaded from resources run as a block after all the section and county
        ' upgrades above.
        UpgradeLookupTableFrom_0099Resource(False)
        UpgradeLookupTableFrom_ANATOLResource(False)
        UpgradeLookupTableFrom_ARIResource(False)
        UpgradeLookupTableFrom_BFRRCHAMPResource(False)
        UpgradeLookupTableFrom_BRASILResource(False)
        UpgradeLookupTableFrom_CISDXResource(False)
        UpgradeLookupTableFrom_HELVETIAResource(False)
        UpgradeLookupTableFrom_HOLYLANDResource(False)
        UpgradeLookupTableFrom_IOTAResource(False)
        UpgradeLookupTableFrom_JAResource(False)
        UpgradeLookupTableFrom_LZDXResource(False)
        UpgradeLookupTableFrom_RCCResource(False)
        UpgradeLookupTableFrom_RDACSPLOResource(False)
        UpgradeLookupTableFrom_RDACUA2Resource(False)
        UpgradeLookupTableFrom_REFResource(False)
        UpgradeLookupTableFrom_RRTCResource(False)
        UpgradeLookupTableFrom_SACResource(False)
        UpgradeLookupTableFrom_SCANDResource(False)
        UpgradeLookupTableFrom_XEResource(False)
        UpgradeLookupTableFrom_YEARSResource(False)
        UpgradeLookupTableFrom_YOResource(False)
        ' This is the final upgrade, so any routine added after it runs last.
        UpgradeLookupTableFrom_YVResource(False)
    End Sub
    ''' <summary>
    ''' Each contest is initialized with its own new ContestPlugInAPI, which is not kept after
    ''' Initialize returns. The ByRef parameter is never reassigned here.
    ''' </summary>
    Public Sub AddNewContest(ByRef c As IContest)

        ' A new API object is created for every contest, so no state held in ContestPlugInAPI
        ' carries over from one contest's Initialize call to the next.
        Dim cp As New ContestPlugInAPI
        ' Initialize is the only call made on the contest here. Whatever AddNewContests achieves
        ' for a handler happens inside this call, using cp.
        c.Initialize(cp)

    End Sub

End Module
End Namespace
