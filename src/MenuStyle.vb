' Holds a named style both as its raw JSON text and as the key/value pairs parsed from it, which
' MenuConfiguration.IsIdenticalToStyle checks against a configuration.
Imports Newtonsoft.Json

Public Class MenuStyle
    Private _name As String

    Public Property Name As String
        Get
            Return _name
        End Get
        Private Set(value As String)
            _name = value
        End Set
    End Property

    Public ReadOnly Properties As Dictionary(Of String, Object)
    Public ReadOnly JsonContent As String

    Public Sub New(name As String, Optional styleContent As String = "")
        Me._name = name
        Me.Properties = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(styleContent)
        Me.JsonContent = styleContent
    End Sub
End Class
