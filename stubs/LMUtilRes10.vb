' Stand-in for the host's library LMUtilRes10: small controls the host lends to plug-in screens.
' The host can't be had; this holds only what the plug-in calls.

Namespace LMUtilRes10

    ''' <summary>
    ''' A plain separating line.
    ''' </summary>
    Public Class LMShadowLine
        Inherits Control

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, Width, 0)
            e.Graphics.DrawLine(SystemPens.ControlLightLight, 0, 1, Width, 1)
        End Sub
    End Class

    ''' <summary>
    ''' A 3 x 3 text-position picker. Position holds the plug-in's TextPosition value of the chosen
    ''' cell, row by row from the top left.
    ''' </summary>
    Public Class LMTextPos
        Inherits UserControl

        Public Event PositionChanged()

        ' TextPosition values: middle centre 0, middle left 1, top centre 2, middle right 3,
        ' bottom centre 4, top left 5, top right 6, bottom left 7, bottom right 8.
        Private Shared ReadOnly CellPositions As Integer() = {5, 2, 6, 1, 0, 3, 7, 4, 8}
        Private ReadOnly m_cells(8) As RadioButton
        Private m_position As Integer

        Public Sub New()
            For i = 0 To 8
                m_cells(i) = New RadioButton With {.Appearance = Appearance.Button, .Tag = CellPositions(i),
                                                   .Size = New Size(18, 18), .Location = New Point((i Mod 3) * 20, (i \ 3) * 20)}
                AddHandler m_cells(i).Click, AddressOf Cell_Click
                Controls.Add(m_cells(i))
            Next
            Position = 0
        End Sub

        Public Property Position As Integer
            Get
                Return m_position
            End Get
            Set(value As Integer)
                m_position = value
                For Each cell In m_cells
                    cell.Checked = CInt(cell.Tag) = value
                Next
            End Set
        End Property

        Private Sub Cell_Click(sender As Object, e As EventArgs)
            Position = CInt(CType(sender, RadioButton).Tag)
            RaiseEvent PositionChanged()
        End Sub
    End Class

End Namespace
