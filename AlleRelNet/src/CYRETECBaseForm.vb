Imports System.Reflection

Namespace AlleRel.Net
''' <summary>
''' Base of the logger's windows. It reports when the window has been loaded and shown
''' (IsLoadCompleted, counted in AlleRelCommon.AllCYRETECBaseFromsLoadedCount so the entry window
''' can tell when every window has finished its first load), gives subclasses a hook that runs
''' right after that, and serves Me("KEY") from the form's translation dictionary.
''' </summary>
Public Class CYRETECBaseForm
    Inherits System.Windows.Forms.Form

    Private _isLoadCompleted As Boolean
    Private _isCounted As Boolean
    Private ReadOnly _messages As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' True once the window has been loaded and shown for the first time.
    ''' </summary>
    Public ReadOnly Property IsLoadCompleted As Boolean
        Get
            Return _isLoadCompleted
        End Get
    End Property

    ''' <summary>
    ''' Translated text for a key. The form's own "dict" dictionary is used when it declares one,
    ''' else the messages set here. A leading ChrW(&amp;H9D) is dropped from the key, and a missing key
    ''' returns a readable notice rather than throwing.
    ''' </summary>
    Default Public Property Item(ByVal key As String) As String
        Get
            If key IsNot Nothing AndAlso key.Length > 0 AndAlso key(0) = ChrW(&H9D) Then key = key.Substring(1)
            Dim value As String = Nothing
            If key IsNot Nothing AndAlso MessageDictionary().TryGetValue(key, value) Then Return value
            Return "Invalid key - " & key & " - is missing from translation dictionary. Please contact the development team."
        End Get
        Set(ByVal value As String)
            MessageDictionary()(key) = value
        End Set
    End Property

    Private Function MessageDictionary() As IDictionary(Of String, String)
        Dim f As FieldInfo = Me.GetType().GetField("dict", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
        If f IsNot Nothing Then
            Dim d = TryCast(f.GetValue(Me), IDictionary(Of String, String))
            If d IsNot Nothing Then Return d
        End If
        Return _messages
    End Function

    ''' <summary>
    ''' Runs once, on the UI thread, after the window has been loaded and first shown.
    ''' </summary>
    Protected Overridable Sub DoAdditionalWorkAfterLoadAndShown()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If Not _isCounted Then
            _isCounted = True
            AlleRelCommon.AllCYRETECBaseFromsLoadedCount += 1UI
        End If
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        If Not _isLoadCompleted Then
            _isLoadCompleted = True
            DoAdditionalWorkAfterLoadAndShown()
        End If
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        ' A closed window no longer counts, so the count keeps matching the open windows.
        If _isCounted AndAlso AlleRelCommon.AllCYRETECBaseFromsLoadedCount > 0UI Then
            AlleRelCommon.AllCYRETECBaseFromsLoadedCount -= 1UI
        End If
        _isCounted = False
        MyBase.OnFormClosed(e)
    End Sub

    ''' <summary>
    ''' Fills a two-column table with a caption and a text box per field (fields(i, 0) names the
    ''' box, fields(i, 1) is its caption) and returns the boxes in field order.
    ''' </summary>
    Protected Shared Function AddFieldRows(ByVal table As TableLayoutPanel, ByVal fields As String(,)) As List(Of TextBox)
        Dim boxes As New List(Of TextBox)
        For i As Integer = 0 To fields.GetLength(0) - 1
            table.RowStyles.Add(New RowStyle(SizeType.AutoSize))
            table.Controls.Add(New Label With {.Text = fields(i, 1), .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, i)
            Dim tb As New TextBox With {.Name = fields(i, 0) & "Text", .Dock = DockStyle.Fill}
            boxes.Add(tb)
            table.Controls.Add(tb, 1, i)
        Next
        Return boxes
    End Function
End Class
End Namespace
