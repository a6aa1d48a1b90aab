' Describes one column of the log display: which logged field it shows, as a LogItemNameType, and
' how wide it is. Each instance fills its own table of database column names in its constructor.
' ItemNameText looks up the name by using the enum's numeric value as the index, so the enum order
' and the table order must match entry for entry.
Option Strict On
Option Explicit On
Namespace AlleRel.Net
Class LogItem
    Private mvarItemWidth As Short 'local copy
    ''' <summary>
    ''' Kept as an Integer and converted in both directions by ItemName, so any integer cast to the
    ''' enum is accepted without a check.
    ''' </summary>
    Private mvarItemName As Integer 'local copy
    ''' <summary>
    ''' Values run from 0 in declaration order, with none given explicitly; inserting or moving a
    ''' member shifts every later value and sends ItemNameText to the wrong slot.
    ''' </summary>
    Enum LogItemNameType As Integer
        Timestamp
        CallSign
        Frequency
        QSX_Frequency
        Mode
        ContestName
        SentReport
        ReceiveReport
        CountryPrefix
        StationPrefix
        QTH
        opname
        Comment
        NR
        Section
        Prec
        CK
        Zone
        SentNR
        Points
        IsMultiplier1
        IsMultiplier2
        Power
        Band
        WPXPrefix
        Exchange1
        GridSquare
        Op
        RadioNr
        Run1Run2
        ContactNetworkedCompNr
        NetBiosName
        Hold7
        Hold8
        Hold9
        Hold10
        RCVText
        SNTText
        SectionText
        PowerText
        NameText
        CommentText
        CQZoneText
        SntNrText
        RcvNrText
        Exchange1Text
        SSExchange
        GridSquareText
        IsMultiplier3
        MiscText
        Continent
        RoverLocation
        QSO
        MyCall
        SentToken1
        SentToken2
        SentToken3
        SentToken4
    End Enum
    Public Property ItemWidth() As Short
        Get
            ItemWidth = mvarItemWidth
        End Get
        Set
            mvarItemWidth = value
        End Set
    End Property
    Public Property ItemName() As LogItemNameType
        Get
            ItemName = CType(mvarItemName, LogItemNameType)
        End Get
        Set
            mvarItemName = CType(value, Integer)
        End Set
    End Property
    ''' <summary>
    ''' Slot i holds the database column name for enum value i, so the table and the enum must stay
    ''' in the same order.
    ''' </summary>
    Dim mvarLCTText(57) As String

    Public ReadOnly Property ItemNameText() As String
        Get
            ' For example, Section is 14 and gives "Sect", Zone is 17 and gives "ZN", and
            ' NetBiosName is 31 and gives "Computer"; a value outside 0 to 57 raises
            ' IndexOutOfRangeException.
            ItemNameText = mvarLCTText(CInt(ItemName))
        End Get
    End Property


    ''' <summary>
    ''' Several names differ from the enum member names (Timestamp becomes TS, opname becomes Name),
    ''' so code that matches on column text must use these strings, not the enum names.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarLCTText(0) = "TS"
        mvarLCTText(1) = "CallSign"
        mvarLCTText(2) = "Freq"
        mvarLCTText(3) = "QSXFreq"
        mvarLCTText(4) = "Mode"
        mvarLCTText(5) = "ContestName"
        mvarLCTText(6) = "SNT"
        mvarLCTText(7) = "RCV"
        mvarLCTText(8) = "CountryPrefix"
        mvarLCTText(9) = "StationPrefix"
        mvarLCTText(10) = "QTH"
        mvarLCTText(11) = "Name"
        mvarLCTText(12) = "Comment"
        mvarLCTText(13) = "NR"
        mvarLCTText(14) = "Sect"
        mvarLCTText(15) = "Prec"
        mvarLCTText(16) = "CK"
        mvarLCTText(17) = "ZN"
        mvarLCTText(18) = "SentNR"
        mvarLCTText(19) = "Points"
        mvarLCTText(20) = "IsMultiplier1"
        mvarLCTText(21) = "IsMultiplier2"
        mvarLCTText(22) = "Power"
        mvarLCTText(23) = "Band"
        mvarLCTText(24) = "WPXPrefix"
        mvarLCTText(25) = "Exchange1"
        mvarLCTText(26) = "GridSquare"
        mvarLCTText(27) = "Op"
        mvarLCTText(28) = "RadioNr"
        mvarLCTText(29) = "Run1Run2"
        mvarLCTText(30) = "ContactNetworkedCompNr"
        mvarLCTText(31) = "Computer"
        mvarLCTText(32) = "Hold7"
        mvarLCTText(33) = "Hold8"
        mvarLCTText(34) = "Hold9"
        mvarLCTText(35) = "Hold10"
        mvarLCTText(36) = "RCVText"
        mvarLCTText(37) = "SNTText"
        mvarLCTText(38) = "SectionText"
        mvarLCTText(39) = "PowerText"
        mvarLCTText(40) = "NameText"
        mvarLCTText(41) = "CommentText"
        mvarLCTText(42) = "CQZoneText"
        mvarLCTText(43) = "SntNrText"
        mvarLCTText(44) = "RcvNrText"
        mvarLCTText(45) = "Exchange1Text"
        mvarLCTText(46) = "SSExchange"
        mvarLCTText(47) = "GridSquareText"
        mvarLCTText(48) = "IsMultiplier3"
        mvarLCTText(49) = "MiscText"
        mvarLCTText(50) = "Continent"
        mvarLCTText(51) = "RoverLocation"
        mvarLCTText(52) = "QSO"
        mvarLCTText(53) = "MyCall"
        mvarLCTText(54) = "SentToken1"
        mvarLCTText(55) = "SentToken2"
        mvarLCTText(56) = "SentToken3"
        mvarLCTText(57) = "SentToken4"

    End Sub

    Public Sub New()
        ' Must run before ItemNameText is read; without it every slot is Nothing.
        Class_Initialize_Renamed()
    End Sub

End Class
End Namespace
