' Stand-in for the host's library LMWebCreatorKernelRes10: the host's own controls and dialogs that
' the plug-in places on its screens. The host can't be had; this holds only what the plug-in calls.
Imports LMHypKernelWrp10

Namespace LMWebCreatorKernelRes10

    ''' <summary>
    ''' The host's name and alternative-text editor, a plain panel here.
    ''' </summary>
    Public Class UCManageNameAndAlt
        Inherits UserControl
    End Class

    ''' <summary>
    ''' The palette colour picker: a label and a list of the palette's colour names.
    ''' </summary>
    Public Class UCLibColorCombo
        Inherits UserControl

        Public Event SettingChanged()

        Private ReadOnly m_label As New Label With {.AutoSize = True, .Top = 4}
        Private WithEvents m_combo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList,
                                                         .DrawMode = DrawMode.OwnerDrawFixed}
        Private m_comboOffsetX As Integer

        Public Property CheckBoxTrans As Boolean
        Public Property HideTrans As Boolean
        Public Property NoPalette As Boolean

        Public Sub New()
            m_combo.Items.AddRange(CLMKernel.Palette.Keys.ToArray())
            Controls.Add(m_label)
            Controls.Add(m_combo)
            Height = m_combo.Height + 2
        End Sub

        Public Property LabelOffsetX As Integer
            Get
                Return m_label.Left
            End Get
            Set(value As Integer)
                m_label.Left = value
            End Set
        End Property

        Public Property ComboOffsetX As Integer
            Get
                Return m_comboOffsetX
            End Get
            Set(value As Integer)
                m_comboOffsetX = value
                OnResize(EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' The chosen palette name.
        ''' </summary>
        Public Property Couleur As String
            Get
                Return CStr(m_combo.SelectedItem)
            End Get
            Set(value As String)
                m_combo.SelectedItem = value
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return m_label.Text
            End Get
            Set(value As String)
                m_label.Text = value
            End Set
        End Property

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Dim offset = If(String.IsNullOrEmpty(m_label.Text), 0, m_comboOffsetX)
            m_combo.SetBounds(offset, 0, Math.Max(40, Width - offset), m_combo.Height)
        End Sub

        Private Sub m_combo_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles m_combo.SelectionChangeCommitted
            RaiseEvent SettingChanged()
        End Sub

        Private Sub m_combo_DrawItem(sender As Object, e As DrawItemEventArgs) Handles m_combo.DrawItem
            e.DrawBackground()
            If e.Index < 0 Then Return
            Dim name = CStr(m_combo.Items(e.Index))
            Dim entry = CLMKernel.Palette(name)
            Using brush As New SolidBrush(Color.FromArgb(CInt(entry(3) * 255), CInt(entry(0)), CInt(entry(1)), CInt(entry(2))))
                e.Graphics.FillRectangle(brush, e.Bounds.X + 2, e.Bounds.Y + 2, 16, e.Bounds.Height - 4)
            End Using
            e.Graphics.DrawRectangle(Pens.Gray, e.Bounds.X + 2, e.Bounds.Y + 2, 16, e.Bounds.Height - 4)
            TextRenderer.DrawText(e.Graphics, name, e.Font, New Point(e.Bounds.X + 22, e.Bounds.Y + 1), e.ForeColor)
        End Sub
    End Class

End Namespace

Namespace LMWebCreatorKernelRes10.UC

    ''' <summary>
    ''' Stands for the host's link editor: edits a link's target, title and browser window.
    ''' </summary>
    Public Class LinkEditorDialog
        Inherits Form

        Private ReadOnly m_link As New TextBox With {.Left = 110, .Top = 12, .Width = 260}
        Private ReadOnly m_title As New TextBox With {.Left = 110, .Top = 42, .Width = 260}
        Private ReadOnly m_window As New TextBox With {.Left = 110, .Top = 72, .Width = 260}

        Public Sub New(branch As CLMBranch)
            Text = "Link"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(390, 145)
            m_link.Text = branch.LinkTo
            m_title.Text = branch.Title
            m_window.Text = branch.BrowserWindowName
            Dim ok As New Button With {.Text = "OK", .Left = 214, .Top = 108, .DialogResult = DialogResult.OK}
            Dim cancel As New Button With {.Text = "Cancel", .Left = 295, .Top = 108, .DialogResult = DialogResult.Cancel}
            Controls.AddRange(New Control() {
                New Label With {.Text = "Link to", .Left = 12, .Top = 15, .AutoSize = True}, m_link,
                New Label With {.Text = "Title", .Left = 12, .Top = 45, .AutoSize = True}, m_title,
                New Label With {.Text = "Window", .Left = 12, .Top = 75, .AutoSize = True}, m_window, ok, cancel})
            AcceptButton = ok
            CancelButton = cancel
        End Sub

        ''' <summary>
        ''' Opens the editor on the branch and, on OK, stores what was typed.
        ''' </summary>
        Public Shared Function Edit(branch As CLMBranch) As DialogResult
            Using dialog As New LinkEditorDialog(branch)
                Dim result = dialog.ShowDialog()
                If result = DialogResult.OK Then
                    branch.LinkTo = dialog.m_link.Text
                    branch.Title = dialog.m_title.Text
                    branch.BrowserWindowName = dialog.m_window.Text
                End If
                Return result
            End Using
        End Function
    End Class

End Namespace
