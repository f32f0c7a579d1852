' Hosts a MenuStyleConfigurationUserControl that fills Panel and is loaded from the simple menu.
' The preset button opens FormSelectPresetStyles modally and then reloads the control, because
' that dialog may replace the menu's configuration. Closing calls HasChanged(True). m_init is held
' True while the control is loading.
Imports LMHypKernelWrp10
Imports Newtonsoft.Json

Public Class FormAdvancedMenuStyleConfigurration

    Dim m_init As Boolean = False
    Dim formSelectPresetStyles As FormSelectPresetStyles
    Dim m_simplemenu As OBJSimpleMenu
    Public m_objwrp As CLMObject
    Protected MenuStyleConfiguration As MenuStyleConfigurationUserControl
    Dim m_kernel As CLMKernel ' LMHypKernelWrp10.CLMKernel

#Region "Undo/Redo"
    Private Sub PushUndo()
        m_simplemenu.PushUndo()
    End Sub
#End Region

    Public Sub New(ByRef simplemenu As OBJSimpleMenu)
        m_init = True

        m_simplemenu = simplemenu
        m_kernel = simplemenu.GetKernel()
        InitializeComponent()

        ' The style control is built in code rather than by the designer, and is docked to fill
        ' Panel.
        MenuStyleConfiguration = New MenuStyleConfigurationUserControl

        MenuStyleConfiguration.Dock = DockStyle.Fill

        Panel.Controls.Add(MenuStyleConfiguration)


        InitForm()


        m_objwrp = m_simplemenu.m_objectwrp

        m_init = False

    End Sub

    Private Sub InitForm()

        MenuStyleConfiguration.Load(m_simplemenu)
    End Sub

    Private Sub presetStylesButton_Click(sender As Object, e As EventArgs) Handles presetStylesButton.Click
        formSelectPresetStyles = New FormSelectPresetStyles(m_simplemenu, m_simplemenu.GetKernel())
        formSelectPresetStyles.ShowDialog()
        formSelectPresetStyles.Dispose()


        ' The preset dialog may have assigned a new MenuConfiguration, so the control is loaded
        ' again to show it.
        m_init = True

        InitForm()

        m_init = False

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
        ' Regeneration runs after Close, and with True, so every instance of the menu is updated.
        RegenerateObject(True)
    End Sub

    Private Sub RegenerateObject(Optional updateAllInstances As Boolean = False)
        m_simplemenu.HasChanged(updateAllInstances)
    End Sub

End Class
