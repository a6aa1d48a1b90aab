' Declares a delegate for callbacks that receive one message string.
Option Explicit On
Option Strict On

Namespace AlleRel.Net

    Friend Delegate Sub NewCQSpotMethod([message] As String)

End Namespace
