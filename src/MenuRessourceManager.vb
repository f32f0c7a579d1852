' Supplies the option lists for the menu editor's choice fields. Each function builds a new
' ArrayList of pairs: a display text and a fixed lowercase value. Most display texts come from the
' assembly's string resources, so they follow the current UI culture, while the values stay the
' same in every language.
Imports System.Resources
Imports LMSimpleMenu.Model
Imports System.Text
Imports System.Reflection

Public Module MenuRessourceManager
    ''' <summary>
    ''' Resolves the "LMSimpleMenu.strings" resources from the assembly that holds this module;
    ''' GetString picks the entry for the current UI culture and returns Nothing when a key has no
    ''' entry.
    ''' </summary>
    Private m_ResMan As New ResourceManager("LMSimpleMenu.strings", GetType(MenuRessourceManager).Assembly)

    ''' <summary>
    ''' Returns two entries in this order: horizontal, then vertical. The list is created on every
    ''' call, so a caller may change the returned list without affecting later calls.
    ''' </summary>
    Function GetMenuTypes() As ArrayList
        Dim LocalMenuTypes As New ArrayList

        If LocalMenuTypes.Count = 0 Then
            LocalMenuTypes.Add(New MenuType(m_ResMan.GetString("RES_MENUTYPE_HORIZONTAL"), "horizontal"))
            LocalMenuTypes.Add(New MenuType(m_ResMan.GetString("RES_MENUTYPE_VERTICAL"), "vertical"))
        End If
        GetMenuTypes = LocalMenuTypes
    End Function

    ''' <summary>
    ''' Returns four AnimationType entries (none, fade, reveal, 3danimation). AnimationType.ToString
    ''' gives the localized text, so a control bound to this list shows that text while code reads
    ''' Value.
    ''' </summary>
    Public Function GetAnimationTypes() As ArrayList
        Dim LocalAnimationtypes As New ArrayList

        If LocalAnimationtypes.Count = 0 Then
            LocalAnimationtypes.Add(New AnimationType(m_ResMan.GetString("RES_ANIMATIONTYPE_NONE"), "none"))
            LocalAnimationtypes.Add(New AnimationType(m_ResMan.GetString("RES_ANIMATIONTYPE_FADE"), "fade"))
            LocalAnimationtypes.Add(New AnimationType(m_ResMan.GetString("RES_ANIMATIONTYPE_REVEAL"), "reveal"))
            LocalAnimationtypes.Add(New AnimationType(m_ResMan.GetString("RES_ANIMATIONTYPE_3DANIMATION"), "3danimation"))
        End If
        GetAnimationTypes = LocalAnimationtypes
    End Function

    ''' <summary>
    ''' Returns the five gradient choices as SelectType pairs: none, vertical, horizontal and the
    ''' two diagonal directions "diagonaltlbr" and "diagonalbltr".
    ''' </summary>
    Public Function GetGradientTypes() As ArrayList
        Dim LocalGradientTypes As New ArrayList

        If LocalGradientTypes.Count = 0 Then
            LocalGradientTypes.Add(New SelectType(m_ResMan.GetString("RES_GRADIENTTYPE_NONE"), "none"))
            LocalGradientTypes.Add(New SelectType(m_ResMan.GetString("RES_GRADIENTTYPE_VERTICAL"), "vertical"))
            LocalGradientTypes.Add(New SelectType(m_ResMan.GetString("RES_GRADIENTTYPE_HORIZONTAL"), "horizontal"))
            LocalGradientTypes.Add(New SelectType(m_ResMan.GetString("RES_GRADIENTTYPE_DIAGONALTLBR"), "diagonaltlbr"))
            LocalGradientTypes.Add(New SelectType(m_ResMan.GetString("RES_GRADIENTTYPE_DIAGONALBLTR"), "diagonalbltr"))
        End If
        GetGradientTypes = LocalGradientTypes
    End Function

    ''' <summary>
    ''' Returns ten border choices. The first six name the four sides, all and none, and the last
    ''' four are hover variants of the sides, such as "tophover".
    ''' </summary>
    Public Function GetBorderTypes() As ArrayList
        Dim LocalBorders As New ArrayList

        If LocalBorders.Count = 0 Then
            LocalBorders.Add(New SelectType(m_ResMan.GetString("RES_BORDER_ALL"), "all"))
            LocalBorders.Add(New SelectType(m_ResMan.GetString("RES_BORDER_NONE"), "none"))
            LocalBorders.Add(New SelectType(m_ResMan.GetString("RES_BORDER_TOP"), "top"))
            LocalBorders.Add(New SelectType(m_ResMan.GetString("RES_BORDER_RIGHT"), "right"))
            LocalBorders.Add(New SelectType(m_ResMan.GetString("RES_BORDER_BOTTOM"), "bottom"))
            LocalBorders.Add(New SelectType(m_ResMan.GetString("RES_BORDER_LEFT"), "left"))
            LocalBorders.Add(New SelectType(m_ResMan.GetString("RES_BORDER_TOPHOVER"), "tophover"))
            LocalBorders.Add(New SelectType(m_ResMan.GetString("RES_BORDER_RIGHTHOVER"), "righthover"))
            LocalBorders.Add(New SelectType(m_ResMan.GetString("RES_BORDER_BOTTOMHOVER"), "bottomhover"))
            LocalBorders.Add(New SelectType(m_ResMan.GetString("RES_BORDER_LEFTHOVER"), "lefthover"))
        End If
        GetBorderTypes = LocalBorders
    End Function

    ''' <summary>
    ''' Returns nine corner-radius choices: all, first and last, first only, last only, none, and
    ''' the four sides.
    ''' </summary>
    Public Function GetBorderRadiusTypes() As ArrayList
        Dim LocalBorderRadius As New ArrayList

        If LocalBorderRadius.Count = 0 Then
            LocalBorderRadius.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_ALL"), "all"))
            LocalBorderRadius.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_FIRSTANDLAST"), "firstandlast"))
            LocalBorderRadius.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_FIRST"), "first"))
            LocalBorderRadius.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_LAST"), "last"))
            LocalBorderRadius.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_NONE"), "none"))
            LocalBorderRadius.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_TOP"), "top"))
            LocalBorderRadius.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_RIGHT"), "right"))
            LocalBorderRadius.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_BOTTOM"), "bottom"))
            LocalBorderRadius.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_LEFT"), "left"))
        End If
        GetBorderRadiusTypes = LocalBorderRadius
    End Function

    ''' <summary>
    ''' Unlike the other lists, these display names are literal strings rather than resources, so
    ''' they read the same in every culture. Each value is the lowercase form of its name, for
    ''' example "Miami" gives "miami".
    ''' </summary>
    Public Function GetPresetStyles() As ArrayList
        Dim LocalPreset As New ArrayList

        If LocalPreset.Count = 0 Then
            LocalPreset.Add(New SelectType("Miami", "miami"))
            LocalPreset.Add(New SelectType("Square", "square"))
            LocalPreset.Add(New SelectType("Trenzechen", "trenzechen"))
            LocalPreset.Add(New SelectType("Prescience", "prescience"))
            LocalPreset.Add(New SelectType("Manganese", "manganese"))
            LocalPreset.Add(New SelectType("Dedimus", "dedimus"))
            LocalPreset.Add(New SelectType("Nival", "nival"))
            LocalPreset.Add(New SelectType("Sacsyfrage", "sacsyfrage"))
            LocalPreset.Add(New SelectType("Oleaster", "oleaster"))
            LocalPreset.Add(New SelectType("Hysterix", "hysterix"))
        End If
        GetPresetStyles = LocalPreset
    End Function

End Module
