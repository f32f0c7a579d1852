Imports LMHypKernelWrp10
Imports LMSimpleMenu
Imports LMWebCreatorKernelRes10.UC

''' <summary>
''' Plays the host's part: the page's objects, the page itself and the selected object's tabs.
''' </summary>
Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' The page whose objects the form lists, draws and edits; it is made first in the constructor
    ''' because the title and the kernel's events come from it.
    ''' </summary>
    Private ReadOnly m_page As Page
    ''' <summary>
    ''' Row i shows Objects(i); Selected and Command_Click depend on list rows and Objects sharing
    ''' the same order.
    ''' </summary>
    Private ReadOnly m_list As New ListBox With {.Dock = DockStyle.Left, .Width = 190, .IntegralHeight = False}
    Private ReadOnly m_view As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.White, .AutoScroll = True}
    ''' <summary>
    ''' Holds the menu tab, the host's four tabs and the property grid; ShowSelected hides it while
    ''' no object is selected.
    ''' </summary>
    Private ReadOnly m_side As New FlowLayoutPanel With {.Dock = DockStyle.Right, .Width = 330, .FlowDirection = FlowDirection.TopDown,
                                                         .WrapContents = False, .AutoScroll = True}
    Private ReadOnly m_status As New Label With {.Dock = DockStyle.Bottom, .Height = 20}
    Private ReadOnly m_optionsTab As New TabHostOptions("Options")
    Private ReadOnly m_positionTab As New TabHostPosition()
    Private ReadOnly m_rollOverTab As New TabHostOptions("Rollover")
    Private ReadOnly m_actionsTab As New TabHostOptions("Actions")
    Private ReadOnly m_grid As New PropertyGrid With {.Size = New Size(310, 260), .ToolbarVisible = False}
    ''' <summary>
    ''' Each tick calls RefreshPage, which repaints the view and rebuilds the list only when an
    ''' object's name or instance has changed.
    ''' </summary>
    Private ReadOnly m_timer As New Timer With {.Interval = 700}
    ''' <summary>
    ''' Created on the first selection and then reused through Reset for each later one.
    ''' </summary>
    Private m_menuTab As TabSimpleMenu

    Public Sub New(scenePath As String)
        m_page = New Page(scenePath)
        Text = "Example host - " & m_page.Kernel.ScnPath
        ClientSize = New Size(1240, 720)

        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}
        For Each caption In {"Insert", "Copy", "Paste", "Delete", "Undo", "Save", "Export"}
            ' Command_Click chooses the command by the button's Name, so Name must match the
            ' caption.
            Dim button As New Button With {.Text = caption, .Name = caption, .Width = 80}
            AddHandler button.Click, AddressOf Command_Click
            bar.Controls.Add(button)
        Next
        m_side.Controls.AddRange(New Control() {m_optionsTab, m_positionTab, m_rollOverTab, m_actionsTab, m_grid})
        Controls.AddRange(New Control() {m_view, m_list, m_side, bar, m_status})

        AddHandler m_list.SelectedIndexChanged, Sub() ShowSelected()
        AddHandler m_view.Paint, AddressOf View_Paint
        AddHandler m_positionTab.SizeChanged, Sub() RefreshPage()
        AddHandler m_page.Kernel.PropertyChanged, Sub() RefreshPage()
        AddHandler m_timer.Tick, Sub() RefreshPage()
        m_timer.Start()
        RefreshPage()
        ' Setting SelectedIndex raises SelectedIndexChanged, which already calls ShowSelected; the
        ' call after it covers an empty page and hides the side panel.
        If m_page.Objects.Any() Then m_list.SelectedIndex = 0
        ShowSelected()
    End Sub

    Private ReadOnly Property Selected As CLMObject
        Get
            ' Returns Nothing when no row is selected (-1) or when the row's index is past the end
            ' of Objects.
            If m_list.SelectedIndex < 0 OrElse m_list.SelectedIndex >= m_page.Objects.Count Then Return Nothing
            Return m_page.Objects(m_list.SelectedIndex)
        End Get
    End Property

    Private Sub Command_Click(sender As Object, e As EventArgs)
        ' Only Insert and Paste set this; after the refresh, the new object's row is selected.
        Dim objwrp As CLMObject = Nothing
        Select Case CType(sender, Button).Name
            Case "Insert"
                objwrp = m_page.Insert()
            Case "Copy"
                ' Copy only remembers the object; Paste builds a new one from it and returns
                ' Nothing if nothing was copied.
                m_page.Copied = Selected
            Case "Paste"
                objwrp = m_page.Paste()
            Case "Delete"
                If Selected IsNot Nothing Then m_page.Delete(Selected)
            Case "Undo"
                m_page.Kernel.Undo()
            Case "Save"
                m_page.Save()
                m_status.Text = "Saved " & Path.Combine(m_page.Kernel.ScnPath, Page.PageFileName)
            Case "Export"
                m_status.Text = "Exported " & m_page.Export()
        End Select
        ' The list must be rebuilt first, because a newly created object has no row until then.
        RefreshPage()
        If objwrp IsNot Nothing Then m_list.SelectedIndex = m_page.Objects.IndexOf(objwrp)
        ShowSelected()
    End Sub

    ''' <summary>
    ''' The selected object sets up its tabs: the plug-in's own, then the host's.
    ''' </summary>
    Private Sub ShowSelected()
        Dim objwrp = Selected
        m_side.Visible = objwrp IsNot Nothing
        If objwrp Is Nothing Then Return
        Dim obj = Page.Menu(objwrp)
        If m_menuTab Is Nothing Then
            m_menuTab = New TabSimpleMenu(obj, objwrp)
            m_side.Controls.Add(m_menuTab)
            ' Index 0 places the plug-in's menu tab above the host's tabs in the top-down flow.
            m_side.Controls.SetChildIndex(m_menuTab, 0)
        End If
        m_menuTab.Reset(obj, objwrp)
        obj.SetTabOptions(m_optionsTab)
        obj.SetTabPosition(m_positionTab)
        obj.SetTabRollOver(m_rollOverTab)
        obj.SetTabActions(m_actionsTab)
        m_grid.SelectedObject = obj.GetPropertyClass()
        m_status.Text = "Preview: " & obj.PreviewPath
    End Sub

    Private Sub RefreshPage()
        Dim texts = m_page.Objects.Select(Function(o) o.Name & " - " & Page.Menu(o).MenuInstance.Name).ToList()
        ' Rebuilding only on a change keeps timer ticks from resetting the selection; with 3 rows,
        ' row 2 selected and one object deleted, Min(2, 1) selects row 1, and an empty list gives
        ' -1.
        If Not texts.SequenceEqual(m_list.Items.Cast(Of String)()) Then
            Dim index = m_list.SelectedIndex
            m_list.BeginUpdate()
            m_list.Items.Clear()
            m_list.Items.AddRange(texts.ToArray())
            m_list.SelectedIndex = Math.Min(index, m_list.Items.Count - 1)
            m_list.EndUpdate()
        End If
        ' Always repaints, since a new place or size from the position tab changes no list text.
        m_view.Invalidate()
    End Sub

    ''' <summary>
    ''' The page: each object as a frame at its place and size.
    ''' </summary>
    Private Sub View_Paint(sender As Object, e As PaintEventArgs)
        For Each o In m_page.Objects
            ' The frame uses the wrapper's own X, Y, Width and Height, in the panel's coordinates.
            Dim frame As New Rectangle(o.X, o.Y, o.Width, o.Height)
            Using pen As New Pen(If(o Is Selected, Color.OrangeRed, Color.SteelBlue), 2)
                e.Graphics.DrawRectangle(pen, frame)
            End Using
            ' The caption is drawn 4 pixels inside the frame's top-left corner.
            TextRenderer.DrawText(e.Graphics, o.Name & " (" & Page.Menu(o).MenuInstance.Name & ")", Font, New Point(o.X + 4, o.Y + 4), Color.Black)
        Next
    End Sub
End Class

Public Module Program
    <STAThread>
    Public Sub Main(args As String())
        Application.EnableVisualStyles()
        ' The first argument names the scene folder; without one, "scene" is used, and Page
        ' creates the folder if it is missing.
        Application.Run(New MainForm(If(args.Length > 0, args(0), "scene")))
    End Sub
End Module
