' Stand-in for the host's library LMHypKernelWrp10 (the site editor's kernel, its page objects,
' links and fonts). The host can't be had; this holds only what the plug-in and the example call.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.SafeHandles
Imports KernelManageObject

Namespace LMHypKernelWrp10

    ''' <summary>
    ''' The kernel of one open site: its scene folder, settings, colour palette and undo list.
    ''' </summary>
    Public Class CLMKernel
        Public ScnPath As String
        Public ApplicationLanguage As String = "en-US"
        Public JQueryMobileVersion As Boolean = False

        ' Palette colours by name: red, green, blue and opacity.
        Friend Shared ReadOnly Palette As New Dictionary(Of String, Double()) From {
            {"GlobalColor1", New Double() {31, 58, 95, 1}},
            {"GlobalColor2", New Double() {60, 110, 160, 1}},
            {"GlobalColor3", New Double() {230, 236, 242, 1}},
            {"GlobalColor4", New Double() {120, 30, 40, 1}},
            {"GlobalColor5", New Double() {40, 40, 40, 1}},
            {"GlobalRollover", New Double() {240, 160, 48, 1}},
            {"White", New Double() {255, 255, 255, 1}},
            {"Black", New Double() {0, 0, 0, 1}},
            {"Transparent", New Double() {255, 255, 255, 0}}}

        Public Event PropertyChanged(objectName As String)
        Public Event SizeChanged(objectName As String)

        Private ReadOnly m_undoSteps As New List(Of List(Of KeyValuePair(Of CLMObject, CLMManageObject)))
        Private m_openStep As List(Of KeyValuePair(Of CLMObject, CLMManageObject))
        Private m_markDepth As Integer = 0

        Public Sub New(scenePath As String)
            ScnPath = scenePath
        End Sub

        Public Sub GetAppliactionLanguage(ByRef language As String)
            language = ApplicationLanguage
        End Sub

        Public Function isjQueryMobileVersion() As Boolean
            Return JQueryMobileVersion
        End Function

        ''' <summary>
        ''' Throws for a name the palette does not hold.
        ''' </summary>
        Public Sub FindColorInPalette(name As String, ByRef opacity As Double, ByRef r As Integer, ByRef g As Integer,
                                      ByRef b As Integer, ByRef a As Integer, index As Integer)
            If name Is Nothing OrElse Not Palette.ContainsKey(name) Then
                Throw New ArgumentException("Unknown palette colour: " & name)
            End If
            Dim entry = Palette(name)
            r = CInt(entry(0))
            g = CInt(entry(1))
            b = CInt(entry(2))
            opacity = entry(3)
            a = CInt(opacity * 255)
        End Sub

        Public Sub ReflectPropertyChange(objectName As String)
            RaiseEvent PropertyChanged(objectName)
        End Sub

        Public Sub ReflectSizeChange(objectName As String)
            RaiseEvent SizeChanged(objectName)
        End Sub

#Region "Undo"
        ''' <summary>
        ''' Records a copy of the object as it is now. The copy is made through the object's own
        ''' CopyFrom, then destroyed, so the plug-in does not keep it as an object of the page.
        ''' </summary>
        Public Sub PushUndoModifyObject(obj As CLMObject, flag As Boolean)
            Dim original As CLMManageObject = obj.ManagedObject
            If original Is Nothing Then Return
            Dim copy = CType(Activator.CreateInstance(original.GetType()), CLMManageObject)
            copy.InitObject(Me, New CLMObject(Me, obj.Name))
            copy.CopyFrom(original)
            copy.Destroy()

            Dim record As New KeyValuePair(Of CLMObject, CLMManageObject)(obj, copy)
            If m_openStep IsNot Nothing Then
                m_openStep.Add(record)
            Else
                m_undoSteps.Add(New List(Of KeyValuePair(Of CLMObject, CLMManageObject)) From {record})
            End If
        End Sub

        Public Sub UndoPropertyMarkBegin(flag As Boolean)
            If m_markDepth = 0 Then m_openStep = New List(Of KeyValuePair(Of CLMObject, CLMManageObject))
            m_markDepth += 1
        End Sub

        Public Sub UndoPropertyMarkEnd(flag As Boolean)
            If m_markDepth = 0 Then Return
            m_markDepth -= 1
            If m_markDepth > 0 Then Return
            If m_openStep.Any() Then m_undoSteps.Add(m_openStep)
            m_openStep = Nothing
        End Sub

        Public ReadOnly Property UndoCount As Integer
            Get
                Return m_undoSteps.Count
            End Get
        End Property

        ''' <summary>
        ''' Restores every object of the last step through CopyFrom, the latest record first.
        ''' </summary>
        Public Function Undo() As Boolean
            If Not m_undoSteps.Any() Then Return False
            Dim undoStep = m_undoSteps.Last()
            m_undoSteps.RemoveAt(m_undoSteps.Count - 1)
            For i = undoStep.Count - 1 To 0 Step -1
                Dim target As CLMManageObject = undoStep(i).Key.ManagedObject
                target.CopyFrom(undoStep(i).Value)
                target.ReGenerate()
                ReflectPropertyChange(target.ObjectName)
            Next
            Return True
        End Function
#End Region
    End Class

    ''' <summary>
    ''' The host's wrapper of one page object: its name, place, size and padding.
    ''' </summary>
    Public Class CLMObject
        Public Name As String
        Public X As Integer
        Public Y As Integer
        Public Width As Integer
        Public Height As Integer
        Public Padding As Integer
        Public PaddingLeft As Integer
        Public PaddingTop As Integer
        Public PaddingRight As Integer
        Public PaddingBottom As Integer
        Public ManagedObject As CLMManageObject
        Private ReadOnly m_kernel As CLMKernel

        Public Sub New(kernel As CLMKernel, name As String)
            m_kernel = kernel
            Me.Name = name
        End Sub

        Public Sub GetKernel(ByRef kernel As CLMKernel)
            kernel = m_kernel
        End Sub
    End Class

    ''' <summary>
    ''' A link: its target, title, browser window and delay.
    ''' </summary>
    Public Class CLMBranch
        Public LinkTo As String = ""
        Public Title As String = ""
        Public BrowserWindowName As String = ""
        Public delay As Double = 0
        Private m_kernel As CLMKernel
        Private m_forceRoot As Boolean

        Public Sub SetKernel(kernel As CLMKernel)
            m_kernel = kernel
        End Sub

        Public Sub SetForceRoot(forceRoot As Boolean)
            m_forceRoot = forceRoot
        End Sub

        ''' <summary>
        ''' A file inside the scene folder is given relative to that folder; any other link as it is.
        ''' </summary>
        Public ReadOnly Property RelatifLinkTo As String
            Get
                If String.IsNullOrEmpty(LinkTo) OrElse m_kernel Is Nothing OrElse Not Path.IsPathRooted(LinkTo) Then Return LinkTo
                Dim root = Path.GetFullPath(m_kernel.ScnPath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
                Dim full = Path.GetFullPath(LinkTo)
                If Not full.StartsWith(root) Then Return LinkTo
                Return full.Substring(root.Length).Replace(Path.DirectorySeparatorChar, "/"c)
            End Get
        End Property

        Public Sub CopyTo(target As CLMBranch)
            target.LinkTo = LinkTo
            target.Title = Title
            target.BrowserWindowName = BrowserWindowName
            target.delay = delay
            target.m_kernel = m_kernel
            target.m_forceRoot = m_forceRoot
        End Sub

        ''' <summary>
        ''' The link as a query string (url, target, delay) that a page's script reads; escaping
        ''' leaves no quote in it.
        ''' </summary>
        Public Function ExportToDHTML() As String
            Dim url = If(RelatifLinkTo, "")
            If url = "" Then Return ""
            Return "url=" & Uri.EscapeDataString(url) &
                   "&target=" & Uri.EscapeDataString(If(BrowserWindowName, "")).Replace("'", "%27") &
                   "&delay=" & delay.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Writes the branch at the file handle's current position.
        ''' </summary>
        Public Sub SaveEx(handle As IntPtr)
            Using fs As New FileStream(New SafeFileHandle(handle, False), FileAccess.Write, 1),
                  writer As New BinaryWriter(fs)
                writer.Write(If(LinkTo, ""))
                writer.Write(If(Title, ""))
                writer.Write(If(BrowserWindowName, ""))
                writer.Write(delay)
                writer.Flush()
            End Using
        End Sub

        ''' <summary>
        ''' Reads one branch back from the file handle's current position; at the end of the file
        ''' the branch stays empty.
        ''' </summary>
        Public Sub LoadEx(handle As IntPtr, objectName As String)
            Using fs As New FileStream(New SafeFileHandle(handle, False), FileAccess.Read, 1),
                  reader As New BinaryReader(fs)
                If fs.Position >= fs.Length Then Return
                LinkTo = reader.ReadString()
                Title = reader.ReadString()
                BrowserWindowName = reader.ReadString()
                delay = reader.ReadDouble()
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' A font as the host keeps it: face, height (negative for pixels), weight, italic and colour.
    ''' </summary>
    Public Class CLogFont
        Public lfFaceName As String = "Arial"
        Public lfHeight As Integer = -16
        Public lfWeight As Integer = 400
        Public lfItalic As Boolean = False
        Public col As Color = Color.Black

        Public Sub New()
        End Sub

        Public Sub New(faceName As String, height As Integer, weight As Integer)
            lfFaceName = faceName
            lfHeight = height
            lfWeight = weight
        End Sub
    End Class

End Namespace
