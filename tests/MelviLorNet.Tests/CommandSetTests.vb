Imports System.Text
Imports MelviLor.Net

''' <summary>The command set of each controller type and the choice of the rotor's target heading.</summary>
Public Class CommandSetTests
    Public Sub New()
        TestFolder.Prepare()
    End Sub

    Private Shared Function Text(ByVal bytes As Byte()) As String
        Return Encoding.ASCII.GetString(bytes).Replace(vbCr, "|").Replace(ChrW(2), "^")
    End Function

    <Theory>
    <InlineData(CInt(RotorTypeCode.RT21), "AP1123|", ";", "BI1;")>
    <InlineData(CInt(RotorTypeCode.RotorEZ), "AP1123|", ";", "AI1;")>
    <InlineData(CInt(RotorTypeCode.DCU), "AP1123;AM1;", ";", "AI1;")>
    <InlineData(CInt(RotorTypeCode.Yaesu), "M123|", "S|", "C|")>
    <InlineData(CInt(RotorTypeCode.M2Orion), "A|123|", "S|", "A|")>
    <InlineData(CInt(RotorTypeCode.RC2800PA), "A123|", "S|", "A|")>
    <InlineData(CInt(RotorTypeCode.RC2800PX), "A123.4|", "S|", "A|")>
    <InlineData(CInt(RotorTypeCode.Prosistel), "^AG123|", "^AG997|", "^A?|")>
    <InlineData(CInt(RotorTypeCode.ProsistelD), "^AG123|", "^AG997|", "^A?|")>
    <InlineData(CInt(RotorTypeCode.ProsistelC), "^AG1234|", "^AG9970|", "^A?|")>
    Public Sub TextControllersGetTheirOwnGoStopAndQuery(type As Integer, go As String, [stop] As String, query As String)
        Dim t As RotorTypeCode = CType(type, RotorTypeCode)
        Assert.Equal(go, Text(Rotor.GoCommand(t, 123.4!)))
        Assert.Equal([stop], Text(Rotor.StopCommand(t)))
        Assert.Equal(query, Text(Rotor.QueryCommand(t)))
    End Sub

    <Theory>
    <InlineData(CInt(RotorTypeCode.RT21), "123.4;", 123.4!)>
    <InlineData(CInt(RotorTypeCode.RotorEZ), ";087", 87.0!)>
    <InlineData(CInt(RotorTypeCode.DCU), ";359", 359.0!)>
    <InlineData(CInt(RotorTypeCode.Yaesu), "+0450" & vbCr, 450.0!)>
    <InlineData(CInt(RotorTypeCode.Yaesu), "AZ=123" & vbCr, 123.0!)>
    <InlineData(CInt(RotorTypeCode.Yaesu), "+012", -1.0!)>
    <InlineData(CInt(RotorTypeCode.RC2800PX), "A=68.4 S=0" & vbCr, 68.4!)>
    <InlineData(CInt(RotorTypeCode.RC2800PX), "A=68.4", -1.0!)>
    <InlineData(CInt(RotorTypeCode.ProsistelD), "A,?,270,R" & vbCr, 270.0!)>
    <InlineData(CInt(RotorTypeCode.ProsistelC), "A,?,2705,B" & vbCr, 270.5!)>
    <InlineData(CInt(RotorTypeCode.NoRotor), ";087", -1.0!)>
    Public Sub RepliesGiveTheHeadingOnceComplete(type As Integer, reply As String, heading As Single)
        Assert.Equal(heading, Rotor.ParseReply(CType(type, RotorTypeCode), Encoding.ASCII.GetBytes(reply)), 3)
    End Sub

    <Fact>
    Public Sub SpidControllersUseTheBinaryPacket()
        ' Rot1Prog: whole degrees (PH 1); Rot2Prog: tenths (PH 10); 'W', H1-H4, PH, V1-V4, PV, K, ' '.
        Assert.Equal(New Byte() {&H57, 48, 52, 56, 51, 1, 48, 51, 54, 48, 1, &H2F, &H20}, Rotor.GoCommand(RotorTypeCode.Alfaspid, 123))
        Assert.Equal(New Byte() {&H57, 52, 56, 51, 52, 10, 51, 54, 48, 48, 10, &H2F, &H20}, Rotor.GoCommand(RotorTypeCode.AlfaSpidROT2, 123.4!))
        Assert.Equal(CByte(&HF), Rotor.StopCommand(RotorTypeCode.Alfaspid)(11))
        Assert.Equal(CByte(&H1F), Rotor.QueryCommand(RotorTypeCode.AlfaSpidROT2)(11))
        Assert.Equal(123.0!, Rotor.ParseReply(RotorTypeCode.Alfaspid, {&H57, 4, 8, 3, &H20}))
        Assert.Equal(123.4!, Rotor.ParseReply(RotorTypeCode.AlfaSpidROT2, {&H57, 4, 8, 3, 4, 10, 3, 6, 0, 0, 10, &H20}), 3)
        Assert.Equal(-1.0!, Rotor.ParseReply(RotorTypeCode.AlfaSpidROT2, {&H57, 4, 8, 3, &H20}))
    End Sub

    <Theory>
    <InlineData(-1.0!, 360, 100.0, 10.0, False, 90.0!)>
    <InlineData(-1.0!, 360, 5.0, 10.0, False, 355.0!)>
    <InlineData(300.0!, 360, 100.0, 0.0, True, 280.0!)>
    <InlineData(10.0!, 360, 100.0, 0.0, True, 100.0!)>
    <InlineData(350.0!, 450, 20.0, 0.0, False, 380.0!)>
    <InlineData(100.0!, 450, 20.0, 0.0, False, 20.0!)>
    Public Sub TargetTakesOffsetBidirectionalAndOverlap(heading As Single, limit As Short, bearing As Double, offset As Double, bidirectional As Boolean, target As Single)
        RotationLimit = limit
        Dim r As New Rotor(16)
        r.Heading = heading
        Assert.Equal(target, r.TargetFor(bearing, offset, bidirectional), 3)
    End Sub
End Class
