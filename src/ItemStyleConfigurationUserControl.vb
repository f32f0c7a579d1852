' A WinForms user control that edits the style settings of one menu level, primary or secondary,
' in a menu's configuration. Load stores the menu object and, with m_init raised, fills the
' combos, colour pickers, numeric boxes and checkbox from configuration keys that GetValue
' prefixes with "Primary" or "Secondary". Each change handler returns at once while m_init is
' true. Otherwise it pushes an undo entry, writes the new value through SetValue with the same
' prefix, and calls RegenerateObject, which notifies the menu only for the primary level.
' MenuLevel must be set before Load, since it picks every key read and written.
Imports System.ComponentModel
Imports LMSimpleMenu.Model

Public Class ItemStyleConfigurationUserControl

#Region "Properties"

    ''' <summary>
    ''' The member names Primary and Secondary are the key prefixes GetValue and SetValue put in
    ''' front of every setting name.
    ''' </summary>
    Public Enum MenuLevelType
        Primary = 0
        Secondary = 1
    End Enum

    ''' <summary>
    ''' Setting this after Load does not refill the controls, so later edits would write to the
    ''' other level's keys while the controls still show the old level's values.
    ''' </summary>
    <Browsable(True)> _
    Public Property MenuLevel As MenuLevelType
        Get
            Return m_menuLevel
        End Get
        Set(value As MenuLevelType)
            m_menuLevel = value
        End Set
    End Property

    ''' <summary>
    ''' Public backing field, so it can be set directly with the same effect as the property.
    ''' </summary>
    Public m_menuLevel As MenuLevelType

    ''' <summary>
    ''' Assigned only by Load, and Config, PushUndo and RegenerateObject all dereference it, so no
    ''' handler may run before Load.
    ''' </summary>
    Private m_simpleMenu As OBJSimpleMenu

    ''' <summary>
    ''' True only while Load fills the controls, so that change events raised by that filling are
    ''' ignored.
    ''' </summary>
    Private m_init As Boolean = False

    Protected ReadOnly Property Config As LMSimpleMenu.Model.MenuConfiguration
        Get

            Return m_simpleMenu.MenuConfiguration

        End Get
    End Property

#End Region

    ''' <summary>
    ''' The font buttons are wired here rather than with Handles, and their handlers do not check
    ''' m_init because only a user click opens the dialog.
    ''' </summary>
    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        AddHandler FontBtn.Click, AddressOf FontBtn_Click
        AddHandler HoverFontButton.Click, AddressOf HoverFontButton_Click

    End Sub

    Public Sub Load(ByRef simplemenu As OBJSimpleMenu)

        ' Assigning SelectedItem, Value, Couleur and Checked in InitForm raises the change events,
        ' so without this flag loading would push undo entries and write every value back.
        m_init = True

        Me.m_simpleMenu = simplemenu
        InitForm()

        m_init = False

    End Sub

    ''' <summary>
    ''' The gradient combos are filled before EnsureGradientColorVisibility because it reads their
    ''' SelectedItem, so the stored gradient types must match one of the listed values.
    ''' </summary>
    Private Sub InitForm()

        FillGradient()
        FillHoverGradient()
        FillBorderTypes()
        FillBorderRadiusStylesTypesComboBox()
        FillTextAlignments()
        InitColors()
        EnsureGradientColorVisibility()
        EnsureRoundedCornersValues()
        EnsureSpacingValues()
        EnsureBorderThicknessValues()

        ' GetValue returns Object and it is converted implicitly to Boolean here.
        Me.ShowCaretCheckBox.Checked = GetValue("ShowCaret")

    End Sub

    Private Sub EnsureGradientColorVisibility()

        ' When a gradient type is "none", the picker for its second colour is hidden.
        Me.GradientColorCombo.Visible = Me.GradientComboBox.SelectedItem.Value <> "none"
        Me.HoverGradientColorCombo.Visible = Me.HoverGradientComboBox.SelectedItem.Value <> "none"

    End Sub

    Private Sub FillBorderTypes()

        Dim selectedValue As String
        Dim borderType As Object
        Dim borderTypes As ArrayList

        ' Border type and radius style are read from typed properties of Config, not through
        ' GetValue, but they use the same level choice.
        If Me.MenuLevel = MenuLevelType.Primary Then
            selectedValue = Config.PrimaryBorderType
        Else
            selectedValue = Config.SecondaryBorderType
        End If
        borderTypes = MenuRessourceManager.GetBorderTypes
        Me.BorderStyleCombo.Items.Clear()
        ' Every item is added, and the one whose Value equals the stored string is selected; with
        ' no match nothing is selected, and with several matches the last one wins.
        For Each borderType In borderTypes

            Me.BorderStyleCombo.Items.Add(borderType)
            If selectedValue = borderType.Value Then
                Me.BorderStyleCombo.SelectedItem = borderType
            End If

        Next

    End Sub

    Private Sub FillBorderRadiusStylesTypesComboBox()

        Dim selectedValue As String
        Dim borderRadiusStyleType As Object
        Dim borderRadiusStyleTypes As ArrayList

        If Me.MenuLevel = MenuLevelType.Primary Then
            selectedValue = Config.PrimaryBorderRadiusStyle
        Else
            selectedValue = Config.SecondaryBorderRadiusStyle
        End If
        borderRadiusStyleTypes = MenuRessourceManager.GetBorderRadiusTypes
        Me.BorderRadiusStyleComboBox.Items.Clear()
        For Each borderRadiusStyleType In borderRadiusStyleTypes

            Me.BorderRadiusStyleComboBox.Items.Add(borderRadiusStyleType)
            If selectedValue = borderRadiusStyleType.Value Then
                Me.BorderRadiusStyleComboBox.SelectedItem = borderRadiusStyleType
            End If
        Next

    End Sub

    Private Sub FillTextAlignments()

        ' The position is stored as a TextPosition value and shown on the control as its integer.
        Me.TextAlignTextPosition.Position = CInt(GetValue("TextPosition"))

    End Sub

    Private Sub InitColors()

        Me.ColorCombo.Couleur = GetValue("Color")
        Me.GradientColorCombo.Couleur = GetValue("GradientColor")
        Me.HoverColorCombo.Couleur = GetValue("HoverColor")
        Me.HoverGradientColorCombo.Couleur = GetValue("HoverGradientColor")
        Me.BorderColorCombo.Couleur = GetValue("BorderColor")

    End Sub

    Private Sub EnsureRoundedCornersValues()

        ' Assigning NumericUpDown.Value throws ArgumentOutOfRangeException if the stored number
        ' lies outside the control's Minimum and Maximum.
        Me.BorderRadiusNumericUpDown.Value = Convert.ToInt32(GetValue("RoundedCorners"))

    End Sub

    Private Sub EnsureSpacingValues()

        Me.SpacingNumericUpDown.Value = Convert.ToInt32(GetValue("Spacing"))

    End Sub

    Private Sub EnsureBorderThicknessValues()

        Me.BorderThicknessNumericUpDown.Value = Convert.ToInt32(GetValue("BorderThickness"))

    End Sub


    Private Sub FillGradient()

        Dim selectedValue As String = GetValue("GradientType")
        Dim gradientType As Object
        Dim gradientTypes As ArrayList

        gradientTypes = MenuRessourceManager.GetGradientTypes
        Me.GradientComboBox.Items.Clear()
        For Each gradientType In gradientTypes

            Me.GradientComboBox.Items.Add(gradientType)
            If selectedValue = gradientType.Value Then
                Me.GradientComboBox.SelectedItem = gradientType
            End If
        Next

    End Sub

    ''' <summary>
    ''' The hover combo uses the same gradient list as FillGradient, matched against the level's
    ''' HoverGradientType key.
    ''' </summary>
    Private Sub FillHoverGradient()

        Dim selectedValue As Object = GetValue("HoverGradientType")
        Dim gradientType As Object
        Dim gradientTypes As ArrayList

        gradientTypes = MenuRessourceManager.GetGradientTypes
        Me.HoverGradientComboBox.Items.Clear()
        For Each gradientType In gradientTypes

            Me.HoverGradientComboBox.Items.Add(gradientType)
            If selectedValue = gradientType.Value Then
                Me.HoverGradientComboBox.SelectedItem = gradientType
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds the full key from the level, for example "Color" on the Secondary level reads
    ''' "SecondaryColor".
    ''' </summary>
    Private Function GetValue(ByVal name As String) As Object

        If Me.MenuLevel = MenuLevelType.Primary Then
            name = "Primary" & name
        Else
            name = "Secondary" & name
        End If

        Return Me.Config.Item(name)

    End Function

    ''' <summary>
    ''' Writes only keys Config already holds; an unknown key is ignored without error.
    ''' </summary>
    Private Sub SetValue(ByVal name As String, ByRef value As Object)

        If Me.MenuLevel = MenuLevelType.Primary Then
            name = "Primary" & name
        Else
            name = "Secondary" & name
        End If
        If Config.ExistItem(name) Then
            Me.Config.Item(name) = value
        End If

    End Sub

    ''' <summary>
    ''' Each handler calls this before SetValue, so the entry is recorded ahead of the change.
    ''' </summary>
    Private Sub PushUndo()

        Me.m_simpleMenu.GetKernel.PushUndoModifyObject(Me.m_simpleMenu.m_objectwrp, False)

    End Sub

    ''' <summary>
    ''' Only the primary level calls HasChanged; secondary edits are stored without that call. Every
    ''' caller here uses the default False.
    ''' </summary>
    Private Sub RegenerateObject(Optional updateAllInstances As Boolean = False)

        If Me.MenuLevel = MenuLevelType.Primary Then
            Me.m_simpleMenu.HasChanged(updateAllInstances)
        End If

    End Sub

    Private Sub GradientComboBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles GradientComboBox.SelectedIndexChanged

        If m_init Then Exit Sub

        PushUndo()
        ' The selected item's Value is stored as a string, the same form FillGradient compares
        ' against on the next Load.
        SetValue("GradientType", Me.GradientComboBox.SelectedItem.Value.ToString)
        EnsureGradientColorVisibility()
        RegenerateObject()

    End Sub

    Private Sub ColorCombo_Changed() Handles ColorCombo.SettingChanged

        If m_init Then Exit Sub

        PushUndo()
        SetValue("Color", Me.ColorCombo.Couleur)
        RegenerateObject()

    End Sub

    Private Sub GradientColorCombo_Changed() Handles GradientColorCombo.SettingChanged

        If m_init Then Exit Sub

        PushUndo()
        SetValue("GradientColor", Me.GradientColorCombo.Couleur)
        RegenerateObject()

    End Sub

    Private Sub HoverGradientComboBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles HoverGradientComboBox.SelectedIndexChanged

        If m_init Then Exit Sub

        PushUndo()
        SetValue("HoverGradientType", Me.HoverGradientComboBox.SelectedItem.Value.ToString)
        EnsureGradientColorVisibility()
        RegenerateObject()

    End Sub

    Private Sub HoverColorCombo_Changed() Handles HoverColorCombo.SettingChanged

        If m_init Then Exit Sub

        PushUndo()
        SetValue("HoverColor", Me.HoverColorCombo.Couleur)
        RegenerateObject()

    End Sub

    Private Sub HoverGradientColorCombo_Changed() Handles HoverGradientColorCombo.SettingChanged

        If m_init Then Exit Sub

        PushUndo()
        SetValue("HoverGradientColor", Me.HoverGradientColorCombo.Couleur)
        RegenerateObject()

    End Sub

    Private Sub BorderColorCombo_Changed() Handles BorderColorCombo.SettingChanged

        If m_init Then Exit Sub

        PushUndo()
        SetValue("BorderColor", Me.BorderColorCombo.Couleur)
        RegenerateObject()

    End Sub

    Private Sub BorderStyleCombo_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles BorderStyleCombo.SelectedIndexChanged

        If m_init Then Exit Sub

        PushUndo()
        SetValue("BorderType", Me.BorderStyleCombo.SelectedItem.Value.ToString)
        RegenerateObject()

    End Sub

    Private Sub BorderThicknessNumericUpDown_ValueChanged(sender As Object, e As System.EventArgs) Handles BorderThicknessNumericUpDown.ValueChanged

        If m_init Then Exit Sub

        PushUndo()
        ' Numeric settings are stored as strings, for example 3 becomes "3", which Convert.ToInt32
        ' reads back on the next Load.
        SetValue("BorderThickness", Me.BorderThicknessNumericUpDown.Value.ToString)
        RegenerateObject()

    End Sub

    Private Sub BorderRadiusStyleComboBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles BorderRadiusStyleComboBox.SelectedIndexChanged

        If m_init Then Exit Sub

        PushUndo()
        SetValue("BorderRadiusStyle", Me.BorderRadiusStyleComboBox.SelectedItem.Value.ToString)
        RegenerateObject()

    End Sub

    Private Sub BorderRadiusNumericUpDown_ValueChanged(sender As Object, e As System.EventArgs) Handles BorderRadiusNumericUpDown.ValueChanged

        If m_init Then Exit Sub

        PushUndo()
        SetValue("RoundedCorners", Me.BorderRadiusNumericUpDown.Value.ToString)
        RegenerateObject()

    End Sub

    Private Sub SpacingNumericUpDown_ValueChanged(sender As Object, e As System.EventArgs) Handles SpacingNumericUpDown.ValueChanged

        If m_init Then Exit Sub

        PushUndo()
        SetValue("Spacing", Me.SpacingNumericUpDown.Value.ToString)
        RegenerateObject()

    End Sub

    Private Sub ShowCaretCheckBox_CheckedChanged(sender As Object, e As System.EventArgs) Handles ShowCaretCheckBox.CheckedChanged

        If m_init Then Exit Sub

        PushUndo()
        ' Unlike the numeric settings, ShowCaret is stored as a Boolean, not as a string.
        SetValue("ShowCaret", Me.ShowCaretCheckBox.Checked)
        RegenerateObject()

    End Sub

    Private Sub FontBtn_Click(sender As Object, e As System.EventArgs)

        EditFont("TextFont")

    End Sub

    Private Sub HoverFontButton_Click(sender As Object, e As System.EventArgs)

        EditFont("HoverTextFont")

    End Sub

    ''' <summary>
    ''' Opens a font dialog, with colour, on the level's font and stores the chosen face, size,
    ''' weight, italic and colour. The height is kept in pixels, negative as the host keeps it.
    ''' </summary>
    Private Sub EditFont(ByVal name As String)

        ' The name is the unprefixed key, "TextFont" or "HoverTextFont", and GetValue adds the
        ' level prefix.
        Dim logFont As LMHypKernelWrp10.CLogFont = GetValue(name)
        ' Weights of 700 and above count as bold; for example 400 gives Regular and 700 gives
        ' Bold.
        Dim style As FontStyle = If(logFont.lfWeight >= 700, FontStyle.Bold, FontStyle.Regular) Or If(logFont.lfItalic, FontStyle.Italic, FontStyle.Regular)

        Using dialog As New FontDialog()
            dialog.ShowColor = True
            ' The stored height is a negative pixel height, so -16 gives a 16 pixel font; Max(1,
            ' …) keeps a zero height from producing an invalid size.
            dialog.Font = New Font(logFont.lfFaceName, Math.Max(1, Math.Abs(logFont.lfHeight)), style, GraphicsUnit.Pixel)
            dialog.Color = logFont.col
            If dialog.ShowDialog() <> DialogResult.OK Then Exit Sub

            ' Converts points back to pixels at 96 DPI and negates the result, for example 12 pt
            ' becomes -16.
            Dim height As Integer = -CInt(Math.Round(dialog.Font.SizeInPoints * 96 / 72))
            ' Only weights 700 and 400 are written, so any other stored weight collapses to one of
            ' them after editing.
            Dim newFont As New LMHypKernelWrp10.CLogFont(dialog.Font.Name, height, If(dialog.Font.Bold, 700, 400))
            newFont.lfItalic = dialog.Font.Italic
            newFont.col = dialog.Color

            ' The undo entry and the write happen only after the dialog returns OK, so cancelling
            ' changes nothing.
            PushUndo()
            SetValue(name, newFont)
            RegenerateObject()
        End Using

    End Sub

    Private Sub TextAlignTextPosition_PositionChanged() Handles TextAlignTextPosition.PositionChanged

        If m_init Then Exit Sub

        Dim position As TextPosition = CType(Me.TextAlignTextPosition.Position, TextPosition)
        Dim positionstr As String

        ' The enum name is edited as text: "TOP" or "BOTTOM" in the name is replaced by "MIDDLE"
        ' and parsed back, so the resulting name must exist in TextPosition or Parse throws.
        If Me.MenuLevel = MenuLevelType.Secondary Then

            ' For the secondary menu, the vertical positions TOP and BOTTOM
            ' are forced to MIDDLE
            positionstr = System.Enum.GetName(GetType(TextPosition), position)

            If positionstr.Contains("TOP") Or positionstr.Contains("BOTTOM") Then

                positionstr = positionstr.Replace("TOP", "MIDDLE").Replace("BOTTOM", "MIDDLE")
                position = System.Enum.Parse(GetType(TextPosition), positionstr)
                ' The control is updated so that it shows the forced position that is then stored.
                Me.TextAlignTextPosition.Position = CInt(position)

            End If

        End If

        PushUndo()
        SetValue("TextPosition", position)
        RegenerateObject()

    End Sub

End Class
