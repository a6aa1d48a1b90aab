Namespace AlleRel.Net

''' <summary>
''' The radio slot a contest routine reads its contact from. Invalid names no radio: the contact
''' of the right-hand slot, as StationClass.CurrentContact gives it for any number but 1.
''' </summary>
Public Enum RadioNumber As Short
    Invalid = 0
End Enum

''' <summary>
''' The mode filter of DBSupport.IsQSOMult1Mult2 (ModeStrSelect); NO_TYPE counts contacts of every
''' mode.
''' </summary>
Public Enum ContestType As Integer
    NO_TYPE = 0
End Enum

End Namespace
