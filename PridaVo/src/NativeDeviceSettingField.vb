''' <summary>
''' One value of a native device's settings dialog: a number with its range, default and step, or an
''' on/off switch held in Value as 1/0. The dialog writes the edited value back into Value on OK.
''' </summary>
Friend Class NativeDeviceSettingField
    Public ReadOnly Property Key As String
    Public ReadOnly Property Label As String
    Public ReadOnly Property Minimum As Integer
    Public ReadOnly Property Maximum As Integer
    Public ReadOnly Property DefaultValue As Integer
    Public ReadOnly Property StepSize As Integer = 1
    Public ReadOnly Property IsBoolean As Boolean = False
    Public Property Value As Integer

    Public Sub New(key As String, label As String, min As Integer, max As Integer, value As Integer, defaultValue As Integer, stepSize As Integer)
        Me.Key = key
        Me.Label = label
        Minimum = min
        Maximum = max
        Me.Value = value
        Me.DefaultValue = defaultValue
        Me.StepSize = stepSize
    End Sub

    Public Sub New(key As String, label As String, value As Boolean, defaultValue As Boolean)
        Me.New(key, label, 0, 1, If(value, 1, 0), If(defaultValue, 1, 0), 1)
        IsBoolean = True
    End Sub
End Class
