' Previews preset menu styles live on a simple menu. The constructor fills the combo with the
' presets and takes a JSON snapshot of the current configuration. Each selection restores that
' snapshot, puts back the original branches, applies the chosen style and calls HasChanged(False).
' Apply closes the form and leaves the last preview in place. Cancel restores the snapshot and
' calls HasChanged(True).
Imports LMHypKernelWrp10
Imports LMSimpleMenu.Model
Imports Newtonsoft.Json

Public Class FormSelectPresetStyles
    Dim m_simplemenu As OBJSimpleMenu
    Public m_objwrp As CLMObject
    Dim m_init As Boolean = False
    Public Dim m_tmpcontent As String

    Dim m_kernel As CLMKernel  ' LMHypKernelWrp10.CLMKernel
    Dim menuStyleManager As MenuLibraryStyleManager

    Public Sub New(simplemenu As OBJSimpleMenu, ByRef kernel As CLMKernel)
        m_init = True

        m_simplemenu = simplemenu
        m_kernel = kernel
        menuStyleManager = New MenuLibraryStyleManager

        InitializeComponent()

        ' Runs while m_init is True. InitForm exits otherwise, and the SelectedIndexChanged raised
        ' by filling the combo is ignored, so loading the list applies no style.
        InitForm()


        m_objwrp = m_simplemenu.m_objectwrp

        ' Taken before any preview, this is the state that every selection and Cancel go back to.
        m_tmpcontent = JsonConvert.SerializeObject(m_simplemenu.MenuConfiguration)

        m_init = False

    End Sub

    Private Sub InitForm()
        ' m_init is True only inside the constructor, so the list is built just once.
        If m_init = False Then Exit Sub


        Dim menuStyles As List(Of MenuStyle) = menuStyleManager.GetMenuStyles()

        ' The blank entry is the default selection when the current configuration matches no
        ' preset. Its empty Name makes the selection handler ignore it.
        menuStyles.Insert(0, New MenuStyle("", ""))

        Dim selectedStyle As MenuStyle = menuStyles(0)


        For Each currentMenuStyle As MenuStyle In menuStyles
            ' Each preset's JsonContent is deserialized and compared with the menu. The first
            ' match becomes the selection.
            Dim currentMenuStyleConfiguration As MenuConfiguration = JsonConvert.DeserializeObject(Of MenuConfiguration)(currentMenuStyle.JsonContent)
            If m_simplemenu.MenuConfiguration.IsEquals(currentMenuStyleConfiguration, False) Then
                selectedStyle = currentMenuStyle
                Exit For
            End If
        Next

        presetStylesCombo.DataSource = menuStyles
        presetStylesCombo.DisplayMember = "Name"
        presetStylesCombo.SelectedItem = selectedStyle
    End Sub

    Private Sub presetStylesCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles presetStylesCombo.SelectedIndexChanged
        If m_init = True Or IsNothing(presetStylesCombo.SelectedItem) = True Then Exit Sub

        Dim currentSelectedStyle As MenuStyle = CType(presetStylesCombo.SelectedItem, MenuStyle)
        If String.IsNullOrEmpty(currentSelectedStyle.Name) = True Then
            Exit Sub
        End If

        ' Picking the blank entry leaves the menu as it is, even after earlier previews.
        Dim presetStyleApplier As New PresetStyleApplier

        ' Each preview starts from the snapshot, so choosing style A then B gives B alone, not B
        ' layered on A.
        ' Links are left out of JSON, so the items get back the ones they had.
        Dim replaced As MenuConfiguration = m_simplemenu.MenuConfiguration
        m_simplemenu.MenuConfiguration = JsonConvert.DeserializeObject(Of MenuConfiguration)(m_tmpcontent)
        m_simplemenu.InstanceManager.GetMenuConfigurationManager().RecursiveBranchCopy(m_simplemenu.MenuConfiguration.Elements, replaced.Elements)

        presetStyleApplier.ApplyStyle(m_simplemenu, currentSelectedStyle)

        ' False limits the refresh to a preview, while Cancel passes True.
        m_simplemenu.HasChanged(False)
    End Sub

    ''' <summary>
    ''' The preview is already applied to m_simplemenu, so closing the form keeps it.
    ''' </summary>
    Private Sub ApplySyleButton_Click(sender As Object, e As EventArgs) Handles ApplySyleButton.Click
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Dim replaced As MenuConfiguration = m_simplemenu.MenuConfiguration
        ' The snapshot is restored the same way as in a preview, with the current branches copied
        ' back onto the restored elements.
        m_simplemenu.MenuConfiguration = JsonConvert.DeserializeObject(Of MenuConfiguration)(m_tmpcontent)
        m_simplemenu.InstanceManager.GetMenuConfigurationManager().RecursiveBranchCopy(m_simplemenu.MenuConfiguration.Elements, replaced.Elements)
        m_tmpcontent = ""
        m_simplemenu.HasChanged(True)
        Me.Close()
    End Sub

End Class
