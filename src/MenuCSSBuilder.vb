' Turns a menu's configuration into CSS text for a nested-list menu, and picks text colours that
' contrast with the menu's background colours. BuildCssTemplate assembles the style rules in a
' fixed order. It starts with base list rules, then calls GetLevelCSSString once for the top level
' and once for every deeper level, which draws on GetFontCSSString and GetTextPositionCSSString.
' It ends with the border widths and corner radii. GetSizeCssString is called on its own and
' splits Width or Height among the top-level items. Every selector keeps the literal token
' @ObjectName@, which nothing here replaces, and the constructor's kernel serves both the palette
' lookup and the ColorHelper.
Imports LMSimpleMenu.Model

''' <summary>
''' Apart from the kernel and its colour helper, the class keeps no state between calls, so each CSS
''' method builds a fresh string from the configuration it is given.
''' </summary>
Public Class MenuCSSBuilder
	''' <summary>
	''' The palette lookup in EnsureFontColorIsCompatibleWithBackground goes through this kernel.
	''' </summary>
	Dim kernel as LMHypKernelWrp10.CLMKernel
	''' <summary>
	''' Writes the border colours and the background colours or gradients in GetLevelCSSString.
	''' </summary>
	Dim colorHelper as ColorHelper
	
	Public Sub New(kernel as LMHypKernelWrp10.CLMKernel)
		Me.kernel = kernel
		' The helper is built on the same kernel instance that this class uses for its own
		' lookups.
		Me.colorHelper = new ColorHelper(kernel)
	End Sub
	
	''' <summary>
	''' Sets each level's text colour to opaque black or white, based on that level's colour. Black
	''' is chosen when at least two of the red, green and blue channels are bright, and white
	''' otherwise. For example, a primary colour of (200, 200, 40) has two bright channels and gets
	''' black text, while (200, 60, 60) has one and gets white. Only the col of each level's
	''' TextFont changes; the hover fonts are left as they are.
	''' </summary>
	Public Sub EnsureFontColorIsCompatibleWithBackground(menuConfiguration As MenuConfiguration)
		Dim iR As Integer
		Dim iG As Integer
		Dim iB As Integer
		Dim iA As Integer
		' The lookup fills iPos and iA as well, but only the three colour channels are read
		' afterwards.
		Dim iPos As Double
		
		' Each colour has its own Try, so a failed lookup of the primary colour does not stop the
		' secondary one from being checked. When a lookup fails, that font's colour stays as it
		' was.
		Try
			kernel.FindColorInPalette(menuConfiguration.PrimaryColor, iPos, iR, iG, iB, iA, -1)
			' A channel counts as bright above 127, the middle of 0 to 255. The three Or terms
			' together mean at least two bright channels, so (128, 128, 0) already takes black
			' text.
			If (iR > 127 And iG > 127) Or (iG > 127 And iB > 127) Or (iB > 127 And iR > 127) Then
				menuConfiguration.PrimaryTextFont.col = Color.FromArgb(255, 0, 0, 0)
			Else
				menuConfiguration.PrimaryTextFont.col = Color.FromArgb(255, 255, 255, 255)
			End If
		Catch ex As Exception
		End Try		
		
		Try
			' This lookup overwrites the same channel variables before the test below reads them,
			' so no value carries over from the primary colour.
			kernel.FindColorInPalette(menuConfiguration.SecondaryColor, iPos, iR, iG, iB, iA, -1)
			If (iR > 127 And iG > 127) Or (iG > 127 And iB > 127) Or (iB > 127 And iR > 127) Then
				menuConfiguration.SecondaryTextFont.col = Color.FromArgb(255, 0, 0, 0)
			Else
				menuConfiguration.SecondaryTextFont.col = Color.FromArgb(255, 255, 255, 255)
			End If
		Catch ex As Exception
		End Try		
		
	End Sub
	
	''' <summary>
	''' The menu's CSS. Every list of the menu carries the class @ObjectName@: lists have no bullets,
	''' margins or padding, the top level is laid out by Type, and lists below it are hidden and
	''' absolutely placed for the page's script to open. Then come each level's font, text position,
	''' background, border, corners, spacing and caret.
	''' </summary>
	Public Function BuildCssTemplate(obj As OBJSimpleMenu) As String
		Dim menuConfiguration As MenuConfiguration = obj.MenuConfiguration
		' Without a configuration there is nothing to style, so the caller gets an empty string
		' rather than partial CSS.
		If IsNothing(menuConfiguration) Then Return ""

		' The rule on the bare class reaches every list of the menu, top or nested. It removes the
		' browser's list defaults so that the pixel sizes from GetSizeCssString are exact.
		Dim outputString As String = ".@ObjectName@{list-style: none; margin: 0px; padding: 0px;}"
		' box-sizing: border-box keeps borders, including those added only on hover by
		' GetBorderWidthCSSString, inside the fixed item size. position: relative gives nested
		' lists a box to be placed against.
		outputString &= ".@ObjectName@ li{list-style: none; margin: 0px; padding: 0px; box-sizing: border-box; position: relative; overflow: hidden; white-space: nowrap; cursor: pointer;}"
		' The link fills its item and is a flex box, which GetTextPositionCSSString relies on.
		' With the default row direction, justify-content moves the text horizontally and
		' align-items moves it vertically.
		outputString &= ".@ObjectName@ li a{display: flex; box-sizing: border-box; width: 100%; height: 100%; padding: 0px 6px; color: inherit; text-decoration: none;}"
		' Any Type other than "vertical" is laid out as horizontal here, with top-level items
		' floated into a row.
		If menuConfiguration.Type = "vertical" Then
			outputString &= ".@ObjectName@ li.level0{display: block; clear: both;}"
		Else
			outputString &= ".@ObjectName@ li.level0{float: left;}"
		End If
		' The top-level list carries level0 next to the object class, so this rule hides only
		' nested lists. The z-index lifts an opened sub-list above neighbouring content.
		outputString &= ".@ObjectName@:not(.level0){display: none; position: absolute; z-index: 1000;}"
		' The caret stands in for the icon font when the page has none.
		outputString &= ".@ObjectName@ i.fa{font-style: normal; margin-left: 6px;}.@ObjectName@ i.fa-caret-down:before{content: '▾';}.@ObjectName@ i.fa-caret-right:before{content: '▸';}"

		' Top-level items sit side by side in a horizontal menu; every other list is a column.
		Dim primarySide As String = If(menuConfiguration.Type = "vertical", "bottom", "right")
		' The level rules set border style and colour, and the width and radius rules appended
		' after them supply the rest. When two CSS rules match equally, the later one wins, so
		' this order matters.
		outputString &= GetLevelCSSString(menuConfiguration, "li.level0", "Primary", primarySide)
		outputString &= GetLevelCSSString(menuConfiguration, "li:not(.level0)", "Secondary", "bottom")
		outputString &= GetBorderWidthCSSString(menuConfiguration)
		outputString &= GetBorderRadiusStyleCSSString(menuConfiguration)

		Return outputString
	End Function

	''' <summary>
	''' Sizes the menu from Width and Height so that the top-level items fill it, Spacing apart.
	''' Sub-menu items take the size of a top-level item.
	''' </summary>
	Public Function GetSizeCssString(obj As OBJSimpleMenu) As String
		Dim menuConfiguration As MenuConfiguration = obj.MenuConfiguration
		If IsNothing(menuConfiguration) Then Return ""

		' A menu with no elements is sized as if it had one, which avoids division by zero; the
		' single item then takes the whole width or height.
		Dim count As Integer = Math.Max(1, menuConfiguration.Elements.Count)
		Dim spacing As Integer = Convert.ToInt32(menuConfiguration.PrimarySpacing)
		Dim itemWidth As Integer = menuConfiguration.Width
		Dim itemHeight As Integer = menuConfiguration.Height
		' Only the axis along which the top-level items line up is divided, and the other axis
		' keeps the full menu size. There are count - 1 gaps because GetLevelCSSString removes the
		' margin from the last item.
		If menuConfiguration.Type = "vertical" Then
			itemHeight = (menuConfiguration.Height - spacing * (count - 1)) \ count
		Else
			' Worked example for a horizontal menu: Width 600, 4 elements and spacing 10 give (600
			' - 30) \ 4 = 142. Integer division drops the remainder, so the items plus gaps cover
			' 598 of the 600 pixels.
			itemWidth = (menuConfiguration.Width - spacing * (count - 1)) \ count
		End If

		' The first rule sizes the top-level list itself. The second applies to items at every
		' depth, which is why sub-menu items share the top-level item size.
		Return ".@ObjectName@.level0{width: " & menuConfiguration.Width & "px; height: " & menuConfiguration.Height & "px;}" &
			".@ObjectName@ li{width: " & itemWidth & "px; height: " & itemHeight & "px;}"
	End Function

	''' <summary>
	''' One level's rules, read from the configuration keys that start with prefix ("Primary" or
	''' "Secondary"). Items are Spacing apart on the given side, the last one excepted.
	''' </summary>
	Protected Function GetLevelCSSString(menuConfiguration As MenuConfiguration, selector As String, prefix As String, spacingSide As String) As String
		' Every rule below starts from this selector, so the same code serves the top level
		' (li.level0) and all deeper levels (li:not(.level0)).
		Dim rule As String = ".@ObjectName@ " & selector

		' Settings are read by name through the configuration's indexer; for example, prefix
		' "Secondary" reads SecondaryTextFont, SecondaryBorderColor and so on, so each level needs
		' a full set of these keys. Border width is not set here but by GetBorderWidthCSSString.
		Dim outputString As String = rule & "{" & GetFontCSSString(menuConfiguration(prefix & "TextFont")) &
			"border-style: solid; border-color: " & colorHelper.GetColor(menuConfiguration(prefix & "BorderColor"), 1, True) & ";" &
			colorHelper.GetBackgroundColor(menuConfiguration(prefix & "Color"), menuConfiguration(prefix & "GradientColor"), 1, menuConfiguration(prefix & "GradientType")) &
			"margin-" & spacingSide & ": " & menuConfiguration(prefix & "Spacing") & "px;}"
		' Example: prefix Primary on a horizontal menu with spacing 10 gives each top-level item
		' margin-right: 10px and the last one 0px. So n items have n - 1 gaps, as GetSizeCssString
		' assumes.
		outputString &= rule & ":last-child{margin-" & spacingSide & ": 0px;}"
		' With no hover gradient, the normal gradient is taken away so that the hover colour shows.
		outputString &= rule & ":hover{" & GetFontCSSString(menuConfiguration(prefix & "HoverTextFont")) &
			colorHelper.GetBackgroundColor(menuConfiguration(prefix & "HoverColor"), menuConfiguration(prefix & "HoverGradientColor"), 1, menuConfiguration(prefix & "HoverGradientType")) &
			If(menuConfiguration(prefix & "HoverGradientType") = "none", "background-image: none;", "") & "}"
		' The position is applied to the link inside the item, which is the flex container set up
		' in BuildCssTemplate.
		outputString &= rule & " a{" & GetTextPositionCSSString(menuConfiguration(prefix & "TextPosition")) & "}"
		' CBool needs a value it can convert, such as a Boolean, a number, or the text True or
		' False. When the result is false, this level's caret icons are hidden.
		If Not CBool(menuConfiguration(prefix & "ShowCaret")) Then
			outputString &= rule & " i.fa{display: none;}"
		End If

		Return outputString
	End Function

	''' <summary>
	''' The font's family, size in pixels (the height, without its sign), weight, style and colour.
	''' </summary>
	Protected Function GetFontCSSString(font As LMHypKernelWrp10.CLogFont) As String
		' A missing font adds nothing, which leaves the level's font and colour to inheritance and
		' browser defaults.
		If IsNothing(font) Then Return ""
		' lfHeight can be negative, so its absolute value is used: -14 becomes 14px. Alpha is
		' scaled from 0–255 to 0–1 and formatted with the invariant culture, so the decimal
		' separator is a dot on any locale. For example, A = 128 gives 0.502 and A = 255 gives 1.
		Return "font-family: '" & font.lfFaceName & "'; font-size: " & Math.Abs(font.lfHeight) & "px; font-weight: " & font.lfWeight &
			"; font-style: " & If(font.lfItalic, "italic", "normal") & "; color: rgba(" & font.col.R & ", " & font.col.G & ", " & font.col.B & ", " &
			(font.col.A / 255).ToString("0.###", Globalization.CultureInfo.InvariantCulture) & ");"
	End Function

	''' <summary>
	''' A TextPosition as text-align and as the flex alignment of the item's link, for example
	''' POS_TOP_RIGHT gives the text at the top right.
	''' </summary>
	Protected Function GetTextPositionCSSString(position As TextPosition) As String
		' The decision works on the member's name, not its number. position must be a defined
		' member of TextPosition, because GetName returns Nothing for any other value.
		Dim positionName As String = System.Enum.GetName(GetType(TextPosition), position)
		Dim horizontal As String = "center", vertical As String = "center", textAlign As String = "center"
		' LEFT and RIGHT are tested at the end of the name, and TOP and BOTTOM anywhere in it; a
		' name with none of them stays centred both ways. Example: POS_TOP_RIGHT ends with RIGHT
		' and contains TOP, which gives text-align: right; justify-content: flex-end; align-items:
		' flex-start.
		If positionName.EndsWith("LEFT") Then horizontal = "flex-start" : textAlign = "left"
		If positionName.EndsWith("RIGHT") Then horizontal = "flex-end" : textAlign = "right"
		If positionName.Contains("TOP") Then vertical = "flex-start"
		If positionName.Contains("BOTTOM") Then vertical = "flex-end"
		Return "text-align: " & textAlign & "; justify-content: " & horizontal & "; align-items: " & vertical & ";"
	End Function
	
#Region "Styles"	
	''' <summary>
	''' Each level's border type decides which sides get that level's thickness. The plain side
	''' names give a fixed border; all and none cover every side. A type that matches no case adds
	''' no width rule for that level.
	''' </summary>
	Protected Function GetBorderWidthCSSString(menuConfiguration As MenuConfiguration) As String
		Dim outputString As String = ""
		
		' With Nothing this check is skipped and an empty string is returned, even when the method
		' is called on its own.
		If Not IsNothing(menuConfiguration) Then
			Select Case menuConfiguration.PrimaryBorderType
				Case "all"
					outputString &= ".@ObjectName@ li.level0{border-top-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-right-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-bottom-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-left-width: " & menuConfiguration.PrimaryBorderThickness & "px;}"
				Case "none"
					outputString &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}"
				Case "top"
					outputString &= ".@ObjectName@ li.level0{border-top-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}"
				Case "right"
					outputString &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-bottom-width: 0px; border-left-width: 0px;}"
				Case "bottom"
					outputString &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-left-width: 0px;}"
				Case "left"
					outputString &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: " & menuConfiguration.PrimaryBorderThickness & "px;}"
				Case "tophover"
					' The hover types zero every side, then set one side only under :hover.
					' Example: bottomhover with thickness 3 gives 0px all round and a 3px bottom
					' border on hover. With border-box sizing and a fixed item size, that border
					' takes room from inside the item instead of enlarging it.
					outputString &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}.@ObjectName@ li.level0:hover{border-top-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}"
				Case "righthover"
					outputString &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}.@ObjectName@ li.level0:hover{border-top-width: 0px; border-right-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-bottom-width: 0px; border-left-width: 0px;}"
				Case "bottomhover"
					outputString &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}.@ObjectName@ li.level0:hover{border-top-width: 0px; border-right-width: 0px; border-bottom-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-left-width: 0px;}"
				Case "lefthover"
					outputString &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}.@ObjectName@ li.level0:hover{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: " & menuConfiguration.PrimaryBorderThickness & "px;}"
			End Select
			
			' Same cases for all levels below the top, using the secondary thickness.
			Select Case menuConfiguration.SecondaryBorderType
				Case "all"
					outputString &= ".@ObjectName@ li:not(.level0){border-top-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-right-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-bottom-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-left-width: " & menuConfiguration.SecondaryBorderThickness & "px;}"
				Case "none"
					outputString &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}"
				Case "top"
					outputString &= ".@ObjectName@ li:not(.level0){border-top-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}"
				Case "right"
					outputString &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-bottom-width: 0px; border-left-width: 0px;}"
				Case "bottom"
					outputString &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-left-width: 0px;}"
				Case "left"
					outputString &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: " & menuConfiguration.SecondaryBorderThickness & "px;}"
				Case "tophover"
					outputString &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}.@ObjectName@ li:not(.level0):hover{border-top-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}"
				Case "righthover"
					outputString &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}.@ObjectName@ li:not(.level0):hover{border-top-width: 0px; border-right-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-bottom-width: 0px; border-left-width: 0px;}"
				Case "bottomhover"
					outputString &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}.@ObjectName@ li:not(.level0):hover{border-top-width: 0px; border-right-width: 0px; border-bottom-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-left-width: 0px;}"
				Case "lefthover"
					outputString &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}.@ObjectName@ li:not(.level0):hover{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: " & menuConfiguration.SecondaryBorderThickness & "px;}"
			End Select
			
		End If
		
		Return outputString
	End Function	
	
	''' <summary>
	''' Corner radii depend on both Type and each level's radius style. all, none, top, right,
	''' bottom and left round the same corners in both layouts. first and last round the outer
	''' corners of the first and last item, and which corners those are depends on how the items
	''' line up. A Type other than horizontal or vertical, or an unknown style, adds no radius
	''' rules.
	''' </summary>
	Protected Function GetBorderRadiusStyleCSSString(menuConfiguration As MenuConfiguration) As String	
		Dim outputString As String = ""
		
		If Not IsNothing(menuConfiguration) Then
			Select Case menuConfiguration.Type
				Case "horizontal"
					Select Case menuConfiguration.PrimaryBorderRadiusStyle
						Case "all"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
						Case "none"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
						Case "top"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
						Case "right"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
						Case "bottom"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: 0px;}"
						Case "left"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
						Case "first"
							' The base rule zeroes all corners, then the more specific
							' :first-child rule rounds only the first item's left corners, the
							' outer end of a row of side-by-side items.
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}.@ObjectName@ li.level0:first-child{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
						Case "last"
							' In a row the last item's outer corners are on the right, so only
							' those are rounded.
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}.@ObjectName@ li.level0:last-child{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
						Case "firstandlast"
							' Combines the first and last rules after the same zeroing rule, so
							' both ends of the row get rounded outer corners.
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}.@ObjectName@ li.level0:first-child{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}.@ObjectName@ li.level0:last-child{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
					End Select
					' Sub-lists are columns even in a horizontal menu, so for them first and last
					' mean the top corners of the first item and the bottom corners of the last.
					Select Case menuConfiguration.SecondaryBorderRadiusStyle
						Case "all"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
						Case "none"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
						Case "top"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
						Case "right"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
						Case "bottom"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: 0px;}"
						Case "left"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
						Case "first"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}.@ObjectName@ li:not(.level0):first-child{border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
						Case "last"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}.@ObjectName@ li:not(.level0):last-child{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: 0px;}"
						Case "firstandlast"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}.@ObjectName@ li:not(.level0):first-child{border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}.@ObjectName@ li:not(.level0):last-child{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: 0px;}"
					End Select
				Case "vertical"
					' In a vertical menu the top level is a column too, so first and last round
					' top and bottom corners, the same way as the sub-list rules.
					Select Case menuConfiguration.PrimaryBorderRadiusStyle
						Case "all"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
						Case "none"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
						Case "top"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
						Case "right"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
						Case "bottom"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: 0px;}"
						Case "left"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
						Case "first"
							' The first item of a column has its outer edge on top, so its two top
							' corners are rounded.
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}.@ObjectName@ li.level0:first-child{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
						Case "last"
							' The last item of a column has its outer edge at the bottom, so its
							' two bottom corners are rounded.
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}.@ObjectName@ li.level0:last-child{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: 0px;}"
						Case "firstandlast"
							outputString &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}.@ObjectName@ li.level0:first-child{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}.@ObjectName@ li.level0:last-child{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: 0px;}"
					End Select
					' These secondary rules match the horizontal branch's secondary rules case for
					' case, since sub-lists stack in both layouts.
					Select Case menuConfiguration.SecondaryBorderRadiusStyle
						Case "all"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
						Case "none"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
						Case "top"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
						Case "right"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
						Case "bottom"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: 0px;}"
						Case "left"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
						Case "first"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}.@ObjectName@ li:not(.level0):first-child{border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
						Case "last"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}.@ObjectName@ li:not(.level0):last-child{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: 0px;}"
						Case "firstandlast"
							outputString &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}.@ObjectName@ li:not(.level0):first-child{border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}.@ObjectName@ li:not(.level0):last-child{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: 0px;}"
					End Select
				
			End Select
		End If
		
		Return outputString
	End Function
	
#End Region

End Class
