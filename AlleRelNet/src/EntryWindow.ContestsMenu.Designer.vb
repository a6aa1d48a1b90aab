Namespace AlleRel.Net
Partial Class EntryWindow
    Inherits CYRETECBaseForm

    Public WithEvents MainMenu1 As MenuStrip
    Public WithEvents _mnu_FileContests_0 As ToolStripMenuItem
    Public WithEvents _mnu_FileContests_1 As ToolStripMenuItem
    Public WithEvents _mnu_FileContests_2 As ToolStripMenuItem
    Public WithEvents _mnu_FileContests_3 As ToolStripMenuItem
    Public WithEvents _mnu_FileContests_4 As ToolStripMenuItem
    Public WithEvents _mnu_FileContests_5 As ToolStripMenuItem
    Public WithEvents _mnu_FileContests_6 As ToolStripMenuItem
    Public WithEvents _mnu_FileContests_7 As ToolStripMenuItem
    Public WithEvents _mnu_FileContests_8 As ToolStripMenuItem
End Class
End Namespace
