''' <summary>
''' Every screen opens on a menu with the layout, captions and strings its resources give.
''' </summary>
Public Class ScreenTests

    <Fact>
    Public Sub EachScreenOpensWithItsResources()
        Dim kernel = NewKernel()
        Dim menu = NewMenu(kernel, "Menu1")

        Using tab As New TabSimpleMenu(menu, menu.m_objectwrp)
            ' Reset reloads the tab from the same menu and wrapper before its captions and state
            ' are checked.
            tab.Reset(menu, menu.m_objectwrp)
            Assert.Equal("Configure style...", Find(Of Button)(tab, "ConfigureStyleButton").Text)
            ' The instance combo shows "menu1" for a menu created as "Menu1".
            Assert.Equal("menu1", Find(Of ComboBox)(tab, "instanceCombo").Text)
            Assert.True(Find(Of Button)(tab, "DeleteButton").Enabled)
        End Using

        ' In the jQuery Mobile version, the name panel comes above the buttons.
        kernel.JQueryMobileVersion = True
        Using tab As New TabSimpleMenu(menu, menu.m_objectwrp)
            ' For example, with a 300-pixel tab and a 50-pixel name panel, the Configure style
            ' button's bottom must fall between 0 and 250.
            Assert.InRange(Find(Of Button)(tab, "ConfigureStyleButton").Bottom, 0, tab.Height - Find(Of Panel)(tab, "PanelName").Height)
        End Using

        Using form As New FormAdvancedMenuConfiguration(menu)
            form.Show()
            ' Only the first level control in the flow panel is checked; its add button must have
            ' an image loaded from the resources.
            Dim level = Find(Of FlowLayoutPanel)(form, "MenuConfigFlowLayoutPanel").Controls.OfType(Of MenuLevelConfigurationUserControl)().First()
            Assert.NotNull(Find(Of Button)(level, "LevelAddBtn").Image)
            Assert.Equal("Element 1", Find(Of TextBox)(form, "txtTitle").Text)
            Assert.Equal(New Drawing.Size(100, 24), Find(Of Button)(form, "editBtn").Size)
        End Using

        Using form As New FormAdvancedMenuStyleConfigurration(menu)
            form.Show()
            Assert.Equal("Preset styles...", Find(Of Button)(form, "presetStylesButton").Text)
            ' The search is scoped to the radio button's parent container, so the orientation
            ' caption is read from that group.
            Dim styles = form.Controls.Find("OrientationHorizontal", True).Single().Parent
            Assert.Equal("Horizontal", Find(Of RadioButton)(styles, "OrientationHorizontal").Text)
            Assert.Equal("Fade", Find(Of ComboBox)(form, "AnimationTypeComboBox").Text)
            Dim items = form.Controls.Find("BorderStyleCombo", True)
            ' Find with searchAllChildren set to True returns every match, and the form holds two
            ' BorderStyleCombo controls; only the first one's text is checked.
            Assert.Equal(2, items.Length)
            Assert.Equal("All sides", items(0).Text)
            ' Here and below, the first match is taken, so duplicate control names elsewhere on
            ' the form do not fail the test.
            Assert.Equal("All items", form.Controls.Find("BorderRadiusStyleComboBox", True)(0).Text)
            Assert.Equal("Vertical", form.Controls.Find("GradientComboBox", True)(0).Text)
            Assert.Equal("Show caret", form.Controls.Find("ShowCaretCheckBox", True)(0).Text)
        End Using

        Using form As New FormSelectPresetStyles(menu, kernel)
            form.Show()
            Assert.Equal("Apply", Find(Of Button)(form, "ApplySyleButton").Text)
            ' The dialog's own title comes from the resources too, as well as the Apply button's
            ' caption.
            Assert.Equal("Preset styles", form.Text)
        End Using
    End Sub

End Class
