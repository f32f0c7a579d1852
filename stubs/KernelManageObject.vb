' Stand-in for the host's library KernelManageObject: the base classes of page objects and of their
' property-grid classes. The host can't be had; this holds only what the plug-in and the example call.
Imports System.ComponentModel
Imports LMHypKernelWrp10

Namespace KernelManageObject

    ''' <summary>
    ''' The base of a page object. The host makes one, starts it with InitObject and then calls its
    ''' overridables.
    ''' </summary>
    Public Class CLMManageObject
        Public m_kernel As CLMKernel
        Public m_objectwrp As CLMObject

        ''' <summary>
        ''' The start the host calls when it creates the object, with its kernel and wrapper.
        ''' </summary>
        Public Overridable Sub InitObject(kernel As CLMKernel, objwrp As CLMObject)
            m_kernel = kernel
            m_objectwrp = objwrp
            objwrp.ManagedObject = Me
        End Sub

        Public Overridable ReadOnly Property ObjectName As String
            Get
                Return If(m_objectwrp Is Nothing, String.Empty, If(m_objectwrp.Name, String.Empty))
            End Get
        End Property

        Public Overridable Sub ReGenerate()
        End Sub

        Public Overridable Sub CopyFrom(ByVal obj As CLMManageObject)
        End Sub

        Public Overridable Sub SizeChange(ByRef xi As Integer, ByRef yi As Integer, ByRef wi As Integer, ByRef hi As Integer)
        End Sub

        Public Overridable Function SetPageMarkerTag() As String
            Return ""
        End Function

        Protected Overridable Function BuildCSSString(Optional ByVal strCSSObj As String = "") As String
            Return strCSSObj
        End Function

        Protected Overridable Function BuildHTMLString(Optional rgbString As String = "") As String
            Return ""
        End Function

        Public Overridable Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
            Return True
        End Function

        Public Overridable Function ExportHTMLLayoutObjectPre(fio As KernFileIO.KernFileIO, strFrameStart As String, strFrameEnd As String, alt As String, userid As String, ByRef tab As Integer) As Boolean
            Return True
        End Function

        Public Overridable Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, userid As String, ByVal strBaseParam As String) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Called when the host saves the page: the object writes its own data into the page file.
        ''' </summary>
        Public Overridable Sub SaveObjectData(fio As KernFileIO.KernFileIO)
        End Sub

        ''' <summary>
        ''' Called when the host opens the page again: the object reads back what it wrote.
        ''' </summary>
        Public Overridable Sub LoadObjectData(fio As KernFileIO.KernFileIO)
        End Sub

        Public Overridable Function GetPresetName() As String
            Return "Object"
        End Function

        Public Overridable Function GetPropertyClass() As Object
            Return Nothing
        End Function

        Public Overridable Sub SetTabOptions(ByVal tab As Object)
        End Sub

        Public Overridable Sub SetTabRollOver(ByVal tab As Object)
        End Sub

        Public Overridable Sub SetTabActions(ByVal tab As Object)
        End Sub

        Public Overridable Sub SetTabPosition(ByVal tab As Object)
        End Sub

        Public Overridable Function WantLink() As Integer
            Return 1
        End Function

        Public Overridable Function WantDefaultMouseEvents() As Boolean
            Return True
        End Function

        Public Overridable Function WantDefaultVisualActions() As Boolean
            Return True
        End Function

        Public Overridable Function WantDefaultControlBarActions() As Boolean
            Return True
        End Function

        Public Overridable Sub Destroy()
        End Sub

        ''' <summary>
        ''' The object's padding as CSS, top, right, bottom and left.
        ''' </summary>
        Public Function GetPaddingCSSString() As String
            Return String.Format("padding: {0}px {1}px {2}px {3}px;", m_objectwrp.PaddingTop, m_objectwrp.PaddingRight,
                                 m_objectwrp.PaddingBottom, m_objectwrp.PaddingLeft)
        End Function

        Public Sub PushUndo()
            m_kernel.PushUndoModifyObject(m_objectwrp, False)
        End Sub
    End Class

    ''' <summary>
    ''' A page object whose preview the host draws from its CSS and HTML. The stand-in writes the
    ''' preview as an HTML page into the scene folder.
    ''' </summary>
    Public Class CLMManageObjectSnap
        Inherits CLMManageObject

        Public ReadOnly Property PreviewPath As String
            Get
                Return Path.Combine(m_kernel.ScnPath, ObjectName & ".preview.html")
            End Get
        End Property

        Public Overrides Sub ReGenerate()
            File.WriteAllText(PreviewPath, "<!DOCTYPE html><html><head><meta charset='utf-8'><style>" & BuildCSSString() &
                              "</style></head><body style='margin:0'>" & BuildHTMLString() & "</body></html>")
        End Sub

        Public Sub ZapBitmap()
            If File.Exists(PreviewPath) Then File.Delete(PreviewPath)
        End Sub
    End Class

    ''' <summary>
    ''' The base of an object's property-grid class: padding, kept on the host's wrapper, and the
    ''' link, tooltip, rollover and action entries.
    ''' </summary>
    Public Class ClassBasePropertiesObject
        Protected m_objectBase As CLMObject
        Private m_link As New CLink
        Private m_toolTip As String = ""
        Private m_rollOver As String = ""
        Private m_eventAction As String = ""

        Public Sub SetObjectBase(obj As CLMObject)
            m_objectBase = obj
        End Sub

        ''' <summary>
        ''' Setting it sets every side.
        ''' </summary>
        Public Overridable Property Padding As Integer
            Get
                Return m_objectBase.Padding
            End Get
            Set(value As Integer)
                m_objectBase.Padding = value
                m_objectBase.PaddingLeft = value
                m_objectBase.PaddingTop = value
                m_objectBase.PaddingRight = value
                m_objectBase.PaddingBottom = value
            End Set
        End Property

        Public Overridable Property Padding_Left As Integer
            Get
                Return m_objectBase.PaddingLeft
            End Get
            Set(value As Integer)
                m_objectBase.PaddingLeft = value
            End Set
        End Property

        Public Overridable Property Padding_Top As Integer
            Get
                Return m_objectBase.PaddingTop
            End Get
            Set(value As Integer)
                m_objectBase.PaddingTop = value
            End Set
        End Property

        Public Overridable Property Padding_Right As Integer
            Get
                Return m_objectBase.PaddingRight
            End Get
            Set(value As Integer)
                m_objectBase.PaddingRight = value
            End Set
        End Property

        Public Overridable Property Padding_Bottom As Integer
            Get
                Return m_objectBase.PaddingBottom
            End Get
            Set(value As Integer)
                m_objectBase.PaddingBottom = value
            End Set
        End Property

        Public Property Link As CLink
            Get
                Return m_link
            End Get
            Set(value As CLink)
                m_link = value
            End Set
        End Property

        Public Property ToolTip As String
            Get
                Return m_toolTip
            End Get
            Set(value As String)
                m_toolTip = value
            End Set
        End Property

        Public Property RollOver As String
            Get
                Return m_rollOver
            End Get
            Set(value As String)
                m_rollOver = value
            End Set
        End Property

        Public Property Event_Action As String
            Get
                Return m_eventAction
            End Get
            Set(value As String)
                m_eventAction = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' An object's own link in the property grid.
    ''' </summary>
    Public Class CLink
        Public Overrides Function ToString() As String
            Return ""
        End Function
    End Class

    Public Class VBHelpers
    End Class

    ''' <summary>
    ''' A property-grid category named by a resource key.
    ''' </summary>
    Public Class GlobalizedCategoryAttribute
        Inherits CategoryAttribute

        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
    End Class

End Namespace
