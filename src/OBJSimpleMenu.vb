' Renders a simple, multi-level menu as a page object, both as an editor preview and as exported
' HTML, CSS and script. A per-menu MenuInstance carries the instance name. The shared
' MenuInstanceManager loads the MenuConfiguration and is told of loads, saves, changes, copies and
' disposal. The order of calls matters: InitObject sets the base object, the manager and the
' property class, then picks an instance name and creates the CSS builder. LoadObjectData may then
' replace the name, and the first ReGenerate lazily asks the manager to load the configuration.
' The menu tree is written as a flat run of ul lists, one per parent path, linked by data
' attributes, which the exported script turns into the live menu.
Imports System.Resources
Imports LMWebCreatorKernelRes10
Imports LMSimpleMenu.Model
Imports Newtonsoft.Json
Imports KernelManageObject
Imports KernFileIO
Imports LMHypKernelWrp10


Public Class OBJSimpleMenu
    Inherits CLMManageObjectSnap

#Region "Variables"

    ''' <summary>
    ''' Reads the "LMSimpleMenu.strings" resources of this assembly; only RES_ABRVNAME is looked up,
    ''' for the preset and tab names.
    ''' </summary>
    Private m_ResMan As ResourceManager = _
    New ResourceManager("LMSimpleMenu.strings", Me.GetType().Assembly)

    ''' <summary>
    ''' Created only in InitializeContent, so BuildCSSString, ExportCSSObject and ExportToDHTML
    ''' depend on InitObject having run first.
    ''' </summary>
    Private m_cssBuilder As MenuCSSBuilder

    ''' <summary>
    ''' Built in InitObject with this object and its wrapper, and handed out by GetPropertyClass.
    ''' </summary>
    Public m_netcomclass As SimpleMenuPropertyClass
    Public m_vbh As New VBHelpers
#End Region

#Region "Properties"

    Public MenuInstance As Model.MenuInstance
    ''' <summary>
    ''' Stays Nothing until ReGenerate has the manager load it or CopyFrom copies one; most readers
    ''' check for Nothing first, but GetMenuType does not.
    ''' </summary>
    Public MenuConfiguration As Model.MenuConfiguration
    Private m_instanceManager As MenuInstanceManager
    ''' <summary>
    ''' Assigned only in InitObject, from MenuInstanceManager.Instance for the kernel.
    ''' </summary>
    Public Property InstanceManager() As MenuInstanceManager
        Get
            Return m_instanceManager
        End Get
        Private Set(ByVal value As MenuInstanceManager)
            m_instanceManager = value
        End Set
    End Property


#End Region


    ''' <summary>
    ''' Only the instance name is chosen here: the first name from GetAvailableInstance(True) if
    ''' there is one, else a fresh one from FindValidInstanceName. The configuration stays unloaded
    ''' until ReGenerate. InstanceManager must already be set.
    ''' </summary>
    Public Sub InitializeContent()

        Dim availableInstances =
            InstanceManager.GetAvailableInstance(True)

        If availableInstances.Any() Then

            MenuInstance = New Model.MenuInstance(availableInstances.First)
        Else
            Dim validname = InstanceManager.FindValidInstanceName()
            MenuInstance = New Model.MenuInstance(validname)
        End If

        m_cssBuilder = New MenuCSSBuilder(Me.GetKernel())

    End Sub


    ''' <summary>
    ''' The start the host calls when it creates a menu object with its kernel and wrapper.
    ''' </summary>
    Public Overrides Sub InitObject(kernel As CLMKernel, objwrp As CLMObject)
        ' The base call comes first so that m_objectwrp and m_kernel exist before the property
        ' class and the CSS builder (through GetKernel) use them.
        MyBase.InitObject(kernel, objwrp)
        InstanceManager = MenuInstanceManager.Instance(kernel)
        m_netcomclass = New SimpleMenuPropertyClass(m_objectwrp, Me)
        InitializeContent()
    End Sub

    ''' <summary>
    ''' Tells the instance manager of a change and regenerates the preview.
    ''' </summary>
    Public Sub HasChanged(Optional updateAllInstances As Boolean = False)
        ' updateAllInstances is passed to the manager unchanged; the preview is rebuilt
        ' afterwards.
        InstanceManager.ChangedElement(Me, updateAllInstances)
        ReGenerate()
    End Sub

    ''' <summary>
    ''' Keeps the menu with the page: its instance name goes into the page file and the instance
    ''' into Menu/.
    ''' </summary>
    Public Overrides Sub SaveObjectData(fio As KernFileIO.KernFileIO)
        ' The one string written here is what LoadObjectData reads back, so the two must stay in
        ' step.
        fio.WriteString(MenuInstance.Name & vbCrLf)
        InstanceManager.SavedElement(Me)
    End Sub

    ''' <summary>
    ''' Reads the instance name back; the first ReGenerate then loads that menu.
    ''' </summary>
    Public Overrides Sub LoadObjectData(fio As KernFileIO.KernFileIO)
        MenuInstance = New Model.MenuInstance(fio.ReadString())
    End Sub

    Function GetMenuType() As String
        Return MenuConfiguration.Type
    End Function

    Public Overrides ReadOnly Property ObjectName As String
        Get
            ' Falls back to "SimpleMenu" when the base name is empty. This name becomes the div
            ' id, the CSS class that replaces @ObjectName@, and the menu_ script variable suffix.
            Return If(MyBase.ObjectName = String.Empty, "SimpleMenu", MyBase.ObjectName)
        End Get
    End Property

    Public Overrides Sub ReGenerate()

        ' Lazy load: only while no configuration is held is the manager asked, with True, to
        ' supply one. If it is still missing or has no elements, the bitmap is cleared instead of
        ' rendered.
        If IsNothing(MenuConfiguration) Then
            InstanceManager.LoadedElement(Me, True)
        End If

        If (IsNothing(MenuConfiguration) OrElse
            MenuConfiguration.Elements.Count = 0) Then

            ZapBitmap()
        Else
            MyBase.ReGenerate()

        End If
    End Sub

    Public Overrides Sub CopyFrom(ByVal obj As CLMManageObject)

        ' DirectCast throws InvalidCastException if obj is not an OBJSimpleMenu. The JSON
        ' round-trip builds new model objects instead of sharing the source's.
        Dim pmenu As OBJSimpleMenu = DirectCast(obj, OBJSimpleMenu)
        Dim PCInstance = JsonConvert.SerializeObject(pmenu.MenuInstance)
        MenuInstance = JsonConvert.DeserializeObject(Of Model.MenuInstance)(PCInstance)

        ' When the source has no configuration, this object keeps whatever configuration it
        ' already had.
        If Not (pmenu.MenuConfiguration Is Nothing) Then
            Dim PCConfiguration = JsonConvert.SerializeObject(pmenu.MenuConfiguration)
            MenuConfiguration = JsonConvert.DeserializeObject(Of Model.MenuConfiguration)(PCConfiguration)
            RecursiveBranchCopy(MenuConfiguration.Elements, pmenu.MenuConfiguration.Elements)
            InstanceManager.LoadedElementFromUndo(Me)
        End If


    End Sub

    ''' <summary>
    ''' Walks the copied tree and the source tree in step by index; both come from one serialized
    ''' source, so they have the same shape. Each copied element gets a new CLMBranch, filled from
    ''' the source branch when there is one. An empty source list ends the recursion.
    ''' </summary>
    Private Sub RecursiveBranchCopy(ByRef elements As List(Of Model.MenuElement),
                                    ByRef elementsToCopy As List(Of Model.MenuElement))

        If Not elementsToCopy.Any Then Return

        For i = 0 To elements.Count - 1

            elements(i).Branch = New CLMBranch()
            If elementsToCopy(i).Branch IsNot Nothing Then elementsToCopy(i).Branch.CopyTo(elements(i).Branch)
            RecursiveBranchCopy(elements(i).Children, elementsToCopy(i).Children)

        Next


    End Sub

    ''' <summary>
    ''' Writes the new width and height into the configuration only when one of them differs. With
    ''' KeepSameSizeInAllInstances on, the manager is told to update every instance. The ByRef
    ''' arguments are not changed.
    ''' </summary>
    Public Overrides Sub SizeChange(ByRef xi As Integer, ByRef yi As Integer, ByRef wi As Integer, ByRef hi As Integer)
        If MenuConfiguration Is Nothing Then Return
        If ((Not (MenuConfiguration.Width = wi) Or Not (MenuConfiguration.Height = hi))) Then
            MenuConfiguration.Width = wi
            MenuConfiguration.Height = hi
            If (MenuConfiguration.KeepSameSizeInAllInstances) Then
                InstanceManager.ChangedElement(Me, True)
            End If
        End If

    End Sub

    Public Overrides Function SetPageMarkerTag() As String
        Return "SimpleMenu {"
    End Function

    Protected Overrides Function BuildCSSString(Optional ByVal strCSSObj As String = "") As String

        Dim CSSstring As String

        CSSstring = m_cssBuilder.BuildCssTemplate(Me).Replace("@ObjectName@", ObjectName)

        CSSstring &= m_cssBuilder.GetSizeCssString(Me).Replace("@ObjectName@", ObjectName).Replace("""", "\""")

        Return CSSstring
    End Function

    Public Overrides Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean

        MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)


        ' Replace changes every closing brace, so the padding CSS is inserted before each rule end
        ' in strCSSObj, after the base export has run.
        strCSSObj = strCSSObj.Replace("}", GetPaddingCSSString() & "}")

        fio.WriteString(strCSSObj)

        fio.WriteString(m_cssBuilder.GetSizeCssString(Me).Replace("@ObjectName@", ObjectName).Replace("""", "\"""))

        Return True
    End Function

    ''' <summary>
    ''' Example: for [A with children A1 and A2, B], the level-0 list has data-ul-id '0' and li
    ''' data-index '0' and '1'. It is followed by A's list: level 1, data-listitem-parent '0',
    ''' data-ul-id '1-0', items '0-0' and '0-1'. A list is followed by its children's lists, each
    ''' with its own descendants, before the next sibling's.
    ''' </summary>
    Public Function BreadthFirstBuild(elements As List(Of MenuElement),
                                      Optional ByVal level As Integer = Nothing,
                                      Optional ByVal parentsIndexs As List(Of Integer) = Nothing) As String

        parentsIndexs = If(IsNothing(parentsIndexs), New List(Of Integer), parentsIndexs)

        ' For Integer, Nothing is 0, so this leaves level as it is; a call without level starts at
        ' 0.
        level = If(level = Nothing, 0, level)
        Dim listlevelid As String = level.ToString()
        Dim ulclass As String = String.Format("<ul data-list-level='{0}' data-hover='0' class='level{0} @ObjectName@' ", level)
        ' Only nested lists get a parent attribute. data-ul-id joins the level with the parent
        ' path, e.g. level 2 under path [0,3] gives '2-0-3'.
        ulclass &= If(parentsIndexs.Any, " data-listitem-parent='" & String.Join("-", parentsIndexs) & "' ", "")

        ulclass &= "data-ul-id='" & level.ToString() & If(parentsIndexs.Any, "-" & String.Join("-", parentsIndexs), "") & "' "
        ulclass &= ">"

        For i = 0 To elements.Count - 1
            Dim element = elements.Item(i)
            Dim indexs = New List(Of Integer)(parentsIndexs)
            indexs.Add(i)
            Dim lisdindex = String.Join("-", indexs)
            ' A caret icon is added only to elements that have children: pointing down at the top
            ' level, right below it.
            Dim lismark = If(level = 0, "fa-caret-down", "fa-caret-right")
            Dim spanfa = If(element.Children.Any, "<i class='fa " & lismark & "'></i>", "")
            ' data-branch holds the branch's ExportToDHTML output and title holds its encoded
            ' title; both are empty when the element has no branch.
            Dim lisdbranch = If(element.Branch IsNot Nothing, element.Branch.ExportToDHTML(), "")
            Dim liBranchTitle = If(element.Branch IsNot Nothing, element.Branch.Title, "")
            ' Slots: {0} level, {1} index path, {2} encoded name plus caret, {3} element ID as the
            ' anchor id, {4} branch export, {5} encoded title.
            ulclass &= String.Format("<li data-level='{0}' class='level{0}' data-index='{1}' >" & _
                                                   "<a id='{3}' title='{5}' data-branch='{4}'>" & _
                                              "<span>{2}</span></a></li>", level, lisdindex, HTMLEncode(element.Name) & spanfa, element.ID, lisdbranch, HTMLEncode(liBranchTitle))

        Next
        ulclass &= "</ul>"
        ' The second pass runs after this list is closed, so child lists never nest inside it.
        For i = 0 To elements.Count - 1
            Dim element = elements.Item(i)
            If element.Children.Any Then
                Dim childrenlevel = level + 1
                Dim childrenparentIndexs = New List(Of Integer)(parentsIndexs)
                childrenparentIndexs.Add(i)
                ulclass &= BreadthFirstBuild(element.Children, childrenlevel, childrenparentIndexs)

            End If
        Next

        Return ulclass

    End Function

    Public Function BuildUnNestedHTMLTemplate(elements As List(Of MenuElement)) As String
        ' Attributes use single quotes, so only double quotes need escaping as \" for the result
        ' to sit inside the double-quoted script string in ExportToDHTML.
        Return BreadthFirstBuild(elements).Replace("""", "\""")
    End Function
    ''' <summary>
    ''' Builds the preview markup. An optional outer div takes rgbString as its inline style, and an
    ''' inner div has id ObjectName. Menu content is added only for the types "horizontal" and
    ''' "vertical", so any other type gives an empty div.
    ''' </summary>
    Protected Overrides Function BuildHTMLString(Optional rgbString As String = "") As String
        Dim strHTML As String = ""

        If rgbString <> "" Then strHTML = "<div style='" & rgbString & ";'>" & strHTML

        strHTML = strHTML & "<div id='" & ObjectName & "'>"

        Dim menuContent As String = ""


        If Not IsNothing(MenuConfiguration) Then

            Select Case GetMenuType()

                Case "horizontal"
                    ' For the preview the placeholders are replaced here, while ExportToDHTML
                    ' leaves them in for the script builder.
                    menuContent = BuildUnNestedHTMLTemplate(MenuConfiguration.Elements).Replace("@ObjectName@", ObjectName)
                    ' The IE-conditional style drops border radius on the list items for browsers
                    ' older than IE 10.
                    menuContent &= "<!--[if lt IE 10]><style type='text/css'>." & ObjectName & " li, ." & ObjectName & " li.level0, ." & ObjectName & " li:not(level0){border-radius: 0px;}</style><![endif]-->"

                Case "vertical"
                    menuContent = BuildUnNestedHTMLTemplate(MenuConfiguration.Elements).Replace("@ObjectName@", ObjectName)
                    menuContent &= "<!--[if lt IE 10]><style type='text/css'>." & ObjectName & " li, ." & ObjectName & " li.level0, ." & ObjectName & " li:not(level0){border-radius: 0px;}</style><![endif]-->"

            End Select

        End If
        strHTML &= menuContent


        strHTML &= "</div>"

        If rgbString <> "" Then strHTML = strHTML & "</div>"

        Return strHTML
    End Function

    Public Overrides Function ExportHTMLLayoutObjectPre(fio As KernFileIO.KernFileIO, strFrameStart As String, strFrameEnd As String, alt As String, userid As String, ByRef tab As Integer) As Boolean

        ' The layout gets only an empty div; the script written by ExportToDHTML fills it.
        Dim strHTML As String = "<div id='" & ObjectName & "'></div>"

        fio.WriteString(strHTML)

        Return True
    End Function

    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, userid As String, ByVal strBaseParam As String) As Boolean

        ' The instance's template comes first, with @ObjectName@ left in place, for the builder to
        ' read. The first argument must match the div id written by ExportHTMLLayoutObjectPre.
        Dim strDhtml = "LMSimpleMenuConfigTemplate['" & MenuInstance.Name & "'] = {html: """ & If(IsNothing(MenuConfiguration), "", BuildUnNestedHTMLTemplate(MenuConfiguration.Elements)) &
            """, css: """ & m_cssBuilder.BuildCssTemplate(Me).Replace("\", "\\").Replace("""", "\""") & """}; "
        ' The template is stored under the instance name, and this object's name is passed
        ' separately. Objects sharing one instance therefore share one template entry, and a later
        ' assignment to the same key overwrites it. In the CSS, backslashes are doubled before
        ' quotes are escaped; in the reverse order the new escape backslashes would be doubled
        ' too.
        strDhtml &= String.Format("LMSimpleMenuBuilder('{0}', LMSimpleMenuConfigTemplate['{1}'].html, LMSimpleMenuConfigTemplate['{1}'].css); ", ObjectName, MenuInstance.Name)
        ' Only vertical and horizontal menus get a menu_<ObjectName> variable. AutoDocking's
        ' Boolean ToString, lowercased, becomes a script true or false.
        If Not IsNothing(MenuConfiguration) Then
            Select Case GetMenuType()
                Case "vertical"
                    strDhtml &= "var menu_" & ObjectName &
                                " = LMSimpleMenuCool('" & ObjectName &
                                "', {orientation: 'vertical', animation: '" & MenuConfiguration.AnimationType &
                                "', autodocked: " & MenuConfiguration.AutoDocking.ToString().ToLower() & "});"
                Case "horizontal"
                    strDhtml &= "var menu_" & ObjectName &
                                " = LMSimpleMenuCool('" & ObjectName &
                                "', {orientation: 'horizontal', animation: '" & MenuConfiguration.AnimationType &
                                "', autodocked: " & MenuConfiguration.AutoDocking.ToString().ToLower() & "});"

            End Select
        End If
        fio.WriteString(strDhtml)

        Return True
    End Function

    Public Overrides Function GetPresetName() As String
        Return m_ResMan.GetString("RES_ABRVNAME")
    End Function

    Public Overrides Function GetPropertyClass() As Object
        Return m_netcomclass
    End Function

    Public Overrides Sub SetTabOptions(ByVal tab As Object)

        ' tab is typed Object, so Init and Visible are bound late, at run time.
        tab.Init(m_objectwrp, m_ResMan.GetString("RES_ABRVNAME"))

        tab.Visible = True
    End Sub

    Public Overrides Sub SetTabRollOver(ByVal tab As Object)

        tab.Init(m_objectwrp, m_ResMan.GetString("RES_ABRVNAME"))

        tab.Visible = False
    End Sub

    ''' <summary>
    ''' No link and no default mouse events or control-bar actions, but default visual actions are
    ''' kept.
    ''' </summary>
    Public Overrides Function WantLink() As Integer
        Return 0
    End Function

    Public Overrides Function WantDefaultMouseEvents() As Boolean
        Return False
    End Function


    Public Overrides Function WantDefaultVisualActions() As Boolean
        Return True
    End Function

    Public Overrides Function WantDefaultControlBarActions() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' The actions tab is hidden while the position tab is shown.
    ''' </summary>
    Public Overrides Sub SetTabActions(ByVal tab As Object)
        tab.Visible = False
    End Sub

    Public Overrides Sub SetTabPosition(ByVal tab As Object)
        tab.InitTP(m_objectwrp, True, True, True, False, False, True)
        tab.Visible = True
    End Sub

    ''' <summary>
    ''' Exposes the protected kernel so that InitializeContent can build the MenuCSSBuilder.
    ''' </summary>
    Public Function GetKernel() As CLMKernel
        Return m_kernel
    End Function

    Private Function HTMLEncode(Text As String) As String
        ' Nothing becomes "". The ampersand is replaced first so the entities added later are not
        ' escaped again, e.g. "a<b" becomes "a&lt;b", not "a&amp;lt;b".
        Return If(Text, "").Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&#39;")
    End Function

    Public Overrides Sub Destroy()
        ' After the base teardown, the manager is told that this element is gone.
        MyBase.Destroy()
        InstanceManager.DisposedElement(Me)
    End Sub

End Class

''' <summary>
''' Property-grid object for the menu: it shows the padding properties under the
''' CAT_CHILDREN_ALIGNMENT category, and hides link, tooltip, rollover and event action.
''' </summary>
Public Class SimpleMenuPropertyClass
    Inherits ClassBasePropertiesObject


    Private m_obj As OBJSimpleMenu = Nothing


    Sub New(ByVal objet As CLMObject, ByVal manobjet As CLMManageObject)
        Me.SetObjectBase(objet)
        ' DirectCast throws if manobjet is not an OBJSimpleMenu; InitObject passes Me.
        m_obj = DirectCast(manobjet, OBJSimpleMenu)

    End Sub

    <System.ComponentModel.Browsable(True)>
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT")>
    Public Overrides Property Padding As Integer
        Get
            Return MyBase.Padding
        End Get
        Set(value As Integer)
            MyBase.Padding = value
        End Set
    End Property

    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT")>
    <System.ComponentModel.Browsable(True)>
    Public Overrides Property Padding_Left As Integer
        Get
            Return MyBase.Padding_Left
        End Get
        Set(value As Integer)
            MyBase.Padding_Left = value
        End Set
    End Property

    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT")>
    <System.ComponentModel.Browsable(True)>
    Public Overrides Property Padding_Top As Integer
        Get
            Return MyBase.Padding_Top
        End Get
        Set(value As Integer)
            MyBase.Padding_Top = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT")>
    Public Overrides Property Padding_Right As Integer
        Get
            Return MyBase.Padding_Right
        End Get
        Set(value As Integer)
            MyBase.Padding_Right = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT")>
    Public Overrides Property Padding_Bottom As Integer
        Get
            Return MyBase.Padding_Bottom
        End Get
        Set(value As Integer)
            MyBase.Padding_Bottom = value
        End Set
    End Property
    ''' <summary>
    ''' Shadows with ReadOnly hides the base setter, and Browsable(False) keeps the property out of
    ''' the grid; the same holds for the three below.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Shadows ReadOnly Property Link As CLink
        Get
            Return MyBase.Link
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Shadows ReadOnly Property ToolTip As String
        Get
            Return MyBase.ToolTip
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Shadows ReadOnly Property RollOver As String
        Get
            Return MyBase.RollOver
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Shadows ReadOnly Property Event_Action As String
        Get
            Return MyBase.Event_Action
        End Get
    End Property

End Class

#Region "MenuViewModel"
''' <summary>
''' Name and value pair; ToString returns the value, which list controls show as the item text.
''' </summary>
Public Class InstanceViewModel
    Private _name As String
    Private _value As String
    Public Property InstanceName() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property InstanceValue() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    Public Sub New(name As String, value As String)
        Me._name = name
        Me._value = value
    End Sub

    Public Overrides Function ToString() As String
        Return _value
    End Function

End Class

#End Region

Public Enum MoveDirection
    Up
    Dowm
End Enum

Namespace Model

#Region "MenuConfigurationCombo"
''' <summary>
''' Text and value pair for a combo box; ToString returns the text, so the text is what the list
''' shows.
''' </summary>
Public Class MenuType
    Private mText As String
    Private mValue As String
    Public Sub New(ByVal pText As String, ByVal pValue As String)
        mText = pText
        mValue = pValue
    End Sub
    Public ReadOnly Property [Text]() As String
        Get
            Return mText
        End Get
    End Property
    Public ReadOnly Property Value() As String
        Get
            Return mValue
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return mText
    End Function
End Class


''' <summary>
''' Same shape as MenuType: ToString gives Text for display, and Value holds the stored choice.
''' </summary>
Public Class SelectType
    Private mText As String
    Private mValue As String
    Public Sub New(ByVal pText As String, ByVal pValue As String)
        mText = pText
        mValue = pValue
    End Sub
    Public ReadOnly Property [Text]() As String
        Get
            Return mText
        End Get
    End Property
    Public ReadOnly Property Value() As String
        Get
            Return mValue
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return mText
    End Function
End Class
#End Region

Public Enum TextPosition
    POS_MIDDLE_CENTER
    POS_MIDDLE_LEFT
    POS_TOP_CENTER
    POS_MIDDLE_RIGHT
    POS_BOTTOM_CENTER
    POS_TOP_LEFT
    POS_TOP_RIGHT
    POS_BOTTOM_LEFT
    POS_BOTTOM_RIGHT
End Enum

End Namespace
