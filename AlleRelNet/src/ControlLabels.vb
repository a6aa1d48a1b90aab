' A Windows Forms form whose designer-side part builds its controls in the constructor and
' releases the designer's component container on disposal. It also holds a case-insensitive table
' of message codes to English message text. Field initializers run before InitializeComponent, so
' the assembly type list and the message table exist before any control is created.
Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ControlLabels
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block ensures the base form is still disposed even if releasing the
        ' component container throws.
        Try
            ' Contained components are released only on an explicit Dispose, not when called from
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private GridDirty As Boolean
    Friend WithEvents Label13 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents cmdApplyFilter As Button
    Friend WithEvents cmdDeleteFilter As Button
    Friend WithEvents ColumnHeader6 As ColumnHeader

    ''' <summary>
    ''' Resolved once per form instance, and its full type list is loaded eagerly when the form is
    ''' constructed.
    ''' </summary>
    Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()

    ' Holds the types:
    Dim types As Type() = myAssembly.GetTypes()
    Friend WithEvents AppStyler As ApplicationStyles
    Friend WithEvents stn As StationClass
    ''' <summary>
    ''' Declared without an As clause, so the field is typed Object. OrdinalIgnoreCase makes
    ''' "proccompl" and "PROCCOMPL" find the same entry. A duplicate key in this initializer would
    ''' throw when the form is constructed.
    ''' </summary>
    Public dict = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"PROCCOMPL", "Record update complete."},
        {"COMPLHDR", "Operation complete"},
        {"ERRADDREC", "Error adding record to database - "},
        {"TYPNOTHAND", "Type Not handled - "},
        {"OPNXL", "Open Excel File"},
        {"OPNEXP", "Open Export File"},
        {"INVLANG", "Invalid language. You cannot import translations using English"},
        {"FILENOTFOUND", "File not found."},
        {"FTYPINVALID", "Filetype not valid - "},
        {"CONTROLMISSING", "Control not present on form"},
        {"NOTRANSLATION", "No translation present"},
        {"TOTALISSUES", "Total issues: "},
        {"NOENGTRAN", "No English translations available for selected form "},
        {"TRANSLATING", "Translating: "},
        {"NOITEMSEL", "No items selected"},
        {"NOTRAN", "No translations available for form: "},
        {"DELTRANP1", "This will delete any "},
        {"DELTRANP2", " translations currently in the database for form "},
        {"DELTRANP3", ". Are you sure?"},
        {"WARNING", "Warning"},
        {"NOEDITENG", "Editing of English translations is not permitted."},
        {"BLANKSNOIMPORT", "There were blank cells on rows with non-blank English text elements. These rows were not imported."},
        {"MTRUSURE", "This will delete ALL translations and English placeholders. Are you sure?"}
        }
End Class
End Namespace
