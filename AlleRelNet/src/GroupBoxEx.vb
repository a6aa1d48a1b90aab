' Paints a group box caption over a strip cleared with the back colour. For the control named
' CalFrame, it also outlines the first child control in the owning entry window's border colour,
' but only while that window's RedDot is visible and shows the transmit colour. Nothing is painted
' in the designer, and any exception goes to SharedCode.HandleError instead of leaving OnPaint.
Option Explicit On
Option Strict On
Imports System.Drawing.Drawing2D

Namespace AlleRel.Net
Public Class GroupBoxEx : Inherits GroupBox

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            If Not Me.DesignMode Then
                Dim size As Size = TextRenderer.MeasureText(Me.Text, Me.Font)
                ' The caption strip starts 6 pixels in from the frame's left edge and is as tall as
                ' the measured text. It is cleared with the back colour before the text is drawn
                ' over it.
                Dim rect As Rectangle = Me.ClientRectangle
                rect.X += 6
                rect.Width = Me.Width
                rect.Height = size.Height

                Using b As New SolidBrush(Me.BackColor)
                    e.Graphics.FillRectangle(b, rect)
                End Using

                e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                Using b As New SolidBrush(Me.ForeColor)
                    e.Graphics.DrawString(Me.Text, Me.Font, b, rect)
                End Using

                If Me.Name = "CalFrame" Then
                    Dim CalFrameParent = MainEntryWindow
                    ' With no main entry window, only the caption is drawn.
                    If CalFrameParent Is Nothing Then Exit Sub

                    ' A frame hosted anywhere other than MainEntryWindow takes its RedDot and
                    ' border colour from Station.EntryWindowFor(2).
                    If Me.Parent.Handle <> MainEntryWindow.Handle Then
                        CalFrameParent = Station.EntryWindowFor(2)
                    End If


                    If Me.Controls.Count > 0 Then
                        If CalFrameParent.RedDot.Visible = True Then
                            If CalFrameParent.RedDot.ForeColor = AppStyles.XmitColor Then
                                Using p As New Pen(CalFrameParent.bordercolor)
                                    ' The outline starts one pixel outside the first child's left
                                    ' and top edges, is two pixels wider than it, and runs down to
                                    ' the bottom of the client area.
                                    e.Graphics.DrawRectangle(p, Me.Controls(0).Left - 1, Me.Controls(0).Top - 1, Me.Controls(0).Width + 2, Me.ClientSize.Height - Controls(0).Top)
                                End Using
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

End Class
End Namespace
