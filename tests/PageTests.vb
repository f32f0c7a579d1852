Imports Example

''' <summary>
''' A menu object's life on a page, through the example host as it joins the plug-in.
''' </summary>
Public Class PageTests

    <Fact>
    Public Sub InsertTwiceGivesTwoObjectsOnTheFirstMenu()
        Dim page = NewPage()
        Dim first = page.Insert()
        Dim second = page.Insert()
        ' Inserted objects are named Menu1, Menu2 in order of insertion.
        Assert.Equal({"Menu1", "Menu2"}, page.Objects.Select(Function(o) o.Name))
        ' The second insert joins the first object's instance menu1 instead of starting a new one.
        Assert.Equal("menu1", Page.Menu(second).MenuInstance.Name)
        Assert.Equal("menu1", Page.Menu(first).MenuInstance.Name)
        Assert.Contains("<span>Element 1", Preview(Page.Menu(second)))
    End Sub

    <Fact>
    Public Sub TabJobsNewRenameDeleteAndResetKeepTheirFiles()
        Dim page = NewPage()
        Dim menu = Page.Menu(page.Insert())
        Dim manager = menu.InstanceManager
        Dim folder = Path.Combine(page.Kernel.ScnPath, "Menu")

        menu.PushUndo()
        manager.CreateInstance("topbar", menu)
        Assert.Equal("topbar", menu.MenuInstance.Name)
        ' CreateInstance moves the menu to the new instance and writes a .json named after it into
        ' Menu/.
        Assert.True(File.Exists(Path.Combine(folder, "topbar.json")))

        manager.RenameInstance("topbar", "main")
        Assert.Equal("main", menu.MenuInstance.Name)
        ' Renaming also moves the files: main.branch exists and topbar.json is gone.
        Assert.True(File.Exists(Path.Combine(folder, "main.branch")))
        Assert.False(File.Exists(Path.Combine(folder, "topbar.json")))

        menu.MenuConfiguration.PrimaryColor = "GlobalColor4"
        menu.HasChanged(True)
        manager.DeleteInstance("main")
        menu.HasChanged(True)
        ' After the delete and the following HasChanged, the object falls back to
        ' BidonInstanceName, and both the instance file and the object's preview are removed.
        Assert.Equal(manager.BidonInstanceName, menu.MenuInstance.Name)
        Assert.False(File.Exists(Path.Combine(folder, "main.json")))
        Assert.False(File.Exists(menu.PreviewPath))

        ' Undo brings the deleted menu back with its style.
        page.Kernel.Undo()
        Assert.Equal("main", menu.MenuInstance.Name)
        Assert.Equal("GlobalColor4", menu.MenuConfiguration.PrimaryColor)
        Assert.True(File.Exists(Path.Combine(folder, "main.json")))
        Assert.Contains("rgba(120, 30, 40", Preview(menu))

        Using tab As New TabSimpleMenu(menu, menu.m_objectwrp)
            tab.Reset(menu, menu.m_objectwrp)
            Dim combo = Find(Of ComboBox)(tab, "instanceCombo")
            Assert.Equal("main", combo.Text)
            ' The combo's items are instance view models; the names are sorted before comparing so
            ' the combo's own order does not matter, and menu1 from the insert is still listed.
            Assert.Equal({"", "main", "menu1"}, combo.Items.Cast(Of InstanceViewModel)().Select(Function(i) i.InstanceName).OrderBy(Function(n) n))
        End Using
    End Sub

    <Fact>
    Public Sub DialogChangesShowInThePreviewOfEveryObject()
        Dim page = NewPage()
        Dim menu = Page.Menu(page.Insert())
        Dim other = Page.Menu(page.Insert())

        Using form As New FormAdvancedMenuConfiguration(menu)
            form.Show()
            Find(Of TextBox)(form, "txtTitle").Text = "Home"
            Find(Of Button)(form, "saveBtn").PerformClick()
            ' saveBtn closes the form with Yes; the tab then takes GetMenuConfiguration and
            ' spreads it with HasChanged(True).
            Assert.Equal(DialogResult.Yes, form.DialogResult)
            ' What the tab does with a Yes.
            menu.MenuConfiguration = form.GetMenuConfiguration()
            menu.HasChanged(True)
        End Using
        Assert.Contains("<span>Home", Preview(other))

        Using form As New FormAdvancedMenuStyleConfigurration(menu)
            form.Show()
            Dim steps = page.Kernel.UndoCount
            Find(Of RadioButton)(form, "OrientationVertical").Checked = True
            ' Checking one orientation button adds exactly one undo step.
            Assert.Equal(steps + 1, page.Kernel.UndoCount)
            CType(form.Controls.Find("SpacingNumericUpDown", True)(0), NumericUpDown).Value = 7
            ' While the style dialog is open, a spacing change regenerates the edited object's
            ' preview only, and other objects get it once Button1 is clicked.
            Assert.Contains("margin-bottom: 7px;", Preview(menu))
            Assert.DoesNotContain("margin-bottom: 7px;", Preview(other))
            Find(Of Button)(form, "Button1").PerformClick()
        End Using
        Assert.Contains("margin-bottom: 7px;", Preview(other))
        ' The vertical layout puts the 7px spacing in margin-bottom and stacks the items with
        ' display: block; clear: both.
        Assert.Contains("display: block; clear: both;", Preview(other))
    End Sub

    <Fact>
    Public Sub ResizeCopyPasteDeleteAndUndo()
        Dim page = NewPage()
        Dim source = page.Insert()
        Dim x, y As Integer
        Dim w = 400, h = 60
        Page.Menu(source).SizeChange(x, y, w, h)
        Page.Menu(source).ReGenerate()
        ' At 400 x 60 the item width is (400 - 6) / 3 = 131.33, expected as 131px, and the item
        ' height is the full 60px.
        Assert.Contains(".Menu1 li{width: 131px; height: 60px;}", Preview(Page.Menu(source)))

        page.Copied = source
        Dim pasted = page.Paste()
        Assert.Equal("menu1", Page.Menu(pasted).MenuInstance.Name)
        ' A pasted object joins the source's instance with its own configuration, and its preview
        ' shows the copied 131 x 60 size.
        Assert.NotSame(Page.Menu(source).MenuConfiguration, Page.Menu(pasted).MenuConfiguration)
        Assert.Contains(".Menu2 li{width: 131px; height: 60px;}", Preview(Page.Menu(pasted)))

        ' A style change is undone; the recorded copy is no object of the page.
        Dim menu = Page.Menu(pasted)
        menu.PushUndo()
        menu.MenuConfiguration.PrimaryColor = "GlobalColor5"
        menu.HasChanged(True)
        Assert.Equal("GlobalColor5", Page.Menu(source).MenuConfiguration.PrimaryColor)
        page.Kernel.Undo()
        ' The undo restores GlobalColor2 on both objects, though HasChanged(True) had spread
        ' GlobalColor5 to the source.
        Assert.Equal("GlobalColor2", menu.MenuConfiguration.PrimaryColor)
        Assert.Equal("GlobalColor2", Page.Menu(source).MenuConfiguration.PrimaryColor)

        page.Delete(source)
        Assert.Equal(1, page.Objects.Count)
        ' Deleting an object removes its preview, and later updates with HasChanged(True) no
        ' longer reach its configuration.
        Assert.False(File.Exists(Page.Menu(source).PreviewPath))
        menu.MenuConfiguration.PrimaryColor = "GlobalColor4"
        menu.HasChanged(True)
        Assert.Equal("GlobalColor2", Page.Menu(source).MenuConfiguration.PrimaryColor)
    End Sub

    <Fact>
    Public Sub SavedPageOpensAgainWithItsMenus()
        Dim page = NewPage()
        Dim first = page.Insert()
        ' Padding is set on the page object itself, not on the menu configuration, and it still
        ' comes back after reopening.
        first.PaddingLeft = 5
        Page.Menu(first).InstanceManager.CreateInstance("side", Page.Menu(first))
        Page.Menu(first).MenuConfiguration.Elements(1).Branch.LinkTo = "news.html"
        Page.Menu(first).HasChanged(True)
        Dim second = page.Insert()
        ' A third object on the same menu as the second, saved last with its own size.
        Dim third = page.Insert()
        Dim x, y As Integer
        Dim w = 400, h = 50
        third.Width = w
        third.Height = h
        Page.Menu(third).SizeChange(x, y, w, h)
        ' Save is called only once, after all three objects have changed, so one save has to keep
        ' every instance, link, padding and size.
        page.Save()

        Dim again = NewPage(page.Kernel.ScnPath)
        Assert.Equal({"Menu1", "Menu2", "Menu3"}, again.Objects.Select(Function(o) o.Name))
        Assert.Equal(5, again.Objects(0).PaddingLeft)
        Assert.Equal("side", Page.Menu(again.Objects(0)).MenuInstance.Name)
        Assert.Equal(Page.Menu(second).MenuInstance.Name, Page.Menu(again.Objects(1)).MenuInstance.Name)
        Assert.Equal("news.html", Page.Menu(again.Objects(0)).MenuConfiguration.Elements(1).Branch.LinkTo)
        Assert.Equal(Page.Menu(second).MenuInstance.Name, Page.Menu(again.Objects(2)).MenuInstance.Name)
        ' Menu2 keeps the default 715 x 40 and Menu3 its own 400 x 50, though both objects are on
        ' the same instance.
        Assert.Contains(".Menu2.level0{width: 715px; height: 40px;}", Preview(Page.Menu(again.Objects(1))))
        Assert.Contains(".Menu3.level0{width: 400px; height: 50px;}", Preview(Page.Menu(again.Objects(2))))

        ' A menu file left empty opens as the default menu.
        File.WriteAllText(Path.Combine(page.Kernel.ScnPath, "Menu", "side.json"), "")
        ' Only the first reopened object is on side, so emptying side.json affects it alone, and
        ' its preview shows the default item text.
        Assert.Contains("<span>Element 1", Preview(Page.Menu(NewPage(page.Kernel.ScnPath).Objects(0))))
    End Sub

    <Fact>
    Public Sub ExportedScriptDefinesTheTemplateItsBuilderReads()
        Dim page = NewPage()
        Dim objwrp = page.Insert()
        ' A top padding of 4 is written in top, right, bottom, left order as 4px 0px 0px 0px.
        objwrp.PaddingTop = 4
        ' The space in the link is percent-encoded inside data-branch, while the ampersand and
        ' angle brackets in the name and the apostrophe in the title are HTML-escaped.
        Page.Menu(objwrp).MenuConfiguration.Elements(0).Branch.LinkTo = "a b.html"
        Page.Menu(objwrp).MenuConfiguration.Elements(1).Name = "Q&A <new>"
        Page.Menu(objwrp).MenuConfiguration.Elements(1).Branch.Title = "It's"
        Page.Menu(objwrp).HasChanged()
        Dim html = File.ReadAllText(page.Export())

        Assert.True(File.Exists(Path.Combine(page.Kernel.ScnPath, Page.ScriptFileName)))
        Assert.Contains("#Menu1{position: absolute; left: 20px; top: 20px; width: 715px; height: 40px;padding: 4px 0px 0px 0px;}", html)
        Assert.Contains("<div id='Menu1'></div>", html)
        Dim template = html.IndexOf("LMSimpleMenuConfigTemplate['menu1'] = {html: ""<ul data-list-level='0'")
        Dim builder = html.IndexOf("LMSimpleMenuBuilder('Menu1', LMSimpleMenuConfigTemplate['menu1'].html, LMSimpleMenuConfigTemplate['menu1'].css);")
        ' InRange from 0 to the builder's index fails if the template is missing (index -1) or if
        ' it comes after the builder call that reads it.
        Assert.InRange(template, 0, builder)
        ' The template CSS keeps the @ObjectName@ placeholder; the builder call gets the object
        ' name Menu1 beside the instance key menu1.
        Assert.Contains("css: "".@ObjectName@{list-style: none;", html)
        Assert.Contains("data-branch='url=a%20b.html&target=&delay=0'", html)
        Assert.Contains("title='It&#39;s' data-branch=''><span>Q&amp;A &lt;new&gt;<i ", html)
        Assert.Contains("LMSimpleMenuCool('Menu1', {orientation: 'horizontal', animation: 'fade', autodocked: false});", html)
    End Sub

End Class
