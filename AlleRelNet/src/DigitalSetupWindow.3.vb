Namespace AlleRel.Net
Partial Public Class DigitalSetupWindow
    Inherits System.Windows.Forms.Form

End Class
End Namespace
