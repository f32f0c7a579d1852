' Drives a tab that lists the menu object's instances in a combo box, with buttons to create,
' rename, delete, reset or configure them. Most handlers return early until m_blnInitDone is set.
' Only Init sets it, so Reset must run after construction. The flag is cleared while the combo is
' refilled, so the selection change this causes does not switch instances. Creating, resetting,
' switching and replacing the element configuration push an undo step first. Creating and
' switching also notify the kernel and regenerate the object.
Imports LMWebCreatorKernelRes10.UC
Imports System.Resources
Partial Public Class TabSimpleMenu
    Public m_objwrp As LMHypKernelWrp10.CLMObject
    Public m_simplemenu As OBJSimpleMenu
    Public m_kernel As LMHypKernelWrp10.CLMKernel
    Public lang As String
    Public slang As String
    ''' <summary>
    ''' Guards the event handlers. It is false from construction until Init runs, and false again
    ''' during each refill of the combo.
    ''' </summary>
    Private m_blnInitDone As Boolean = False
    ''' <summary>
    ''' Looks up UI strings from the LMSimpleMenu.strings resources in this assembly, using the
    ''' current UI culture.
    ''' </summary>
    Private m_ResMan As New System.Resources.ResourceManager("LMSimpleMenu.strings", Me.GetType().Assembly)

    ''' <summary>
    ''' Stores the menu object and its wrapper, and reads the kernel and the application language.
    ''' It does not fill the tab; Reset does that.
    ''' </summary>
    Sub New(ByVal objmanage As OBJSimpleMenu, ByVal obj As LMHypKernelWrp10.CLMObject)
        m_simplemenu = objmanage
        m_objwrp = obj
        Dim ss() As String
        Dim sx As String
        m_objwrp.GetKernel(m_kernel)
        m_kernel.GetAppliactionLanguage(sx)
        ' Splits on the hyphen, so "fr-FR" gives lang "fr" and slang "FR".
        ss = sx.Split(New Char() {"-"c})
        lang = ss(0)
        slang = ss(1)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not m_kernel.isjQueryMobileVersion() Then
            PanelName.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Rebinds the tab to a menu object and refills it. The flag is cleared first so the handlers
    ''' stay idle during the refill.
    ''' </summary>
    Public Sub Reset(ByVal objmanage As OBJSimpleMenu, ByVal obj As LMHypKernelWrp10.CLMObject)
        m_blnInitDone = False
        m_simplemenu = objmanage
        m_objwrp = obj
        Init()

    End Sub

    Private Sub Init()
        FillTab()
        m_blnInitDone = True
    End Sub

    Private Sub FillTab()
        FillInstanceCombo()
        EnsureControlsEnabledDisabled()
    End Sub

    ''' <summary>
    ''' Builds one view model per available instance and selects the current instance. The instance
    ''' named BidonInstanceName gets an empty caption and goes first. For example, instances A and B
    ''' plus placeholder X give the entries [blank, A, B]. If no name matches the current instance,
    ''' SelectedItem is set to Nothing.
    ''' </summary>
    Private Sub FillInstanceCombo()
        Dim sName As String
        Dim sValue As String
        Dim CurrentInstanceName As String = m_simplemenu.MenuInstance.Name
        Dim inst As InstanceViewModel
        Dim instances As New List(Of InstanceViewModel)()
        Dim selectedInst As InstanceViewModel = Nothing
        For Each instname In m_simplemenu.InstanceManager.GetAvailableInstance(False)
            sName = If(m_simplemenu.InstanceManager.BidonInstanceName = instname, "", instname)
            sValue = instname
            inst = New InstanceViewModel(sName, sValue)
            If (m_simplemenu.InstanceManager.BidonInstanceName = instname) Then
                instances.Insert(0, inst)
            Else
                instances.Add(inst)
            End If
            If (CurrentInstanceName = instname) Then
                selectedInst = inst
            End If
        Next

        instanceCombo.DataSource = instances
        instanceCombo.DisplayMember = "InstanceName"
        instanceCombo.ValueMember = "InstanceValue"
        instanceCombo.SelectedItem = selectedInst
    End Sub

    Private Sub RenameBtn_Click(sender As Object, e As EventArgs) Handles renameBtn.Click
        If Not m_blnInitDone Then Return
        Try
            Dim newname As String = ""
            Dim instancename = m_simplemenu.MenuInstance.Name
            Dim listOfInstances As IList(Of String) = m_simplemenu.InstanceManager.GetAvailableInstance(False)

            ' The current name is removed before the duplicate check, so submitting it unchanged
            ' is not reported as "already exists".
            listOfInstances.Remove(instancename)
            newname = InputBox(m_ResMan.GetString("RES_ENTER_NEWMENUNAME"), m_ResMan.GetString("RES_NEWMENUNAME"), instancename)

            'could use "String.IsNullOrEmpty", but I don't want perform
            'button clicks when the textbox is blank...
            If newname = "" Or instancename = newname Then
                ' An exception with an empty message means a silent cancel: the catch block shows
                ' nothing for it. InputBox returns an empty string when the user cancels.
                Throw New Exception("")
            End If
            If listOfInstances.Contains(newname) Then
                Throw New Exception(m_ResMan.GetString("RES_MENU_NAME_ALREADY_EXIST"))
            End If

            m_simplemenu.InstanceManager.RenameInstance(instancename, newname)
            ' The flag is cleared so the SelectedIndexChanged event raised by the refill does not
            ' run a switch to another instance.
            m_blnInitDone = False
            FillInstanceCombo()
            m_blnInitDone = True
        Catch ex As Exception
            If ex.Message <> String.Empty Then
                MessageBox.Show(ex.Message, m_ResMan.GetString("RES_ENTER_VALIDMENUNAME"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Sub

    Private Sub NewButton_Click(sender As Object, e As EventArgs) Handles newBtn.Click
        If Not m_blnInitDone Then Return
        Dim newname As String = ""
        Dim creating As Boolean = False
        Try
            Dim listOfInstances As IList(Of String) = m_simplemenu.InstanceManager.GetAvailableInstance(False)

            newname = InputBox(m_ResMan.GetString("RES_ENTER_NEWMENUNAME"), m_ResMan.GetString("RES_NEWMENUNAME"), "")

            If newname = "" Then
                Throw New Exception("")
            End If
            If listOfInstances.Contains(newname) Then
                Throw New Exception(m_ResMan.GetString("RES_MENU_NAME_ALREADY_EXIST"))
            End If

            ' The undo step is pushed before the instance exists, so the creation itself can be
            ' undone.
            m_simplemenu.PushUndo()
            creating = True
            m_simplemenu.InstanceManager.CreateInstance(newname, m_simplemenu)
            m_blnInitDone = False
            FillInstanceCombo()
            m_blnInitDone = True

            'In case of drop down menu, there is difference between creating a brand new page and creating a new instance when the page already exists
            RegenerateObject()
        Catch ex As Exception
            If ex.Message <> String.Empty Then
                MessageBox.Show(ex.Message, m_ResMan.GetString("RES_ENTER_VALIDMENUNAME"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' creating is true only once CreateInstance has been reached. A later failure that
                ' has a message deletes that new instance. A failure with an empty message leaves
                ' it in place.
                If creating AndAlso (newname <> "") Then
                    m_simplemenu.InstanceManager.DeleteInstance(newname)
                End If
            End If
        Finally
            ' Runs on every path, including cancel, so the button states always match the
            ' refreshed combo.
            EnsureControlsEnabledDisabled()
        End Try
    End Sub

    ''' <summary>
    ''' Buttons that act on an instance are enabled only when three things hold: a value is
    ''' selected, it is not the BidonInstanceName placeholder, and the manager lists at least one
    ''' instance.
    ''' </summary>
    Private Sub EnsureControlsEnabledDisabled()
        Dim listOfInstances As IList(Of String) = m_simplemenu.InstanceManager.GetAvailableInstance(False)
        ' SelectedValue is Nothing when the combo has no selection, which leaves enable false.
        Dim currentInstance As String = CStr(instanceCombo.SelectedValue)
        Dim BidonInstanceName = m_simplemenu.InstanceManager.BidonInstanceName

        Dim enable As Boolean = (currentInstance IsNot Nothing AndAlso currentInstance <> BidonInstanceName AndAlso listOfInstances.Any())
        ConfigureStyleButton.Enabled = enable
        ConfigureElementsButton.Enabled = enable
        renameBtn.Enabled = enable
        ResetStyleBtn.Enabled = enable
        DeleteButton.Enabled = enable
    End Sub

    Private Sub ResetStyleBtn_Click(sender As Object, e As EventArgs) Handles ResetStyleBtn.Click
        If Not m_blnInitDone Then Return
        Dim result As DialogResult = MessageBox.Show(m_ResMan.GetString("RES_SURE_RESET_STYLE") & " '" & m_simplemenu.MenuInstance.Name & "' ?", m_ResMan.GetString("RES_RESET_MENU_STYLE"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            ' The reset runs only on Yes and only when the combo has a selection. The undo step is
            ' pushed before ResetInstance.
            If instanceCombo.SelectedIndex >= 0 Then
                m_simplemenu.PushUndo()
                m_simplemenu.InstanceManager.ResetInstance(instanceCombo.SelectedItem.ToString())
                m_blnInitDone = False
                FillInstanceCombo()
                m_blnInitDone = True
                EnsureControlsEnabledDisabled()
            End If
        End If
    End Sub
    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        If Not m_blnInitDone Then Return
        Dim result As DialogResult = MessageBox.Show(String.Format(m_ResMan.GetString("RES_SUREDELETE"), m_simplemenu.MenuInstance.Name), m_ResMan.GetString("RES_DELETEMENU"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            If instanceCombo.SelectedIndex >= 0 Then
                m_simplemenu.InstanceManager.DeleteInstance(instanceCombo.SelectedItem.ToString())
                ' The menu is marked changed after the delete, and then the combo and button
                ' states are rebuilt.
                m_simplemenu.HasChanged(True)
                m_blnInitDone = False
                FillInstanceCombo()
                m_blnInitDone = True
                EnsureControlsEnabledDisabled()
            End If
        End If
    End Sub

    Private Sub instanceCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles instanceCombo.SelectedIndexChanged
        If Not m_blnInitDone Then Return
        Dim instancename As String
        instancename = instanceCombo.SelectedItem.ToString()
        ' The switch runs only when the chosen name differs from the current instance, so
        ' reselecting the same entry does nothing.
        If (instancename <> m_simplemenu.MenuInstance.Name) Then
            m_simplemenu.PushUndo()
            m_simplemenu.InstanceManager.SwitchInstanceForElement(instancename, m_simplemenu)

            'In case of drop down menu, there is difference between creating a brand new page and creating a new instance when the page already exists
            RegenerateObject()
            EnsureControlsEnabledDisabled()
        End If
    End Sub

    Private Sub RegenerateObject()
        ' Notifies the kernel of property and size changes under the object's name before the menu
        ' object rebuilds itself.
        m_kernel.ReflectPropertyChange(m_simplemenu.ObjectName)
        m_kernel.ReflectSizeChange(m_simplemenu.ObjectName)
        m_simplemenu.ReGenerate()
    End Sub

    Private Sub ConfigureElementsButton_Click(sender As Object, e As EventArgs) Handles ConfigureElementsButton.Click
        Dim dlg As New FormAdvancedMenuConfiguration(m_simplemenu)
        Dim result As DialogResult = dlg.ShowDialog()
        ' Only a Yes result replaces the configuration. The undo step is pushed before the old
        ' configuration is overwritten.
        If result = System.Windows.Forms.DialogResult.Yes Then
            m_simplemenu.PushUndo()
            m_simplemenu.MenuConfiguration = dlg.GetMenuConfiguration()
            m_simplemenu.HasChanged(True)
        End If
        ' The dialog is disposed whether or not its result was Yes.
        dlg.Dispose()
    End Sub

    Private Sub ConfigureStyleButton_Click(sender As Object, e As EventArgs) Handles ConfigureStyleButton.Click
        Dim dlg As New FormAdvancedMenuStyleConfigurration(m_simplemenu)
        Dim result As DialogResult = dlg.ShowDialog()
        ' A Yes result from the style dialog only marks the menu changed; no undo step is pushed
        ' here.
        If result = System.Windows.Forms.DialogResult.Yes Then
            m_simplemenu.HasChanged(True)
        End If
        dlg.Dispose()
    End Sub

End Class
