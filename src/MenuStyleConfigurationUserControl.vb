''' <summary>
''' Binds a menu's configuration to this panel's controls: the orientation radio buttons, the
''' autodocking and same-size checkboxes, and the animation-type combo box. Constructing the control
''' with a menu, or calling Load, copies the configuration into the controls. While this happens
''' m_init is set, so the change events it raises are ignored. Load also passes the menu to the two
''' nested item-style controls. After that, each user change pushes an undo entry through the menu's
''' kernel and writes the new value back to MenuConfiguration; orientation changes also call
''' HasChanged on the menu.
''' </summary>
Public Class MenuStyleConfigurationUserControl

    Public m_simpleMenu As OBJSimpleMenu
    ''' <summary>
    ''' True while the controls are being filled from the configuration; every handler returns early
    ''' while it is set, so filling creates no undo entries or writes.
    ''' </summary>
    Private m_init As Boolean = False
    Private m_kernel As LMHypKernelWrp10.CLMKernel

    Public Sub New()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub New(ByRef simplemenu As OBJSimpleMenu)

        m_init = True
        m_simpleMenu = simplemenu
        ' The kernel is read from the menu once here and is used by PushUndo for every later
        ' change.
        m_kernel = simplemenu.GetKernel()
        InitializeComponent()
        InitForm()
        m_init = False

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub Load(ByRef simplemenu As OBJSimpleMenu)

        m_init = True
        m_simpleMenu = simplemenu
        m_kernel = simplemenu.GetKernel()
        InitForm()
        ' Unlike the constructor, Load also refreshes the nested item and sub-item style controls.
        MenuItemStyleConfigurationUserControl.Load(simplemenu)
        SubMenuItemStyleConfigurationUserControl.Load(simplemenu)
        m_init = False

    End Sub


    Private Sub PushUndo()

        m_kernel.PushUndoModifyObject(m_simpleMenu.m_objectwrp, False)

    End Sub
    Private Sub InitForm()

        AutodockingCheckbox.Checked = m_simpleMenu.MenuConfiguration.AutoDocking
        ' Any Type other than these two strings leaves both radio buttons unchecked.
        OrientationHorizontal.Checked = (m_simpleMenu.MenuConfiguration.Type = "horizontal")
        OrientationVertical.Checked = (m_simpleMenu.MenuConfiguration.Type = "vertical")
        KeepSameSizeCheckBox.Checked = m_simpleMenu.MenuConfiguration.KeepSameSizeInAllInstances

        FillAnimationTypesComboBox()
    End Sub

    Private Sub FillAnimationTypesComboBox()
        Dim selectedValue As String
        Dim animationTypes As ArrayList

        selectedValue = m_simpleMenu.MenuConfiguration.AnimationType

        animationTypes = MenuRessourceManager.GetAnimationTypes()

        ' Take back the existing item first
        AnimationTypeComboBox.Items.Clear()

        ' Each item's Value is read by late binding. The item whose Value equals the stored
        ' AnimationType becomes selected; if none matches, nothing is selected.
        For Each animationType As Object In animationTypes

            AnimationTypeComboBox.Items.Add(animationType)

            If selectedValue = animationType.Value Then
                AnimationTypeComboBox.SelectedItem = animationType
            End If
        Next
    End Sub

    Private Sub Orientation_CheckedChanged(sender As Object, e As EventArgs) Handles OrientationHorizontal.CheckedChanged, OrientationVertical.CheckedChanged

        ' One switch raises this for both buttons; only the newly checked one goes on.
        If m_init = True Or m_simpleMenu Is Nothing Or Not DirectCast(sender, RadioButton).Checked Then
            Return
        End If

        ' The undo entry is pushed before the configuration is written, the same order every
        ' handler here uses.
        PushUndo()

        If OrientationVertical.Checked = True Then
            m_simpleMenu.MenuConfiguration.Type = "vertical"
        End If

        ' Both checks run, but after the guard only one button is checked, so Type is set once.
        If OrientationHorizontal.Checked = True Then
            m_simpleMenu.MenuConfiguration.Type = "horizontal"
        End If

        RegenerateObject()


    End Sub

    Private Sub AutodockingCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles AutodockingCheckbox.CheckedChanged

        If m_init = True Or m_simpleMenu Is Nothing Then
            Return
        End If

        PushUndo()
        m_simpleMenu.MenuConfiguration.AutoDocking = AutodockingCheckbox.Checked

    End Sub

    Private Sub KeepSameSizeCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles KeepSameSizeCheckBox.CheckedChanged

        If m_init = True Or m_simpleMenu Is Nothing Then
            Return
        End If

        PushUndo()
        m_simpleMenu.MenuConfiguration.KeepSameSizeInAllInstances = KeepSameSizeCheckBox.Checked

    End Sub

    Private Sub AnimationTypeCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AnimationTypeComboBox.SelectedIndexChanged

        If m_init = True Or m_simpleMenu Is Nothing Then
            Return
        End If

        PushUndo()
        ' Stores the chosen item's Value as text, the same value that FillAnimationTypesComboBox
        ' compares against when it picks the selected item.
        m_simpleMenu.MenuConfiguration.AnimationType = AnimationTypeComboBox.SelectedItem.Value.ToString

    End Sub

    ''' <summary>
    ''' updateAllInstances defaults to False, and the orientation handler calls this without an
    ''' argument.
    ''' </summary>
    Private Sub RegenerateObject(Optional ByVal updateAllInstances As Boolean = False)

        m_simpleMenu.HasChanged(updateAllInstances)

    End Sub


End Class
