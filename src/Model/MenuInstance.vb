' Holds only a menu instance's name, set at construction or later.
Namespace Model
Public Class MenuInstance
    Public Name As String

    Public Sub New()
    End Sub

    Public Sub New(name As String)
        Me.Name = name
    End Sub
End Class
End Namespace
