Option Explicit On


Namespace AlleRel.Net
Partial Public Class DigitalSetupWindow
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    ''' <summary>
    ''' VB array bounds are inclusive, so indices run 0 to 26 and the second index is 0 or 1.
    ''' </summary>
    Private macrostr(26, 1) As String               'We allow for 26 buttons (2 rows) # out of range exception if more than 2 rows
    Private macrocapstr(26) As String               'We allow for 26 buttons (2 rows) # out of range exception if more than 2 rows
    Private Macro(26) As Windows.Forms.Button      'Array to hold buttons for our macros

    Private colRemovedTabs As New Collection

    Private LOADING As Boolean = False
    Private Firstpass As Boolean = False
    Private SettingsHaveChanged As Boolean = False
    Private DI1IsOpen As Boolean = False
    Private DI2Isopen As Boolean = False

    ''' <summary>
    ''' Keys differing only in letter case map to the same entry.
    ''' </summary>
    Public dict As Object = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally lets the base form release its resources even if disposing the components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
