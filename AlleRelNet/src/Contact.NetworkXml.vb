' Turns a contact into XML strings for network peers, sends a delete notice when broadcasting is
' on, checks field lengths and opens the edit dialog. Both XML builders follow the same steps: an
' XmlWriter from SharedCode.NewWriter writes one root element of child values into a MemoryStream,
' and the bytes are then decoded as UTF-8. Section, state, call history and section lookup are
' handed to AlleRelCommon. EditRow loads a row with FromRow and then calls EditData, so the dialog
' opens on the loaded values.
Imports System.IO
Imports System.Net
Imports System.Xml
Imports NorveNix

Namespace AlleRel.Net
Partial Public Class Contact

    ''' <summary>
    ''' Writes the fields in a fixed order under a root element named by startElementName. The
    ''' oldcall and oldtimestamp elements are always written; when the caller omits them they hold
    ''' an empty string and 1/1/1900.
    ''' </summary>
    Public Function BuildContactXml(ByVal startElementName As String, Optional ByVal oldcall As String = "", Optional ByVal oldtimestamp As Date = #1/1/1900#) As String

        Dim parmExchangeSent As String

        Using ms As New MemoryStream
            Dim writer As XmlWriter = SharedCode.NewWriter(ms)
            writer.WriteStartElement(startElementName)
            writer.WriteXMLElement("app", "CYRETEC")
            writer.WriteXMLElement("contestname", SharedCode.CurrentContestWithQsoParty)
            writer.WriteXMLElement("dbname", DBSupport.strLogDBName)
            writer.WriteXMLElement("contestnr", ContestNR)
            writer.WriteXMLElement("timestamp", uTS(Timestamp))
            writer.WriteXMLElement("mycall", Station.MyCall)
            writer.WriteXMLElement("band", Band)
            ' Both frequencies are scaled by 100 and formatted with no decimals, so a Freq of
            ' 14025.5 is sent as "1402550".
            writer.WriteXMLElement("rxfreq", Format((Freq * 100), "0"))
            writer.WriteXMLElement("txfreq", Format((XmitFrequency * 100), "0"))
            writer.WriteXMLElement("operator", Op)
            writer.WriteXMLElement("mode", Mode)
            writer.WriteXMLElement("call", CallSign)
            writer.WriteXMLElement("countryprefix", CountryPrefix)
            writer.WriteXMLElement("wpxprefix", WPXPrefix)
            writer.WriteXMLElement("stationprefix", StationPrefix)
            writer.WriteXMLElement("continent", Continent)
            writer.WriteXMLElement("snt", SNT)
            writer.WriteXMLElement("sntnr", SentNR)
            writer.WriteXMLElement("rcv", RCV)
            writer.WriteXMLElement("rcvnr", NR)
            writer.WriteXMLElement("gridsquare", GridSquare)
            writer.WriteXMLElement("exchange1", Exchange1)
            writer.WriteXMLElement("section", Sect)
            writer.WriteXMLElement("comment", Comment)
            writer.WriteXMLElement("qth", QTH)
            writer.WriteXMLElement("name", Name)
            writer.WriteXMLElement("power", Power)
            writer.WriteXMLElement("misctext", MiscText)
            writer.WriteXMLElement("zone", ZN)
            writer.WriteXMLElement("prec", Prec)
            writer.WriteXMLElement("ck", CK)
            writer.WriteXMLElement("ismultiplier1", IsMultiplier1)
            writer.WriteXMLElement("ismultiplier2", IsMultiplier2)
            writer.WriteXMLElement("ismultiplier3", IsMultiplier3)
            writer.WriteXMLElement("points", Points)
            writer.WriteXMLElement("radionr", RadioNr)
            writer.WriteXMLElement("run1run2", Run1Run2)
            writer.WriteXMLElement("RoverLocation", RoverLocation)
            writer.WriteXMLElement("RadioInterfaced", RadioInterfaced)
            writer.WriteXMLElement("NetworkedCompNr", ContactNetworkedCompNr)
            writer.WriteXMLElement("IsOriginal", IsOriginal)
            writer.WriteXMLElement("NetBiosName", NetBiosName)
            writer.WriteXMLElement("IsRunQSO", IsRunQSO)
            ' The host name is HTML-encoded before it is written, so a character such as "&"
            ' arrives as an entity in the element's text.
            writer.WriteXMLElement("StationName", WebUtility.HtmlEncode(AlleRelCommon.Utility.LocalHostName))
            ' The "N" format writes the Guid as 32 hex digits with no separators.
            writer.WriteXMLElement("ID", Id.ToString("N").Replace("-", ""))
            writer.WriteXMLElement("IsClaimedQso", IsClaimedQso)
            writer.WriteXMLElement("oldtimestamp", uTS(oldtimestamp))
            writer.WriteXMLElement("oldcall", oldcall)

            ' The contest instance's sent exchange is the default value, but in rover mode the
            ' contact's RoverLocation replaces it.
            parmExchangeSent = Station.CurrentContestInstance.SentExchange
            If Station.CurrentContestInstance.IsRoverMode Then parmExchangeSent = RoverLocation
            writer.WriteXMLElement("SentExchange", parmExchangeSent)

            ' The empty Then branch means CabrilloString is written only when the contest has a
            ' Cabrillo format other than None.
            If Station.CurrentContest.contestobj.CabrilloFormat = CABRILLO_FORMAT.None Then
            Else
                writer.WriteXMLElement("CabrilloString", CabrilloString(False))
            End If

            writer.WriteEndElement()
            ' Closing the writer flushes its buffered output into ms. Without this, ToArray could
            ' return a truncated document. ToArray still works on a closed MemoryStream.
            writer.Close()
            Return System.Text.Encoding.UTF8.GetString(ms.ToArray)

        End Using
    End Function

    ''' <summary>
    ''' Returns at once when broadcasting is off. The deleted QSO is named by the passed call and
    ''' timestamp, but the band, contest number and ID come from this instance. CDate throws if
    ''' localTimestamp is not a date string.
    ''' </summary>
    Friend Sub BroadcastDeleteIfEnabled(ByVal localCall As String, ByVal localTimestamp As String)
        If Not N1MMIF.IsBroadcastContact Then Return

        Using PerformanceTraceHelper.LogStart("Contact.BroadcastDelete = {0}", CallSign)

            Using ms As New MemoryStream
                Dim writer As XmlWriter = SharedCode.NewWriter(ms)
                With writer
                    .WriteStartElement("contactdelete")
                    .WriteXMLElement("app", "CYRETEC")
                    .WriteXMLElement("timestamp", uTS(CDate(localTimestamp)))
                    .WriteXMLElement("call", localCall)
                    .WriteXMLElement("mycall", Station.MyCall)
                    .WriteXMLElement("band", Band)
                    .WriteXMLElement("contestnr", ContestNR)
                    .WriteXMLElement("StationName", WebUtility.HtmlEncode(AlleRelCommon.Utility.LocalHostName))
                    .WriteXMLElement("ID", Id.ToString("N").Replace("-", ""))
                    .WriteEndElement()
                    .Close()
                End With

                ' The XML is passed as a string; whether it is actually sent is decided inside
                ' BroadcastContactIfEnabled.
                N1MMIF.BroadcastContactIfEnabled(System.Text.Encoding.UTF8.GetString(ms.ToArray))

            End Using

        End Using
    End Sub

    ''' <summary>
    ''' This helper and the three below pass Comment or this contact to their AlleRelCommon
    ''' counterparts, so the parsing and lookup logic lives in one place.
    ''' </summary>
    Function SectionFromComment() As String
        Return AlleRelCommon.SectionFromComment(Comment)
    End Function

    Function StateFromComment() As String
        Return AlleRelCommon.StateFromComment(Comment)
    End Function

    Sub FindSect()
        AlleRelCommon.FindSect(Me)
    End Sub

    Sub UpdateFromCallHistory()
        AlleRelCommon.UpdateFromCallHistory(Me)
    End Sub

    ''' <summary>
    ''' Fields are checked in a fixed order, and the label of the first one over its limit is
    ''' returned. For example, a 16-character callsign returns "Callsign" even if later fields are
    ''' also too long. An empty string means every field fits. VB's Len gives 0 for Nothing, so
    ''' unset fields pass.
    ''' </summary>
    Function ErrorCheckData() As String
        ErrorCheckData = ""
        If Len(CallSign) > 15 Then Return "Callsign"
        If Len(Mode) > 6 Then Return "Mode"
        If Len(ContestName) > 10 Then Return "Contest Name"
        If Len(SNT) > 10 Then Return "SentText"
        If Len(RCV) > 15 Then Return "RcvText"
        If Len(CountryPrefix) > 8 Then Return "Country Prefix"
        If Len(StationPrefix) > 15 Then Return "Station Prefix"
        If Len(QTH) > 25 Then Return "QTH"
        If Len(Name) > 20 Then Return "Name"
        If Len(Comment) > 60 Then Return "Comment"
        If Len(Sect) > 8 Then Return "Section/State"
        If Len(Prec) > 1 Then Return "Precedence"
        If Len(Power) > 8 Then Return "Power"
        If Len(WPXPrefix) > 8 Then Return "WPX Prefix"
        If Len(Exchange1) > 20 Then Return "Exchange"
        If Len(Op) > 20 Then Return "Operator"
        If Len(GridSquare) > 6 Then Return "Grid Square"
        If Len(MiscText) > 20 Then Return "Misc"
        If Len(ContactType) > 1 Then Return "Contact Type"
        If Len(Continent) > 2 Then Return "Continent"
        If Len(RoverLocation) > 10 Then Return "Rover QTH"

    End Function

    ''' <summary>
    ''' FromRow fills this instance from rdr before the dialog opens, so the editor shows the stored
    ''' values.
    ''' </summary>
    Sub EditRow(ByRef rdr As Object)
        FromRow(rdr, True)
        EditData()
    End Sub

    ''' <summary>
    ''' The dialog is modal and gets this same instance, so edits change this object directly. Save
    ''' sets the dialog's SaveContact flag, and the Using block disposes the form after it closes.
    ''' </summary>
    Sub EditData(Optional ByRef Save As Boolean = True)

        Using editcontact As New EditContact
        editcontact.ctact = Me
        editcontact.SaveContact = Save
        editcontact.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' The contact is passed to ToRow with fixed arguments inside a trace scope labelled with the
    ''' call sign, so the timing covers only that call.
    ''' </summary>
    Sub LogContact()

        Using PerformanceTraceHelper.LogStart("Contact.LogContact - {0}", Me.CallSign)

            ToRow(Nothing, True, False, False, Nothing, False, False)

        End Using
    End Sub

End Class
End Namespace
