Namespace AlleRel.Net
Partial Class DigitalInterface
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents Callsend As System.Windows.Forms.Button
    Public WithEvents Calltext As System.Windows.Forms.ListBox
    Friend WithEvents Macroframe1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Macro5 As System.Windows.Forms.Button
    Friend WithEvents Macro4 As System.Windows.Forms.Button
    Friend WithEvents Macro1 As System.Windows.Forms.Button
    Friend WithEvents Macro0 As System.Windows.Forms.Button
    Friend WithEvents Macro7 As System.Windows.Forms.Button
    Friend WithEvents Macro6 As System.Windows.Forms.Button
    Friend WithEvents Macro2 As System.Windows.Forms.Button
    Friend WithEvents Macro3 As System.Windows.Forms.Button
    Friend WithEvents Macroframe2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Macro9 As System.Windows.Forms.Button
    Friend WithEvents Macro10 As System.Windows.Forms.Button
    Friend WithEvents Macro8 As System.Windows.Forms.Button
    Friend WithEvents Macro11 As System.Windows.Forms.Button
    Friend WithEvents Macro12 As System.Windows.Forms.Button
    Friend WithEvents Macro15 As System.Windows.Forms.Button
    Friend WithEvents Macro14 As System.Windows.Forms.Button
    Friend WithEvents Macro13 As System.Windows.Forms.Button
    Friend WithEvents Macroframe3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Macro18 As System.Windows.Forms.Button
    Friend WithEvents Macro17 As System.Windows.Forms.Button
    Friend WithEvents Macro16 As System.Windows.Forms.Button
    Friend WithEvents Macro22 As System.Windows.Forms.Button
    Friend WithEvents Macro19 As System.Windows.Forms.Button
    Friend WithEvents Macro20 As System.Windows.Forms.Button
    Friend WithEvents Macro21 As System.Windows.Forms.Button
    Friend WithEvents Macro23 As System.Windows.Forms.Button
    Public WithEvents rtfRX2 As System.Windows.Forms.RichTextBox
    Public WithEvents rtfRX0 As System.Windows.Forms.RichTextBox
    Public WithEvents rtfRX1 As System.Windows.Forms.RichTextBox
    Public WithEvents Channelpause4 As System.Windows.Forms.Label
    Public WithEvents Channelpause3 As System.Windows.Forms.Label
    Public WithEvents Channelpause2 As System.Windows.Forms.Label
    Public WithEvents Channelpause1 As System.Windows.Forms.Label
End Class
End Namespace
