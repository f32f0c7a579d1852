''' <summary>
''' The CSS that a menu's preview is drawn from, as the host's ReGenerate writes it.
''' </summary>
Public Class MenuCssTests

    ''' <summary>
    ''' The default menu is checked first in its horizontal form, then in its vertical form after a
    ''' change, so both layouts and the item-size arithmetic are pinned against the same generated
    ''' file.
    ''' </summary>
    <Fact>
    Public Sub OrientationLaysOutTheTopLevelAndSizesItsItems()
        Dim kernel = NewKernel()
        Dim menu = NewMenu(kernel, "Menu1")
        Dim css = Preview(menu)
        ' 715 wide, three items 3px apart: (715 - 6) / 3.
        Assert.Contains(".Menu1 li.level0{float: left;}", css)
        ' The sum in the comment above is 709 / 3 = 236.33, so the check expects a whole number of
        ' pixels, 236, with each item taking the full 40px menu height.
        Assert.Contains(".Menu1 li{width: 236px; height: 40px;}", css)
        Assert.Contains(".Menu1:not(.level0){display: none; position: absolute;", css)
        ' The 3px gap in the width sum shows up as a right margin while the menu is horizontal.
        Assert.Contains("margin-right: 3px;", css)

        ' Changes to MenuConfiguration are followed by HasChanged before the preview is read
        ' again, so the file checked below is the one written after the change.
        menu.MenuConfiguration.Type = "vertical"
        menu.MenuConfiguration.Height = 126
        menu.HasChanged()
        css = Preview(menu)
        ' 126 high: (126 - 6) / 3.
        Assert.Contains(".Menu1 li.level0{display: block; clear: both;}", css)
        ' In the vertical layout the same sum runs on the height, 120 / 3 = 40, and each item
        ' takes the full 715px width.
        Assert.Contains(".Menu1 li{width: 715px; height: 40px;}", css)
        Assert.Contains(".Menu1 li.level0{font-family", css)
        ' No horizontal float rule may remain, so the preview is rewritten as a whole rather than
        ' added to.
        Assert.DoesNotContain("float: left", css)
    End Sub

    <Fact>
    Public Sub StyleFieldsReachTheirLevel()
        Dim kernel = NewKernel()
        Dim menu = NewMenu(kernel, "Menu1")
        Dim config = menu.MenuConfiguration
        config.PrimaryBorderType = "bottom"
        config.PrimaryBorderThickness = "4"
        config.SecondaryBorderRadiusStyle = "none"
        config.PrimaryRoundedCorners = "9"
        config.PrimaryColor = "GlobalColor4"
        config.PrimaryGradientType = "none"
        config.PrimaryHoverColor = "GlobalColor3"
        config.PrimaryBorderColor = "GlobalColor5"
        config.PrimaryTextFont = New CLogFont("Verdana", -18, 700) With {.col = Drawing.Color.Red}
        config.SecondaryHoverTextFont = New CLogFont("Georgia", -12, 400)
        config.SecondaryHoverGradientType = "none"
        config.PrimaryTextPosition = TextPosition.POS_TOP_RIGHT
        config.SecondaryShowCaret = True
        menu.HasChanged()
        Dim css = Preview(menu)

        ' Border type bottom puts the thickness of 4 on the bottom side only, and the other three
        ' sides get 0px.
        Assert.Contains(".Menu1 li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 4px; border-left-width: 0px;}", css)
        ' The corner value of 9 is applied to all four corners at the top level, while the
        ' secondary radius style none gives 0px corners on deeper levels, as the next check shows.
        Assert.Contains(".Menu1 li.level0{border-top-right-radius: 9px; border-bottom-right-radius: 9px; border-bottom-left-radius: 9px; border-top-left-radius: 9px;}", css)
        Assert.Contains(".Menu1 li:not(.level0){border-top-right-radius: 0px;", css)
        ' The font height of -18 becomes an 18px size, the red font colour becomes rgba(255, 0, 0,
        ' 1), and the palette colours for the border and background are written as rgba with a
        ' three-decimal alpha.
        Assert.Contains(".Menu1 li.level0{font-family: 'Verdana'; font-size: 18px; font-weight: 700; font-style: normal; color: rgba(255, 0, 0, 1);border-style: solid; border-color: rgba(40, 40, 40, 1.000);background-color: rgba(120, 30, 40, 1.000);", css)
        ' PrimaryHoverTextFont is not set in this test, so this check pins whatever hover font the
        ' default configuration holds.
        Assert.Contains(".Menu1 li.level0:hover{font-family: 'Arial'; font-size: 16px; font-weight: 400; font-style: normal; color: rgba(255, 255, 255, 1);", css)
        Assert.Contains("linear-gradient(to bottom, rgba(230, 236, 242, 1.000) 0%, rgba(31, 58, 95, 1.000) 100%)", css)
        Assert.Contains(".Menu1 li:not(.level0):hover{font-family: 'Georgia'; font-size: 12px;", css)
        ' A hover colour with no gradient takes the place of the normal gradient.
        Assert.Matches("\.Menu1 li:not\(\.level0\):hover\{[^}]*background-color: rgba\(60, 110, 160, 1\.000\);[^}]*background-image: none;\}", css)
        ' The top-level hover sets a colour but leaves its gradient type alone, so it must not get
        ' the background-image: none that the secondary hover gets.
        Assert.DoesNotMatch("\.Menu1 li\.level0:hover\{[^}]*background-image: none;", css)
        ' POS_TOP_RIGHT becomes right-aligned text, flex-end on the main axis and flex-start on
        ' the cross axis.
        Assert.Contains(".Menu1 li.level0 a{text-align: right; justify-content: flex-end; align-items: flex-start;}", css)
        ' Only the secondary caret is turned on, so the caret icon is hidden at the top level and
        ' left visible below it.
        Assert.Contains(".Menu1 li.level0 i.fa{display: none;}", css)
        Assert.DoesNotContain(".Menu1 li:not(.level0) i.fa{display: none;}", css)
    End Sub

    <Fact>
    Public Sub NewMenuTextReadsOnItsBackground()
        Dim kernel = NewKernel()
        Dim config = MenuConfigurationFactory.CreateDefaultConfiguration(kernel)
        ' GlobalColor2 is dark: white text.
        Assert.Equal(Drawing.Color.FromArgb(255, 255, 255, 255), config.PrimaryTextFont.col)
        config.PrimaryColor = "GlobalColor3"
        ' Setting PrimaryColor alone does not recolour the text here;
        ' EnsureFontColorIsCompatibleWithBackground is called, and on GlobalColor3 it is expected
        ' to pick black.
        Call New MenuCSSBuilder(kernel).EnsureFontColorIsCompatibleWithBackground(config)
        Assert.Equal(Drawing.Color.FromArgb(255, 0, 0, 0), config.PrimaryTextFont.col)
    End Sub

End Class
