Namespace AlleRel.Net
Partial Class EntryWindow
    Inherits AlleRel.Net.CYRETECBaseForm

End Class
End Namespace
