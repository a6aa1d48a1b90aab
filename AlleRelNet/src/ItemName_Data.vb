' Pairs a display name with an integer ID for list controls; ToString returns the name, so a Combo
' or Listbox shows it while ItemData carries the ID.
Namespace AlleRel.Net
Public Class ItemName_Data
    'A structure, really.

    Sub New()

        ' The parameterless constructor starts with an empty name and ID 0.
        sName = ""
        iID = 0

    End Sub

    Sub New(ByVal Name As String, ByVal ID As Integer)

        sName = Name
        iID = ID

    End Sub


    Dim sName As String
    Dim iID As Integer

    Property Name() As String
        Get
            Name = sName
        End Get
        Set(ByVal value As String)
            sName = value
        End Set
    End Property


    Property ItemData() As Integer
        Get
            ItemData = iID
        End Get
        Set(ByVal value As Integer)
            iID = value
        End Set
    End Property

    Public Overrides Function ToString() As String

        'This shows up in any Combo or Listbox.

        ToString = sName

    End Function

End Class
End Namespace
