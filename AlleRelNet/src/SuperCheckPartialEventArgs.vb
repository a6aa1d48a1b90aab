Imports System.ComponentModel
Imports System.Collections.Concurrent

Namespace AlleRel.Net
''' <summary>
''' Information about the text within the text boxes in main entry dialog.
''' </summary>
Public Class SuperCheckPartialEventArgs

  Public ReadOnly Property Calltext As String
  Public ReadOnly Property Exch1Text As String
  Public ReadOnly Property GridSqText As String
  Public ReadOnly Property SectText As String
  Public ReadOnly Property MiscText As String
  Public ReadOnly Property NameText As String
  Public ReadOnly Property TextBoxName As String
  Public ReadOnly Property CurrentCallSignForeColor As Color

  ''' <summary>
  ''' Only makes sense to have argument, if at least one text exists of the form properties
  ''' </summary>
  ''' <returns></returns>
  Public ReadOnly Property HasAnyData As Boolean
    Get
      ' Only the six texts count. TextBoxName and the colour are ignored, and an empty string
      ' counts as no data.
      Return Not String.IsNullOrEmpty(_callText) OrElse
             Not String.IsNullOrEmpty(_exch1Text) OrElse
             Not String.IsNullOrEmpty(_gridSqText) OrElse
             Not String.IsNullOrEmpty(_sectText) OrElse
             Not String.IsNullOrEmpty(_miscText) OrElse
             Not String.IsNullOrEmpty(_nameText)
    End Get
  End Property

  ''' <summary>
  ''' Private, so callers must supply all eight values.
  ''' </summary>
  Private Sub New()
    'Prevent this variation of the constructor from being allowed to call.
  End Sub

  Public Sub New(ByVal Calltext As String, ByVal Exch1Text As String, ByVal GridSqText As String,
                 ByVal SectText As String, ByVal MiscText As String, ByVal NameText As String,
                 ByVal TextBoxName As String,
                 ByVal CurrentCallSignForeColor As Color)
    ' These are the auto-property backing fields. VB names them with a leading underscore and
    ' ignores case.
    _callText = Calltext
    _exch1Text = Exch1Text
    _gridSqText = GridSqText
    _sectText = SectText
    _miscText = MiscText
    _nameText = NameText
    _textBoxName = TextBoxName
    _currentCallSignForeColor = CurrentCallSignForeColor
  End Sub
End Class
End Namespace
