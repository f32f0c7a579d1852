''' <summary>
''' How menu objects share, load and reset the configuration of their menu instance.
''' </summary>
Public Class MenuInstanceManagerTests

    <Fact>
    Public Sub LoadedElementGivesItsOwnCopyWithLinksAndUpdatedIDs()
        Dim kernel = NewKernel()
        Dim first = NewMenu(kernel, "Menu1")
        ' The first menu on a fresh scene gets the instance menu1 with three top-level elements,
        ' and its .branch file in Menu/ already exists when NewMenu returns.
        Assert.Equal("menu1", first.MenuInstance.Name)
        Assert.Equal(3, first.MenuConfiguration.Elements.Count)
        Assert.True(File.Exists(Path.Combine(kernel.ScnPath, "Menu", "menu1.branch")))

        first.MenuConfiguration.Elements(1).Children(0).Branch.LinkTo = "page2.html"
        first.MenuConfiguration.Elements(2).ID = "Old_Bar_MenuItem3"
        first.HasChanged()
        ' SavedElement is called after HasChanged so the changed link and ID are written to Menu/
        ' before the kernel is made again on the same folder.
        first.InstanceManager.SavedElement(first)

        ' The page is opened again: the menu comes back from Menu/ with its links.
        kernel = NewKernel(kernel.ScnPath)
        Dim again = NewMenu(kernel, "Menu1")
        ' Menu2 on the reopened scene joins menu1 as well, so both objects load from the same
        ' files.
        Dim other = NewMenu(kernel, "Menu2")
        Assert.Equal("menu1", again.MenuInstance.Name)
        Assert.Equal("page2.html", again.MenuConfiguration.Elements(1).Children(0).Branch.LinkTo)
        Assert.Equal("page2.html", other.MenuConfiguration.Elements(1).Children(0).Branch.LinkTo)
        ' Elements without a link come back with an empty string, not Nothing.
        Assert.Equal("", again.MenuConfiguration.Elements(0).Branch.LinkTo)
        ' The stored ID Old_Bar_MenuItem3 comes back with its prefix replaced by the @ObjectName@
        ' placeholder.
        Assert.Equal("@ObjectName@_MenuItem3", again.MenuConfiguration.Elements(2).ID)
        ' The two objects share an instance but each gets its own configuration and its own branch
        ' objects, so an edit to one does not show up in the other until it is spread.
        Assert.NotSame(again.MenuConfiguration, other.MenuConfiguration)
        Assert.NotSame(again.MenuConfiguration.Elements(1).Children(0).Branch, other.MenuConfiguration.Elements(1).Children(0).Branch)
    End Sub

    <Fact>
    Public Sub ChangedElementSharesTheStyleAndKeepsEachSizeUnlessAsked()
        Dim kernel = NewKernel()
        Dim first = NewMenu(kernel, "Menu1")
        Dim second = NewMenu(kernel, "Menu2")
        Dim x, y As Integer
        Dim w = 300, h = 50
        ' Second is resized to 300 x 50 so the next checks can tell a shared style apart from a
        ' per-object size.
        second.SizeChange(x, y, w, h)

        first.MenuConfiguration.PrimaryColor = "GlobalColor4"
        ' HasChanged(True) copies the style to second but leaves its own width of 300, and
        ' second's preview is written again with GlobalColor4's rgba values.
        first.HasChanged(True)
        Assert.Equal("GlobalColor4", second.MenuConfiguration.PrimaryColor)
        Assert.Equal(300, second.MenuConfiguration.Width)
        Assert.Contains("rgba(120, 30, 40", Preview(second))

        ' Without updateAllInstances the others stay as they are.
        first.MenuConfiguration.PrimaryColor = "GlobalColor5"
        first.HasChanged(False)
        Assert.Equal("GlobalColor4", second.MenuConfiguration.PrimaryColor)

        first.MenuConfiguration.KeepSameSizeInAllInstances = True
        first.HasChanged(True)
        ' With KeepSameSizeInAllInstances on, the update brings second back to first's width of
        ' 715.
        Assert.Equal(715, second.MenuConfiguration.Width)
        w = 500
        ' From then on, resizing second also resizes first, both its width and its height.
        second.SizeChange(x, y, w, h)
        Assert.Equal(500, first.MenuConfiguration.Width)
        Assert.Equal(50, first.MenuConfiguration.Height)
    End Sub

    <Fact>
    Public Sub ResetInstanceRestoresTheDefaultStyleAndKeepsTheItems()
        Dim kernel = NewKernel()
        Dim first = NewMenu(kernel, "Menu1")
        Dim second = NewMenu(kernel, "Menu2")
        first.MenuConfiguration.Type = "vertical"
        first.MenuConfiguration.PrimaryColor = "GlobalColor4"
        first.MenuConfiguration.Elements(0).Name = "Home"
        first.HasChanged(True)
        Dim x, y As Integer
        Dim w = 220, h = 200
        ' Second gets its own size of 220 x 200 before the reset, so the checks below can show
        ' that sizes survive it.
        second.SizeChange(x, y, w, h)

        ' The reset is keyed by instance name and reaches both objects, not only the one whose
        ' manager is used.
        first.InstanceManager.ResetInstance("menu1")
        For Each menu In {first, second}
            Assert.Equal("horizontal", menu.MenuConfiguration.Type)
            Assert.Equal("GlobalColor2", menu.MenuConfiguration.PrimaryColor)
            Assert.Equal("Home", menu.MenuConfiguration.Elements(0).Name)
            Assert.Contains("float: left", Preview(menu))
        Next
        ' The container rule .MenuN.level0 carries each object's own size after the reset: 715 x
        ' 40 for the first, 220 x 200 for the second.
        Assert.Contains(".Menu1.level0{width: 715px; height: 40px;}", Preview(first))
        Assert.Contains(".Menu2.level0{width: 220px; height: 200px;}", Preview(second))
    End Sub

End Class
