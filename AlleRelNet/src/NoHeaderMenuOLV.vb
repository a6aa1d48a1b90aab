' Lets a list view catch right clicks above its first row, raising HeaderRightClick instead of
' showing the default context menu.
Imports BrightIdeasSoftware

Namespace AlleRel.Net
Public Class NoHeaderMenuOLV

    Inherits FastObjectListView

    Public Sub New()
        MyBase.New
    End Sub

    Public FirstRowTop As Integer = 0


    Public Delegate Sub HeaderRightClickEventHandler(ByVal clientpt As Point)
    Public Event HeaderRightClick As HeaderRightClickEventHandler

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = 123 Then 	      'WM_CONTEXTMENU  
            Dim x, y As Int32
            ' LParam packs signed 16-bit screen coordinates; shifting left then right sign-extends
            ' each word, so 0x00C8FFF6 gives x = -10, y = 200.
            x = CInt((m.LParam.ToInt64 << 48) >> 48)  'LoWord  
            y = CInt((m.LParam.ToInt64 << 32) >> 48)  'HiWord  

            Dim p As New Point(x, y)
            Dim clientp As Point = PointToClient(p)

            ' With FirstRowTop left at 0 this range is empty, so nothing is caught until it is
            ' set.
            If clientp.Y >= 0 AndAlso clientp.Y < FirstRowTop Then
                'do your own thing  
                RaiseEvent HeaderRightClick(clientp)
                Return ' important to not passthru 
            End If
        End If

        MyBase.WndProc(m)
    End Sub

End Class
End Namespace
