' Declares TelnetClient's integer-backed cluster kind enumeration and two private delegate
' signatures.
Namespace AlleRel.Net
Partial Class TelnetClient
    Inherits SingletonWinform

    Public Enum ClusterType As Integer
        ''' <summary>
        ''' Unknown is zero, so an unassigned ClusterType value defaults to it.
        ''' </summary>
        Unknown = 0
        CCCluster = 1
        ARCluster = 2
        DXSpider = 3
        Go = 4
    End Enum

    Private Delegate Sub SetTextCallback(aMsg As String, packetMessageInfo As PacketMessageExtraInfo)
    Private Delegate Sub maincall()
End Class
End Namespace
