Imports Newtonsoft.Json

''' <summary>
''' The preset style library and the dialog that applies a preset to a menu.
''' </summary>
Public Class PresetStyleTests

    <Fact>
    Public Sub ApplyKeepsAPresetAndCancelBringsBackTheStyleBefore()
        ' ApplyAndCancel runs inside WithStyleLibrary, as the library read in
        ' StyleFilesNameOnlyStyleFields does, so the dialog's combo is filled from that same style
        ' library.
        WithStyleLibrary(AddressOf ApplyAndCancel)
    End Sub

    Private Sub ApplyAndCancel()
        Dim page = NewPage()
        Dim menu = Page.Menu(page.Insert())
        Dim other = Page.Menu(page.Insert())
        menu.MenuConfiguration.Elements(0).Children(0).Branch.LinkTo = "about.html"

        Using form As New FormSelectPresetStyles(menu, page.Kernel)
            form.Show()
            Dim combo = Find(Of ComboBox)(form, "presetStylesCombo")
            ' The 11 entries match the preset list that StyleFilesNameOnlyStyleFields checks
            ' against the library's file names.
            Assert.Equal(11, combo.Items.Count)
            combo.SelectedItem = combo.Items.Cast(Of MenuStyle)().Single(Function(s) s.Name = "Nival")
            ' Choosing an item in the combo already changes the menu's configuration, before Apply
            ' is clicked, so the preview is live.
            Assert.Equal("GlobalColor3", menu.MenuConfiguration.PrimaryColor)
            Assert.Contains("font-family: 'Verdana'; font-size: 13px;", Preview(menu))
            Assert.Contains("data-branch='url=about.html", Preview(menu))
            Find(Of Button)(form, "ApplySyleButton").PerformClick()
        End Using
        Assert.Equal("GlobalColor3", menu.MenuConfiguration.PrimaryColor)
        ' The style dialog's close hands it to every object of the menu.
        menu.HasChanged(True)
        Assert.Equal("GlobalColor3", other.MenuConfiguration.PrimaryColor)

        Using form As New FormSelectPresetStyles(menu, page.Kernel)
            form.Show()
            Dim combo = Find(Of ComboBox)(form, "presetStylesCombo")
            ' On reopening, the dialog preselects the style applied last time, "Nival".
            Assert.Equal("Nival", CType(combo.SelectedItem, MenuStyle).Name)
            combo.SelectedItem = combo.Items.Cast(Of MenuStyle)().Single(Function(s) s.Name = "Square")
            Assert.Equal("GlobalColor5", menu.MenuConfiguration.PrimaryColor)
            Find(Of Button)(form, "CancelButton").PerformClick()
        End Using
        ' Cancel restores the style that was in place when this dialog opened ("Nival",
        ' GlobalColor3), not the one it was previewing (GlobalColor5).
        Assert.Equal("GlobalColor3", menu.MenuConfiguration.PrimaryColor)
        Assert.Equal("GlobalColor3", other.MenuConfiguration.PrimaryColor)
        Assert.Equal("about.html", menu.MenuConfiguration.Elements(0).Children(0).Branch.LinkTo)
        Assert.Equal("about.html", other.MenuConfiguration.Elements(0).Children(0).Branch.LinkTo)

        ' A style file may leave a value unset, which clears it.
        Call New PresetStyleApplier().ApplyStyle(menu, New MenuStyle("Unset", "{""PrimaryHoverTextFont"": null}"))
        ' A null in the JSON clears the property instead of keeping the previous font.
        Assert.Null(menu.MenuConfiguration.PrimaryHoverTextFont)
    End Sub

    <Fact>
    Public Sub StyleFilesNameOnlyStyleFields()
        Dim styles As List(Of MenuStyle) = Nothing
        WithStyleLibrary(Sub() styles = New MenuLibraryStyleManager().GetMenuStyles())
        ' Both name lists are sorted so only the set of names is compared, not the order of the
        ' files.
        Assert.Equal(MenuRessourceManager.GetPresetStyles().Cast(Of SelectType)().Select(Function(s) s.Text).OrderBy(Function(n) n),
                     styles.Select(Function(s) s.Name).OrderBy(Function(n) n))
        Dim config As New MenuConfiguration
        Dim notStyle = {"Elements", "Width", "Height", "KeepSameSizeInAllInstances", "HasLoadedAPropertyBag"}
        For Each style In styles
            ' Each key must exist on MenuConfiguration and must not be a structure or size field,
            ' so applying a style can never resize the menu or replace its elements; the message
            ' names the style and key that fail.
            Assert.All(style.Properties.Keys, Sub(key) Assert.True(config.ExistItem(key) AndAlso Not notStyle.Contains(key), style.Name & ": " & key))
            ' Every style's primary text font colour must be fully opaque (alpha 255).
            Assert.Equal(JsonConvert.DeserializeObject(Of MenuConfiguration)(style.JsonContent).PrimaryTextFont.col.A, 255)
        Next
        ' No two style files may have identical JSON content.
        Assert.Equal(styles.Count, styles.Select(Function(s) s.JsonContent).Distinct().Count())
    End Sub

End Class
