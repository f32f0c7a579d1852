' Writes style settings onto a menu's configuration one property key at a time. ApplyStyle copies
' the properties of a loaded MenuStyle, and ApplyDefault copies those of the default
' configuration. Both skip the "Elements" key so that the menu's existing items are kept.
Imports LMSimpleMenu.Model
Public Class PresetStyleApplier

    Public Sub New()
    End Sub

    Public Sub ApplyStyle(ByRef simplemenu As OBJSimpleMenu, menuStyle As MenuStyle)

        ' The "Elements" key is skipped so that applying a style changes only appearance settings
        ' and leaves the menu's items in place.
        For Each styleProp In menuStyle.Properties
            If styleProp.Key = "Elements" Then Continue For

            simplemenu.MenuConfiguration.Item(styleProp.Key) = styleProp.Value
        Next
    End Sub


    Public Sub ApplyDefault(ByRef simplemenu As OBJSimpleMenu)
        Dim kernel = simplemenu.GetKernel
        Dim oConfig As MenuConfiguration = MenuConfigurationFactory.CreateDefaultConfiguration(kernel)
        ' Serializing the default configuration and reading it back as a dictionary gives a
        ' name-to-value map of its serialized properties. Json.NET returns integers as Long and
        ' nested objects as JObject.
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(oConfig)
        Dim dict = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(json)

        For Each styleProp In dict
            If styleProp.Key = "Elements" Then Continue For

            simplemenu.MenuConfiguration.Item(styleProp.Key) = styleProp.Value
        Next
    End Sub

End Class
