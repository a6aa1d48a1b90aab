Namespace AlleRel.Net
' The controls that Audio's InitializeComponent makes but no other piece declares.
Partial Class Audio

    Private components As System.ComponentModel.IContainer
    Friend WithEvents PiperSetup As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents PlayDupeCW As Button
    Friend WithEvents PlayQSOErrorCW As Button
    Friend WithEvents PlayMultCW As Button
    Friend WithEvents PlayMultiMultCW As Button
    Friend WithEvents PlayIsSplitCW As Button
    Friend WithEvents DupeWavFileLabel As Label
    Friend WithEvents QSOErrorWavFileLabel As Label
    Friend WithEvents MultWavFileLabel As Label
    Friend WithEvents MultiMultWavFileLabel As Label
    Friend WithEvents IsSplitAnnounceLabel As Label
    Friend WithEvents AnnouncementSoundCardLabel As Label
    Friend WithEvents ActionLabel1 As Label
    Friend WithEvents EditPhonetics As Button
    Friend WithEvents EditLetters As Button
    Friend WithEvents EditAltPhonetics As Button

End Class
End Namespace
