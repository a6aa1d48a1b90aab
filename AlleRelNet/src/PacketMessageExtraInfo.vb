' Maps a packet message type and a preferred-spotter flag to one of a fixed set of shared,
' immutable descriptor objects. Callers get an instance from Create, which selects by both type
' and flag, or from the shortcut properties, which return the non-preferred instance for seven of
' the types. Every instance is built once by the shared field initializers through the private
' constructor, so no other code can add one. The equality operators compare the two stored values,
' and because each pair has a single instance, that matches reference identity for these objects.
Namespace AlleRel.Net
''' <summary>
''' Immutable pair of message type and preferred-spotter flag. The private constructor makes the 22
''' shared instances below the only ones, one per type and flag, so every message shares them
''' instead of allocating its own.
''' </summary>
Friend Class PacketMessageExtraInfo

#Region "Properties"

    ''' <summary>
    ''' These initial values hold only until the constructor body overwrites them.
    ''' </summary>
    Friend ReadOnly Property MessageType As AlleRelCommon.PacketMessageType = AlleRelCommon.PacketMessageType.PacketMessage
    ''' <summary>
    ''' Set by the constructor to the preferredSpotter argument. Together with MessageType it forms
    ''' the key that picks one of the shared instances.
    ''' </summary>
    Friend ReadOnly Property SpottedByPreferredSpotter As Boolean = False

#End Region

#Region "Static Readonly Property"

    ''' <summary>
    ''' These shortcuts always return the non-preferred variant. A preferred-spotter instance comes
    ''' only from Create.
    ''' </summary>
    Friend Shared ReadOnly Property LocalTraceMessage As PacketMessageExtraInfo
        Get
            ' Returns the same object on every call, so an Is comparison against this shortcut
            ' matches the instance Create(LocalTraceMessage, False) returns.
            Return PacketMessageExtraInfo.LocalTraceMessage_False
        End Get
    End Property

    Friend Shared ReadOnly Property CWSpot As PacketMessageExtraInfo
        Get
            Return PacketMessageExtraInfo.CWSpot_False
        End Get
    End Property

    ''' <summary>
    ''' Also the object Create hands back for a type with no case of its own when the flag is False.
    ''' </summary>
    Friend Shared ReadOnly Property PacketNewSpot As PacketMessageExtraInfo
        Get
            Return PacketMessageExtraInfo.PacketNewSpot_False
        End Get
    End Property

    Friend Shared ReadOnly Property PacketFilteredSpot As PacketMessageExtraInfo
        Get
            Return PacketMessageExtraInfo.PacketFilteredSpot_False
        End Get
    End Property

    Friend Shared ReadOnly Property SSBSpot As PacketMessageExtraInfo
        Get
            Return PacketMessageExtraInfo.SSBSpot_False
        End Get
    End Property

    Friend Shared ReadOnly Property DigiSpot As PacketMessageExtraInfo
        Get
            Return PacketMessageExtraInfo.DigiSpot_False
        End Get
    End Property

    Friend Shared ReadOnly Property PacketMyCallSpotted As PacketMessageExtraInfo
        Get
            Return PacketMessageExtraInfo.PacketMyCallSpotted_False
        End Get
    End Property

#End Region

#Region "Shared Function"

    ''' <summary>
    ''' Always returns one of the shared instances, never a new one. A type without its own instance
    ''' falls back to PacketNewSpot, keeping the requested flag.
    ''' </summary>
    Friend Shared Function Create(ByVal msgType As AlleRelCommon.PacketMessageType, ByVal preferredSpotter As Boolean) As PacketMessageExtraInfo
        ' The flag chooses which of the two Select blocks runs, and the type chooses the case
        ' inside it. Both blocks list the same eleven types in the same order, and every case
        ' returns at once.
        If preferredSpotter Then
            Select Case msgType
                Case AlleRelCommon.PacketMessageType.CWSpot : Return CWSpot_True
                Case AlleRelCommon.PacketMessageType.DigiSpot : Return DigiSpot_True
                Case AlleRelCommon.PacketMessageType.LocalTraceMessage : Return LocalTraceMessage_True
                Case AlleRelCommon.PacketMessageType.PacketAnnouncement : Return PacketAnnouncement_True
                Case AlleRelCommon.PacketMessageType.PacketFilteredSpot : Return PacketFilteredSpot_True
                Case AlleRelCommon.PacketMessageType.PacketMessage : Return PacketMessage_True
                Case AlleRelCommon.PacketMessageType.PacketMyCallSpotted : Return PacketMyCallSpotted_True
                Case AlleRelCommon.PacketMessageType.PacketNewSpot : Return PacketNewSpot_True
                Case AlleRelCommon.PacketMessageType.PacketOldSpot : Return PacketOldSpot_True
                Case AlleRelCommon.PacketMessageType.PacketWWV : Return PacketWWV_True
                Case AlleRelCommon.PacketMessageType.SSBSpot : Return SSBSpot_True
                ' Example: an enum value not listed above, with preferredSpotter True, yields
                ' PacketNewSpot_True. Its MessageType then reads back as PacketNewSpot, so the
                ' requested type cannot be recovered from the result, and the result compares
                ' equal to Create(PacketNewSpot, True).
                Case Else : Return PacketNewSpot_True
            End Select
        End If

        ' Reached only when preferredSpotter is False.
        Select Case msgType
            Case AlleRelCommon.PacketMessageType.CWSpot : Return CWSpot_False
            Case AlleRelCommon.PacketMessageType.DigiSpot : Return DigiSpot_False
            Case AlleRelCommon.PacketMessageType.LocalTraceMessage : Return LocalTraceMessage_False
            Case AlleRelCommon.PacketMessageType.PacketAnnouncement : Return PacketAnnouncement_False
            Case AlleRelCommon.PacketMessageType.PacketFilteredSpot : Return PacketFilteredSpot_False
            Case AlleRelCommon.PacketMessageType.PacketMessage : Return PacketMessage_False
            Case AlleRelCommon.PacketMessageType.PacketMyCallSpotted : Return PacketMyCallSpotted_False
            Case AlleRelCommon.PacketMessageType.PacketNewSpot : Return PacketNewSpot_False
            Case AlleRelCommon.PacketMessageType.PacketOldSpot : Return PacketOldSpot_False
            Case AlleRelCommon.PacketMessageType.PacketWWV : Return PacketWWV_False
            Case AlleRelCommon.PacketMessageType.SSBSpot : Return SSBSpot_False
            ' Same fallback for the non-preferred block. Giving a new enum member its own instance
            ' takes a case here, a case in the block above, and both a _False and a _True field.
            Case Else : Return PacketNewSpot_False
        End Select
    End Function

#End Region

#Region "Private Constructor"

    ''' <summary>
    ''' Assigns the backing fields directly because the properties are ReadOnly.
    ''' </summary>
    Private Sub New(ByVal msgType As AlleRelCommon.PacketMessageType, ByVal preferredSpotter As Boolean)
        ' Only the shared field initializers below call this, once each. That is what keeps
        ' exactly one object per combination of type and flag.
        Me._MessageType = msgType
        Me._SpottedByPreferredSpotter = preferredSpotter
    End Sub

#End Region

#Region "Static Readonly Variables - _False"

    ''' <summary>
    ''' Built once when the class is initialized and never changed afterwards, so Create and the
    ''' shortcuts read them without locking.
    ''' </summary>
    Private Shared ReadOnly CWSpot_False As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.CWSpot,
        preferredSpotter:=False)

    Private Shared ReadOnly DigiSpot_False As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.DigiSpot,
        preferredSpotter:=False)

    Private Shared ReadOnly LocalTraceMessage_False As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.LocalTraceMessage,
        preferredSpotter:=False)

    ''' <summary>
    ''' PacketAnnouncement, PacketMessage, PacketOldSpot and PacketWWV have no shortcut property, so
    ''' their instances are reachable only through Create.
    ''' </summary>
    Private Shared ReadOnly PacketAnnouncement_False As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketAnnouncement,
        preferredSpotter:=False)

    Private Shared ReadOnly PacketFilteredSpot_False As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketFilteredSpot,
        preferredSpotter:=False)

    Private Shared ReadOnly PacketMessage_False As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketMessage,
        preferredSpotter:=False)

    Private Shared ReadOnly PacketMyCallSpotted_False As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketMyCallSpotted,
        preferredSpotter:=False)

    ''' <summary>
    ''' Serves as the Case Else result of the non-preferred block and as the value of the
    ''' PacketNewSpot shortcut.
    ''' </summary>
    Private Shared ReadOnly PacketNewSpot_False As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketNewSpot,
        preferredSpotter:=False)

    Private Shared ReadOnly PacketOldSpot_False As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketOldSpot,
        preferredSpotter:=False)

    Private Shared ReadOnly PacketWWV_False As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketWWV,
        preferredSpotter:=False)

    Private Shared ReadOnly SSBSpot_False As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.SSBSpot,
        preferredSpotter:=False)

#End Region

#Region "Static Readonly Variables - _True"

    ''' <summary>
    ''' Mirror of the _False set with the flag True. No shortcut returns any of these, so Create
    ''' with preferredSpotter True is the only way to reach them.
    ''' </summary>
    Private Shared ReadOnly CWSpot_True As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.CWSpot,
        preferredSpotter:=True)

    Private Shared ReadOnly DigiSpot_True As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.DigiSpot,
        preferredSpotter:=True)

    Private Shared ReadOnly LocalTraceMessage_True As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.LocalTraceMessage,
        preferredSpotter:=True)

    Private Shared ReadOnly PacketAnnouncement_True As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketAnnouncement,
        preferredSpotter:=True)

    Private Shared ReadOnly PacketFilteredSpot_True As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketFilteredSpot,
        preferredSpotter:=True)

    Private Shared ReadOnly PacketMessage_True As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketMessage,
        preferredSpotter:=True)

    Private Shared ReadOnly PacketMyCallSpotted_True As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketMyCallSpotted,
        preferredSpotter:=True)

    ''' <summary>
    ''' Also returned by Create for any unlisted type when preferredSpotter is True.
    ''' </summary>
    Private Shared ReadOnly PacketNewSpot_True As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketNewSpot,
        preferredSpotter:=True)

    Private Shared ReadOnly PacketOldSpot_True As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketOldSpot,
        preferredSpotter:=True)

    Private Shared ReadOnly PacketWWV_True As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.PacketWWV,
        preferredSpotter:=True)

    Private Shared ReadOnly SSBSpot_True As New PacketMessageExtraInfo(
        msgType:=AlleRelCommon.PacketMessageType.SSBSpot,
        preferredSpotter:=True)

#End Region

    ''' <summary>
    ''' Defined as the negation of = so the two operators can never disagree.
    ''' </summary>
    Public Shared Operator <>(ByVal h1 As PacketMessageExtraInfo, ByVal h2 As PacketMessageExtraInfo) As Boolean
        ' VB gives comparison higher precedence than Not, so this reads as Not (h1 = h2). All the
        ' work, including the property reads, is left to the = operator.
        Return Not h1 = h2
    End Operator

    ''' <summary>
    ''' Compares values, not references, so any two instances with the same type and flag are equal.
    ''' </summary>
    Public Shared Operator =(ByVal h1 As PacketMessageExtraInfo, ByVal h2 As PacketMessageExtraInfo) As Boolean
        ' Reads properties of both operands, so both must be non-Nothing. Because each pair has
        ' one shared instance, this result matches Is for any two instances from this class. For
        ' example, Create(CWSpot, True) = CWSpot is False, since only the flag differs.
        Return h1.MessageType = h2.MessageType AndAlso h1.SpottedByPreferredSpotter = h2.SpottedByPreferredSpotter
    End Operator

End Class
End Namespace
