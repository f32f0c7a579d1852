' Edits a working copy of a simple menu's element tree, shown as one level control per depth in
' MenuConfigFlowLayoutPanel. The constructor clones the configuration through JSON and gives every
' element a fresh CLMBranch copied from the original, so edits land on the copy. The caller reads
' the copy through GetMenuConfiguration after Save closes the form with DialogResult.Yes.
' Selecting an element trims the deeper levels and appends one for its children. currentElement
' and currentMenuLevelConfigurationsUserControl track what the editing pane shows and which level
' control to notify when the title changes.
Imports LMHypKernelWrp10
Imports LMSimpleMenu.Model
Imports Newtonsoft.Json

Public Class FormAdvancedMenuConfiguration

    Dim kernel As CLMKernel  ' LMHypKernelWrp10.CLMKernel
    Dim objectName As String
    ''' <summary>
    ''' Working copy that every level control and the editing pane modify; the simple menu's own
    ''' configuration is not touched by this form.
    ''' </summary>
    Dim menuConfiguration As MenuConfiguration
    Dim currentElement As MenuElement
    Dim currentMenuLevelConfigurationsUserControl As MenuLevelConfigurationUserControl

    Public Sub New(ByRef simplemenu As OBJSimpleMenu)
        Dim serializedMenuConfiguration = JsonConvert.SerializeObject(simplemenu.MenuConfiguration)
        menuConfiguration = JsonConvert.DeserializeObject(Of MenuConfiguration)(serializedMenuConfiguration)
        ' Both trees come from the same JSON round trip, so they have the same shape and can be
        ' paired by index.
        RecursiveBranchCopy(menuConfiguration.Elements, simplemenu.MenuConfiguration.Elements)
        kernel = simplemenu.GetKernel()
        objectName = simplemenu.ObjectName
        InitializeComponent()
        AddHandler editBtn.Click, AddressOf editBtn_Click
    End Sub

    ''' <summary>
    ''' Walks the two trees in parallel and matches elements by position: elements(i) gets a new
    ''' CLMBranch filled from elementsToCopy(i). It then recurses into the children. The caller must
    ''' pass lists of the same shape, and elementsToCopy must hold at least as many items as
    ''' elements at every level. An empty source list ends that branch of the recursion.
    ''' </summary>
    Private Sub RecursiveBranchCopy(ByRef elements As List(Of MenuElement), ByRef elementsToCopy As List(Of MenuElement))
        If Not elementsToCopy.Any() Then
            Exit Sub
        End If
        For i = 0 To elements.Count - 1
            elements(i).Branch = New CLMBranch
            elementsToCopy(i).Branch.CopyTo(elements(i).Branch)
            RecursiveBranchCopy(elements(i).Children, elementsToCopy(i).Children)
        Next
    End Sub

    Public Function GetMenuConfiguration() As MenuConfiguration
        Return menuConfiguration

    End Function

    Private Sub saveBtn_Click(sender As System.Object, e As System.EventArgs) Handles saveBtn.Click
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub FormConfigureMenu_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Init()
    End Sub

    Private Sub Init()
        ' The panel is empty at this point, so the top-level control gets level 0. With no element
        ' selected yet, the editing pane starts hidden.
        AddMenuLevelConfigurationsUserControl(menuConfiguration.Elements)
        InitializeEditingPane()
        Dim firstLevelUserControl As MenuLevelConfigurationUserControl = CType(MenuConfigFlowLayoutPanel.Controls(0), MenuLevelConfigurationUserControl)
        firstLevelUserControl.SetFirstItemAsSelected()

    End Sub

    ''' <summary>
    ''' The new control's level is its position in the panel. The event handlers use the senderIndex
    ''' they receive to look the control up again at that position. Example: with levels 0 and 1
    ''' shown, the next control becomes level 2.
    ''' </summary>
    Protected Sub AddMenuLevelConfigurationsUserControl(ByRef elements As List(Of MenuElement))
        Dim menuLevel As Integer
        MenuConfigFlowLayoutPanel.SuspendLayout()
        menuLevel = MenuConfigFlowLayoutPanel.Controls.Count
        Dim newMenuLevelConfigurationsUserControl As New MenuLevelConfigurationUserControl(menuLevel, elements)
        newMenuLevelConfigurationsUserControl.Kernel = kernel
        newMenuLevelConfigurationsUserControl.ObjectName = objectName
        AddHandler newMenuLevelConfigurationsUserControl.ElementSelected, AddressOf OnMenuElementSelected
        AddHandler newMenuLevelConfigurationsUserControl.ElementRemoved, AddressOf OnMenuElementRemoved
        AddHandler newMenuLevelConfigurationsUserControl.ElementAdded, AddressOf OnMenuElementAdded

        MenuConfigFlowLayoutPanel.Controls.Add(newMenuLevelConfigurationsUserControl)

        MenuConfigFlowLayoutPanel.ResumeLayout()
    End Sub

    ''' <summary>
    ''' A newly added element becomes the one being edited. The levels below the sender are left as
    ''' they are.
    ''' </summary>
    Public Sub OnMenuElementAdded(ByVal senderIndex As Integer, ByRef element As MenuElement)
        currentElement = element
        If senderIndex >= 0 And senderIndex < MenuConfigFlowLayoutPanel.Controls.Count Then
            currentMenuLevelConfigurationsUserControl = CType(MenuConfigFlowLayoutPanel.Controls(senderIndex), MenuLevelConfigurationUserControl)
        End If
        InitializeEditingPane()
    End Sub

    Public Sub OnMenuElementSelected(ByVal senderIndex As Integer, ByRef element As MenuElement)
        currentElement = Nothing
        currentMenuLevelConfigurationsUserControl = Nothing

        If element Is Nothing Then
            Exit Sub
        End If

        If currentElement IsNot Nothing AndAlso currentElement.ID = element.ID Then
            Exit Sub
        End If

        currentElement = element

        ' Example: with 4 levels shown, a selection in level 1 gives itemsToRemove = 4 - 1 - 1 =
        ' 2, which drops levels 2 and 3. Level 2 is then rebuilt from the chosen element's
        ' children. The loop never removes the last remaining control.
        If senderIndex >= 0 And senderIndex < MenuConfigFlowLayoutPanel.Controls.Count Then
            MenuConfigFlowLayoutPanel.SuspendLayout()
            currentMenuLevelConfigurationsUserControl = CType(MenuConfigFlowLayoutPanel.Controls(senderIndex), MenuLevelConfigurationUserControl)
            Dim itemsToRemove As Integer = MenuConfigFlowLayoutPanel.Controls.Count - senderIndex - 1
            If itemsToRemove > 0 And senderIndex + 1 < MenuConfigFlowLayoutPanel.Controls.Count Then
                While itemsToRemove > 0 AndAlso MenuConfigFlowLayoutPanel.Controls.Count > 1
                    MenuConfigFlowLayoutPanel.Controls.RemoveAt(MenuConfigFlowLayoutPanel.Controls.Count - 1)
                    itemsToRemove -= 1
                End While
            End If

            ' This nests inside the outer SuspendLayout, so the panel lays out only once, at the
            ' ResumeLayout below.
            AddMenuLevelConfigurationsUserControl(currentElement.Children)
            MenuConfigFlowLayoutPanel.ResumeLayout()
        End If

        InitializeEditingPane()
    End Sub

    Public Sub OnMenuElementRemoved(ByVal senderIndex As Integer, ByRef element As MenuElement)
        currentElement = Nothing
        If senderIndex >= 0 And senderIndex < MenuConfigFlowLayoutPanel.Controls.Count Then
            currentMenuLevelConfigurationsUserControl = CType(MenuConfigFlowLayoutPanel.Controls(senderIndex), MenuLevelConfigurationUserControl)
        End If

        ' Only when no element comes with the event are the levels below the sender dropped, using
        ' the same count as for a selection. In either case currentElement is cleared, so the pane
        ' is hidden.
        If element Is Nothing Then
            Dim itemsToRemove As Integer = MenuConfigFlowLayoutPanel.Controls.Count - senderIndex - 1
            If itemsToRemove > 0 And senderIndex + 1 < MenuConfigFlowLayoutPanel.Controls.Count Then
                While itemsToRemove > 0 AndAlso MenuConfigFlowLayoutPanel.Controls.Count > 1
                    MenuConfigFlowLayoutPanel.Controls.RemoveAt(MenuConfigFlowLayoutPanel.Controls.Count - 1)
                    itemsToRemove -= 1
                End While
            End If
        End If

        InitializeEditingPane()
    End Sub

    Private Sub InitializeEditingPane()
        ' Clearing txtTitle raises TextChanged, but with no current element the handler writes
        ' nothing.
        If currentElement Is Nothing Then
            txtTitle.Text = ""
            EditItemGroupBox.Visible = False
            Exit Sub
        End If

        EditItemGroupBox.Visible = True
        ' Setting the title raises TextChanged, which writes the same name back and notifies the
        ' level control.
        txtTitle.Text = currentElement.Name
        ' Only the file-name part of the link is shown; for example, "pages/about.html" shows as
        ' "about.html".
        txtLink.Text = IO.Path.GetFileName(currentElement.GetLink())
    End Sub

    ''' <summary>
    ''' Edits the selected item's link in the host's link editor, then shows the new link.
    ''' </summary>
    Private Sub editBtn_Click(sender As Object, e As EventArgs)
        If currentElement Is Nothing Then Exit Sub
        ' Only OK refreshes the pane, so that the link box reads GetLink again.
        If LMWebCreatorKernelRes10.UC.LinkEditorDialog.Edit(currentElement.Branch) = DialogResult.OK Then
            InitializeEditingPane()
        End If
    End Sub

    Private Sub txtTitle_TextChanged(sender As Object, e As EventArgs) Handles txtTitle.TextChanged
        If currentElement IsNot Nothing Then
            ' Runs on every keystroke. The name goes straight into the working copy, and the
            ' owning level control is told to refresh its display of the element.
            currentElement.Name = txtTitle.Text
            currentMenuLevelConfigurationsUserControl.CurrentElementChanged()
        End If
    End Sub
End Class
