Imports LMHypKernelWrp10
Imports LMSimpleMenu

''' <summary>
''' One page of the host: its menu objects, kept in the scene folder's page file, and what the host
''' does with them (insert, copy and paste, delete, undo, save, export).
''' </summary>
Public Class Page
    Public Const PageFileName As String = "page.txt"
    Public Const ExportFileName As String = "page.html"
    Public Const ScriptFileName As String = "lmsimplemenu.js"

    Public ReadOnly Kernel As CLMKernel
    Public ReadOnly Objects As New List(Of CLMObject)
    Public Copied As CLMObject

    ''' <summary>
    ''' Opens the page of the scene folder (made if missing), as saved before.
    ''' </summary>
    Public Sub New(scenePath As String)
        Directory.CreateDirectory(scenePath)
        Kernel = New CLMKernel(Path.GetFullPath(scenePath))
        If File.Exists(Path.Combine(Kernel.ScnPath, PageFileName)) Then Load()
    End Sub

    Public Shared Function Menu(objwrp As CLMObject) As OBJSimpleMenu
        Return CType(objwrp.ManagedObject, OBJSimpleMenu)
    End Function

    ''' <summary>
    ''' Makes a menu object and starts it, as the host does for every new object.
    ''' </summary>
    Private Function Create(name As String, x As Integer, y As Integer, w As Integer, h As Integer) As CLMObject
        Dim objwrp As New CLMObject(Kernel, name) With {.X = x, .Y = y, .Width = w, .Height = h}
        Dim obj As New OBJSimpleMenu()
        obj.InitObject(Kernel, objwrp)
        Objects.Add(objwrp)
        Return objwrp
    End Function

    ''' <summary>
    ''' The object's preset name numbered: Menu1, Menu2...
    ''' </summary>
    Private Function NewName(presetName As String) As String
        Dim index = 1
        While Objects.Any(Function(o) o.Name = presetName & index)
            index += 1
        End While
        Return presetName & index
    End Function

    Public Function Insert() As CLMObject
        Dim probe As New OBJSimpleMenu()
        Dim objwrp = Create(NewName(probe.GetPresetName()), 20, 20 + 60 * Objects.Count, 715, 40)
        Dim obj = Menu(objwrp)
        obj.ReGenerate()
        obj.SizeChange(objwrp.X, objwrp.Y, objwrp.Width, objwrp.Height)
        Return objwrp
    End Function

    Public Function Paste() As CLMObject
        If Copied Is Nothing Then Return Nothing
        Dim source = Copied
        Dim objwrp = Create(NewName(Menu(source).GetPresetName()), source.X + 20, source.Y + 20, source.Width, source.Height)
        Menu(objwrp).CopyFrom(Menu(source))
        Menu(objwrp).ReGenerate()
        Return objwrp
    End Function

    Public Sub Delete(objwrp As CLMObject)
        Menu(objwrp).Destroy()
        Menu(objwrp).ZapBitmap()
        Objects.Remove(objwrp)
        If Copied Is objwrp Then Copied = Nothing
    End Sub

    ''' <summary>
    ''' Writes each object's place, size and padding, then lets the object save its own data.
    ''' </summary>
    Public Sub Save()
        Dim fio As New KernFileIO.KernFileIO(Path.Combine(Kernel.ScnPath, PageFileName))
        For Each o In Objects
            fio.WriteString(String.Join("|", o.Name, o.X, o.Y, o.Width, o.Height, o.Padding, o.PaddingLeft, o.PaddingTop, o.PaddingRight, o.PaddingBottom) & vbCrLf)
            o.ManagedObject.SaveObjectData(fio)
        Next
        fio.Close()
    End Sub

    Private Sub Load()
        Dim fio As New KernFileIO.KernFileIO(Path.Combine(Kernel.ScnPath, PageFileName), False)
        Dim line = fio.ReadString()
        While Not String.IsNullOrEmpty(line)
            Dim p = line.Split("|"c)
            Dim objwrp = Create(p(0), CInt(p(1)), CInt(p(2)), CInt(p(3)), CInt(p(4)))
            objwrp.Padding = CInt(p(5))
            objwrp.PaddingLeft = CInt(p(6))
            objwrp.PaddingTop = CInt(p(7))
            objwrp.PaddingRight = CInt(p(8))
            objwrp.PaddingBottom = CInt(p(9))
            objwrp.ManagedObject.LoadObjectData(fio)
            objwrp.ManagedObject.ReGenerate()
            objwrp.ManagedObject.SizeChange(objwrp.X, objwrp.Y, objwrp.Width, objwrp.Height)
            objwrp.ManagedObject.ReGenerate()
            line = fio.ReadString()
        End While
        fio.Close()
    End Sub

    ''' <summary>
    ''' Writes page.html: each object's CSS (its place and size) in the head, its layout in the body
    ''' and its script at the end, with the site's menu script beside the page.
    ''' </summary>
    Public Function Export() As String
        Dim htmlPath = Path.Combine(Kernel.ScnPath, ExportFileName)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ScriptFileName), Path.Combine(Kernel.ScnPath, ScriptFileName), True)
        Dim fio As New KernFileIO.KernFileIO(htmlPath)
        fio.WriteString("<!DOCTYPE html>" & vbCrLf & "<html><head><meta charset='utf-8'><title>page</title>" & vbCrLf &
                        "<script src='" & ScriptFileName & "'></script>" & vbCrLf & "<style>" & vbCrLf)
        Dim zindex = 1
        For Each o In Objects
            Dim css = "#" & o.Name & "{position: absolute; left: " & o.X & "px; top: " & o.Y & "px; width: " & o.Width & "px; height: " & o.Height & "px;}"
            o.ManagedObject.ExportCSSObject(fio, css, "", "", zindex, True, o.X, o.Y, o.Width, o.Height)
            fio.WriteString(vbCrLf)
            zindex += 1
        Next
        fio.WriteString("</style></head>" & vbCrLf & "<body>" & vbCrLf)
        For Each o In Objects
            o.ManagedObject.ExportHTMLLayoutObjectPre(fio, "", "", "", "", 0)
            fio.WriteString(vbCrLf)
        Next
        fio.WriteString("<script>" & vbCrLf)
        For Each o In Objects
            o.ManagedObject.ExportToDHTML(fio, "", "")
            fio.WriteString(vbCrLf)
        Next
        fio.WriteString("</script>" & vbCrLf & "</body></html>" & vbCrLf)
        fio.Close()
        Return htmlPath
    End Function
End Class
