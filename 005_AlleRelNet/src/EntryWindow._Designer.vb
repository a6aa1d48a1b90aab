Namespace AlleRel.Net
Partial Class EntryWindow
    Inherits CYRETECBaseForm

End Class
End Namespace
