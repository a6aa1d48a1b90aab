Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class GraphicalBandmap
    Inherits AlleRel.Net.CYRETECBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                DisposeShapeContainer(ShapeContainer1)
            End If
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Arrow2 As System.Windows.Forms.Label
    Friend WithEvents TXArrow As System.Windows.Forms.Label
    Friend WithEvents BandmapContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnu_View As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_BlacklistSpot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_BlacklistSpotter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Zoomin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ZoomOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_ViewBottomOfBand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewTopOfBand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_RemoveSingleBandSpotsNotSelf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_RemoveSingleBandSpots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_RemoveAllSpots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_TurnRotor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewShowLast10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewShowBuckPacket As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SetTransceiverOffsetFrequency As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SetTransceiverTimeout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_SetTransceiverFilterCodes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_CWWide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_CWNarrow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SSBWide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SSBNarrow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_DigiWide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_DigiNarrow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_FindCallsign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_BringToForeground As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ResetRadios As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_ToolsPacketWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_RemoveNonSelfSpots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewShowStation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ViewShowSunriseSunset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrameRadio1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonsPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents mnu_ShowHistory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightClickTimer As System.Windows.Forms.Timer
    Friend WithEvents mnu_ShowMyCallHistory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontSizer As System.Windows.Forms.NumericUpDown
    Friend WithEvents ZoomUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents mnu_ToolsPacketWindow2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FreqRowPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents QSXRowPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents CWPanel As System.Windows.Forms.Panel
    Friend WithEvents CWLabel As System.Windows.Forms.Label
    Friend WithEvents DigiPanel As System.Windows.Forms.Panel
    Friend WithEvents DigiLabel As System.Windows.Forms.Label
    Friend WithEvents SSBPanel As System.Windows.Forms.Panel
    Friend WithEvents SSBLabel As System.Windows.Forms.Label
    Friend WithEvents FrequencyContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SetCWTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetDigiBottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetDigiTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveDigiSubband As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutofBandPanel As System.Windows.Forms.Panel
    Friend WithEvents SetSSBTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetRadioButtonTimer As System.Windows.Forms.Timer
    Friend WithEvents CountdownLabel As System.Windows.Forms.Label
    Friend WithEvents mnu_PacketSpotTimeout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_RemoveSingleBandSpectrumSpots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ShowNetworkStationNames As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents mnuDisableMouseWheel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetRadioButton As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnu_ReverseUpDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArrowUp As System.Windows.Forms.Label
    Friend WithEvents ArrowDown As System.Windows.Forms.Label
    Friend WithEvents MessageLabel As Label
    Friend WithEvents ScrollLock As System.Windows.Forms.Label
    Friend WithEvents Panel1 As BufferedPanel
    Friend WithEvents Panel2 As BufferedPanel
End Class
End Namespace
