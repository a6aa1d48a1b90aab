' Restores the spectrum window's layout and starts data flow when the form loads. The splitter
' orientation and distance are read from saved settings, the radio is handed to SpectrumData, and
' external I/Q capture starts for two source categories. Finally the SDR timer starts. The two
' panel properties simply wrap backing fields.
Imports System.Threading


Namespace AlleRel.Net

    Partial Public Class SpectrumWindow
        Inherits CYRETECBaseForm

        Public WithEvents SpectrumData As AbstractSpectrumProcessing

        Private WithEvents aNIMB As NonIntrusiveMsgBox

        Private Property SpectrumPanel As SplitterPanel
            Get
                Return _spectrumPanel
            End Get
            Set(value As SplitterPanel)
                _spectrumPanel = value
            End Set
        End Property

        Private Property WaterfallPanel As SplitterPanel
            Get
                Return _waterfallPanel
            End Get
            Set(value As SplitterPanel)
                _waterfallPanel = value
            End Set
        End Property


        Private Sub SpectrumWindow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Try

                DoWhileSuspendLayout(Me, Sub()
                                         End Sub)

                CW.sSleep(500)

                SetUpRadio()
                ' Val parses the saved text, and the default is half the form height, so a
                ' 600-pixel form gives 300.
                BarSplitterDistance = Val(ReadSetting("BarSplitterDistance", CStr(Me.Height / 2)))
                ColumnSplitterDistance = Val(ReadSetting("ColumnSplitterDistance", CStr(Me.Height / 2)))

                ResizingInProgress = True
                ' Bar and column layouts each keep their own saved distance, and the chosen
                ' distance is applied after the orientation it belongs to.
                If IsBarChart() Then
                    Splitter.Orientation = Orientation.Vertical
                    Splitter.SplitterDistance = BarSplitterDistance
                Else
                    Splitter.Orientation = Orientation.Horizontal
                    Splitter.SplitterDistance = ColumnSplitterDistance
                End If
                ResizingInProgress = False

                SpectrumData.Radio = Radio
                If Not CWIFMain.IsShuttingDown Then
                    ' Both categories must match these exact strings.
                    If SpectrumData.SourceCategory = "I/Q via ExtIO dll" OrElse
                        SpectrumData.SourceCategory = "IC7610 I/Q via FTDI dll" Then
                        StartExtIO()
                    End If
                End If

                FixedFreqMenuItem.Enabled = FixedModeMenuItem.Checked

                ' The timer interval is 10 ms.
                SDRTimer.Interval = 10
                SDRTimer.Enabled = True
                SDRTimer.Start()

                LastIQWarning = AlleRelCommon.TimeGetTime()
            Catch ex As Exception
                ' Any exception skips the rest of the load steps.
                HandleError(ex, "", "", "")
            End Try
        End Sub

    End Class
End Namespace
