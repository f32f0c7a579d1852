' A list editor for one level of menu elements, shown as a list box of names kept in step with the
' Elements list it shares with its creator. Add, remove and move buttons change both lists, and
' EnsureButtonsEnabledDisabled re-runs after each change to gate the buttons by selection
' position. Selection changes, additions and removals are reported through events tagged with
' UserControlIndex. m_btnInit is raised around code that fills or renames list items so those
' selection changes raise no ElementSelected.
Imports LMSimpleMenu.Model

Public Class MenuLevelConfigurationUserControl
    Public Event ElementSelected(senderIndex As Integer, ByRef element As MenuElement)
    Public Event ElementRemoved(senderIndex As Integer, ByRef element As MenuElement)
    Public Event ElementAdded(senderIndex As Integer, ByRef element As MenuElement)

    Public ReadOnly Elements As New List(Of MenuElement)
    Public ObjectName As String
    Public ReadOnly UserControlIndex As Integer ' index of the usercontrol on the form
    ''' <summary>
    ''' Set while the list is filled or an item is renamed, so that those changes to the selection
    ''' do not raise ElementSelected.
    ''' </summary>
    Dim m_btnInit As Boolean = False
    Public Kernel As LMHypKernelWrp10.CLMKernel

    ''' <summary>
    ''' Elements is set to the caller's list rather than a copy, so every add, remove or move made
    ''' here is visible to the owner of that list.
    ''' </summary>
    Public Sub New(controlIndex As Integer, ByRef _elements As List(Of MenuElement))
        InitializeComponent()
        Elements = _elements
        UserControlIndex = controlIndex
        ' The index is appended to the group caption; index 2 gives "<caption>-2".
        ElementsCroupBox.Text = ElementsCroupBox.Text + "-" + controlIndex.ToString()

    End Sub
    Private Sub FormConfigureMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The first fill is wrapped in m_btnInit so that restoring a selection raises no
        ' ElementSelected.
        m_btnInit = True
        Init()
        m_btnInit = False
    End Sub

    ''' <summary>
    ''' Writes the selected element's current Name back into its list row; replacing an item can
    ''' move the selection, hence the m_btnInit guard.
    ''' </summary>
    Public Sub CurrentElementChanged()
        m_btnInit = True
        Dim index As Integer = LevelList.SelectedIndex
        If index >= 0 And index < Elements.Count Then
            LevelList.Items(index) = Elements(index).Name
        End If
        m_btnInit = False
    End Sub

    Private Sub Init()

        FillMenuLevel()
        EnsureButtonsEnabledDisabled()
    End Sub
    ''' <summary>
    ''' Sets no m_btnInit, so selecting row 0 here raises ElementSelected whenever the selection
    ''' actually changes.
    ''' </summary>
    Public Sub SetFirstItemAsSelected()
        If LevelList.Items.Count > 0 Then
            LevelList.SelectedIndex = 0
        End If
        EnsureButtonsEnabledDisabled()
    End Sub

    ''' <summary>
    ''' Rebuilds every row from Elements and restores the prior index when it still fits. It sets no
    ''' m_btnInit itself, so selection changes it makes outside Load reach the selection handler.
    ''' </summary>
    Private Sub FillMenuLevel()

        Dim idx As Integer = LevelList.SelectedIndex

        LevelList.Items.Clear()
        For Each el As MenuElement In Elements
            LevelList.Items.Add(el.Name)
        Next
        If idx >= 0 And idx < LevelList.Items.Count Then
            LevelList.SelectedIndex = idx
        End If
        EnsureButtonsEnabledDisabled()
    End Sub


    Private Function GenerateElementId(index As Integer) As String
        Dim generatedString As String = ""
        Using cryptoProvider As New System.Security.Cryptography.RNGCryptoServiceProvider()
            Dim byteArray As Byte() = New Byte(5) {}
            cryptoProvider.GetBytes(byteArray)
            generatedString = "@ObjectName@_MenuItem" & (index + 1).ToString() & "_" & BitConverter.ToString(byteArray).Replace("-", "_")
        End Using
        Return generatedString
    End Function

    Private Sub AddElementLevel()
        ' The default name and the ID both number from Items.Count, so with three rows the new
        ' element is "Element 4".
        Dim idx As Integer = LevelList.Items.Count
        Dim el As New MenuElement("Element " & (idx + 1).ToString())
        el.ID = GenerateElementId(idx)
        el.Branch = New LMHypKernelWrp10.CLMBranch()
        el.Branch.SetKernel(Kernel)
        el.Branch.SetForceRoot(True)
        Elements.Add(el)
        LevelList.Items.Add(el.Name)

        EnsureButtonsEnabledDisabled()

        ' With no prior selection, row 0 gets selected, which raises ElementSelected. ElementAdded
        ' then carries the selected element, not necessarily the one just appended.
        If LevelList.SelectedIndex = -1 Then LevelList.SelectedIndex = 0
        Dim current As MenuElement = Elements(LevelList.SelectedIndex)
        RaiseEvent ElementAdded(UserControlIndex, current)
    End Sub

    Private Sub RemoveElementLevel()
        Dim idx As Integer = LevelList.SelectedIndex
        If LevelList.SelectedIndex = -1 Then Return
        ' Elements and the list rows are removed at the same index so the two stay aligned.
        Elements.RemoveAt(LevelList.SelectedIndex)
        LevelList.Items.RemoveAt(LevelList.SelectedIndex)
        ' The same position stays selected if a row still exists there, otherwise the last one;
        ' removing row 2 of three selects row 1.
        If idx < LevelList.Items.Count Then
            LevelList.SelectedIndex = idx
        ElseIf LevelList.Items.Count > 0 Then
            LevelList.SelectedIndex = LevelList.Items.Count - 1
        End If

        EnsureButtonsEnabledDisabled()
        Dim element As MenuElement = Nothing
        ' Nothing is passed when the list became empty.
        If LevelList.SelectedIndex <> -1 Then element = Elements(LevelList.SelectedIndex)
        RaiseEvent ElementRemoved(UserControlIndex, element)
    End Sub

    Private Sub LevelAddBtn_Click(sender As Object, e As EventArgs) Handles LevelAddBtn.Click
        AddElementLevel()
        ' new level added ensure the buttons enabled/disabled status
    End Sub
    Private Sub LevelRemoveBtn_Click(sender As Object, e As EventArgs) Handles LevelRemoveBtn.Click
        RemoveElementLevel()
        ' Rebuilds the rows after removal.
        FillMenuLevel()
        ' we removed the level ensure the buttons enabled/disabled status
    End Sub

    ''' <summary>
    ''' With a single row selected, Remove is enabled while both move buttons are off.
    ''' </summary>
    Private Sub EnsureButtonsEnabledDisabled()

        LevelAddBtn.Enabled = True
        If LevelList.SelectedIndex = -1 Then
            LevelRemoveBtn.Enabled = False
            LevelMoveUpBtn.Enabled = False
            LevelMoveDownBtn.Enabled = False
        Else
            LevelRemoveBtn.Enabled = True
            If LevelList.SelectedIndex = 0 Then
                LevelMoveUpBtn.Enabled = False
            Else : LevelMoveUpBtn.Enabled = True
            End If
            If LevelList.SelectedIndex = LevelList.Items.Count - 1 Then
                LevelMoveDownBtn.Enabled = False
            Else
                LevelMoveDownBtn.Enabled = True
            End If
        End If
    End Sub

    Private Sub MoveUpLevelItem(index As Integer)
        Dim idx As Integer = LevelList.SelectedIndex
        If Not Elements.CanMoveUp(idx) Then Return
        Elements.MoveUp(idx)
        ' Elements is already reordered here, so this selection change reports the moved element
        ' before FillMenuLevel refreshes the row texts; moving row 2 up leaves row 1 selected.
        LevelList.SelectedIndex = LevelList.SelectedIndex - 1
        FillMenuLevel()
        ' ensuring buttons enabled/disabled state
    End Sub

    Private Sub MoveDownLevelItem(index As Integer)
        Dim idx As Integer = LevelList.SelectedIndex
        If Not Elements.CanMoveDown(idx) Then Return
        Elements.MoveDown(idx)
        LevelList.SelectedIndex = LevelList.SelectedIndex + 1
        FillMenuLevel()
        ' ensuring buttons enabled/disabled state
    End Sub

    Private Sub LevelMoveUpBtn_Click(sender As Object, e As EventArgs) Handles LevelMoveUpBtn.Click
        MoveUpLevelItem(LevelList.SelectedIndex)

    End Sub

    Private Sub LevelMoveDownBtn_Click(sender As Object, e As EventArgs) Handles LevelMoveDownBtn.Click
        MoveDownLevelItem(LevelList.SelectedIndex)

    End Sub

    Private Sub LevelList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LevelList.SelectedIndexChanged
        If m_btnInit Then Return
        Dim el As MenuElement = Nothing
        ' An empty selection is reported as Nothing.
        If Not LevelList.SelectedIndex = -1 Then el = Elements(LevelList.SelectedIndex)
        RaiseEvent ElementSelected(UserControlIndex, el)
        EnsureButtonsEnabledDisabled()
    End Sub


End Class
