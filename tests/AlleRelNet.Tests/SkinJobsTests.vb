''' <summary>Config > Manage Skins, Colors and Fonts: the editor the menu opens restyles the windows and keeps the look as a skin.</summary>
<Collection("Logger")>
Public Class SkinJobsTests
    Private ReadOnly logger As StartedLogger
    Private ReadOnly w As EntryWindow

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
        w = logger.Window
    End Sub

    ''' <summary>The editor, opened by the main window's menu item as the user opens it.</summary>
    Private Function OpenEditor() As ApplicationStylesEditor
        logger.OnUi(Sub() w.MainMenu1.Items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.Cast(Of ToolStripItem)).First(Function(i) i.Name = "mnu_SetSkin").PerformClick())
        Dim editor As ApplicationStylesEditor = logger.OnUi(Function() Application.OpenForms.OfType(Of ApplicationStylesEditor).Single)
        Assert.True(logger.WaitFor(Function() editor.IsLoadCompleted))
        Return editor
    End Function

    <Fact>
    Public Sub AColourReachesTheEntryWindowAndASavedSkinComesBack()
        Dim folder As String = SharedCode.FilePathMgr.FolderPathUserSkinsAndLayouts
        Dim before As String = Path.Combine(folder, "SkinTestBefore.xml")
        Dim plum As String = Path.Combine(folder, "SkinTestPlum.xml")
        Dim oldSkin As String = GetCYRETECSetting("Skin", "None")
        Dim editor As ApplicationStylesEditor = OpenEditor()
        Try
            logger.OnUi(Sub()
                            editor.SaveSkin(before)
                            editor.ApplyStyle("FormBackColor", Color.Plum)
                        End Sub)
            Assert.Equal(Color.Plum.ToArgb, logger.OnUi(Function() w.BackColor.ToArgb))
            logger.OnUi(Sub()
                            editor.SaveSkin(plum)
                            editor.LoadSkin(before)
                        End Sub)
            Assert.NotEqual(Color.Plum.ToArgb, logger.OnUi(Function() w.BackColor.ToArgb))
            logger.OnUi(Sub() editor.LoadSkin(plum))
            Assert.Equal(Color.Plum.ToArgb, logger.OnUi(Function() w.BackColor.ToArgb))
            ' The skin the next start loads.
            Assert.Equal(plum, GetCYRETECSetting("Skin", "None"))
        Finally
            logger.OnUi(Sub()
                            If File.Exists(before) Then AppStyles.LoadSkin(before, "Both")
                            SaveCYRETECSetting("Skin", oldSkin)
                            editor.Close()
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub WindowsSnapOntoTheScreenOnlyOnceTheEditorTurnsSnappingOn()
        Dim oldPlace As Point = logger.OnUi(Function() w.Location)
        Dim oldSnap As Boolean = IsSnapWindows
        Dim editor As ApplicationStylesEditor = OpenEditor()
        Try
            logger.OnUi(Sub() editor.SnapCheck.Checked = False)
            logger.OnUi(Sub() w.Left = -200)
            Assert.Equal(-200, logger.OnUi(Function() w.Left))
            logger.OnUi(Sub() editor.SnapCheck.Checked = True)
            logger.OnUi(Sub() w.Left = -150)
            Assert.True(logger.OnUi(Function() w.Left) >= 0)
            Assert.Equal("True", GetCYRETECSetting("IsSnapWindows", "False"))
        Finally
            logger.OnUi(Sub()
                            editor.SnapCheck.Checked = oldSnap
                            w.Location = oldPlace
                            editor.Close()
                        End Sub)
        End Try
    End Sub
End Class
