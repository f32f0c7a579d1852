' Stand-in for the host program's own tabs, which a page object sets up for itself (SetTabOptions,
' SetTabPosition, SetTabRollOver, SetTabActions). The host can't be had; these are plain panels.
Imports LMHypKernelWrp10

Namespace LMWebCreatorKernelRes10.UC

    ''' <summary>
    ''' The host's options or rollover tab: it shows whose it is.
    ''' </summary>
    Public Class TabHostOptions
        Inherits UserControl

        Private ReadOnly m_caption As New Label With {.AutoSize = True, .Location = New Point(4, 4)}

        Public Sub New(title As String)
            Size = New Size(300, 24)
            Tag = title
            Controls.Add(m_caption)
        End Sub

        Public Sub Init(objwrp As CLMObject, presetName As String)
            m_caption.Text = CStr(Tag) & ": " & presetName & " " & objwrp.Name
        End Sub
    End Class

    ''' <summary>
    ''' The host's position tab: x, y, width and height of the object. A new width or height goes
    ''' to the object's SizeChange, then the object is drawn again.
    ''' </summary>
    Public Class TabHostPosition
        Inherits UserControl

        Public Event SizeChanged(objwrp As CLMObject)

        Private ReadOnly m_fields(3) As NumericUpDown
        Private m_objwrp As CLMObject
        Private m_filling As Boolean

        Public Sub New()
            Size = New Size(300, 56)
            Dim captions = {"x", "y", "width", "height"}
            For i = 0 To 3
                Controls.Add(New Label With {.Text = captions(i), .AutoSize = True, .Location = New Point(4 + i * 74, 4)})
                m_fields(i) = New NumericUpDown With {.Maximum = 5000, .Location = New Point(4 + i * 74, 24), .Width = 66}
                AddHandler m_fields(i).ValueChanged, AddressOf Field_ValueChanged
                Controls.Add(m_fields(i))
            Next
        End Sub

        Public Sub InitTP(objwrp As CLMObject, canMove As Boolean, canResize As Boolean, showSize As Boolean,
                          keepRatio As Boolean, showRotation As Boolean, showPosition As Boolean)
            m_objwrp = objwrp
            m_filling = True
            m_fields(0).Value = objwrp.X
            m_fields(1).Value = objwrp.Y
            m_fields(2).Value = objwrp.Width
            m_fields(3).Value = objwrp.Height
            m_filling = False
        End Sub

        Private Sub Field_ValueChanged(sender As Object, e As EventArgs)
            If m_filling OrElse m_objwrp Is Nothing Then Return
            Dim x = CInt(m_fields(0).Value), y = CInt(m_fields(1).Value)
            Dim w = CInt(m_fields(2).Value), h = CInt(m_fields(3).Value)
            Dim resized = w <> m_objwrp.Width OrElse h <> m_objwrp.Height
            m_objwrp.X = x
            m_objwrp.Y = y
            m_objwrp.Width = w
            m_objwrp.Height = h
            If resized Then
                m_objwrp.ManagedObject.SizeChange(x, y, w, h)
                m_objwrp.ManagedObject.ReGenerate()
            End If
            RaiseEvent SizeChanged(m_objwrp)
        End Sub
    End Class

End Namespace
