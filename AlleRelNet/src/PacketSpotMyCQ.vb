' Declares a PacketSpot subtype that adds no members of its own.
Namespace AlleRel.Net
Public Class PacketSpotMyCQ
    Inherits PacketSpot

End Class

End Namespace
