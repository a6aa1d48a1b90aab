Namespace AlleRel.Net
''' <summary>
''' How often a multiplier counts, as IContest.IsMultPer gives it (the values of IContest.MultPer).
''' </summary>
Public Enum MultiplierValues
    NONE = 0
    BYBAND = 1
    BYMODE = 2
    BYBANDMODE = 3
    ONCE = 4
End Enum
End Namespace
