Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace AlleRel.Net
''' <summary>
''' A 32-bit bitmap over a pinned pixel array, so the waterfall can draw into it and copy it
''' without locking bits on every line.
''' </summary>
Public Class DirectBitmap
    Implements IDisposable

    Public ReadOnly Property Bitmap As Bitmap
    Public ReadOnly Property Bits As Integer()
    Public ReadOnly Property Width As Integer
    Public ReadOnly Property Height As Integer
    Private BitsHandle As GCHandle
    Private disposed As Boolean

    Public Sub New(ByVal width As Integer, ByVal height As Integer)
        Me.Width = Math.Max(1, width)
        Me.Height = Math.Max(1, height)
        Bits = New Integer(Me.Width * Me.Height - 1) {}
        BitsHandle = GCHandle.Alloc(Bits, GCHandleType.Pinned)
        Bitmap = New Bitmap(Me.Width, Me.Height, Me.Width * 4, PixelFormat.Format32bppPArgb, BitsHandle.AddrOfPinnedObject())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If disposed Then Return
        disposed = True
        Bitmap.Dispose()
        BitsHandle.Free()
    End Sub
End Class
End Namespace
