<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays the host's part as the example does: a kernel on a new scene folder, and menu objects
''' made and started the way the host makes them.
''' </summary>
Friend Module Host

    Function NewKernel(Optional scenePath As String = Nothing) As CLMKernel
        MenuInstanceManager.ClearCache()
        If scenePath Is Nothing Then scenePath = Path.Combine(Path.GetTempPath(), "lmsm-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(scenePath)
        Return New CLMKernel(scenePath)
    End Function

    Function NewMenu(kernel As CLMKernel, name As String) As OBJSimpleMenu
        Dim menu As New OBJSimpleMenu()
        menu.InitObject(kernel, New CLMObject(kernel, name))
        menu.ReGenerate()
        Return menu
    End Function

    Function NewPage(Optional scenePath As String = Nothing) As Example.Page
        Return New Example.Page(NewKernel(scenePath).ScnPath)
    End Function

    Function Find(Of T As Control)(parent As Control, name As String) As T
        Return CType(parent.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' The style library is looked up beside the running executable, which for the tests is the
    ''' test platform's host: the built library is put there for the call, then taken away.
    ''' </summary>
    Sub WithStyleLibrary(action As Action)
        Dim target = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Lib")
        Dim made = Not Directory.Exists(target)
        If made Then
            For Each source In Directory.EnumerateFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Lib"), "*.json", SearchOption.AllDirectories)
                Dim copy = target & source.Substring(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Lib").Length)
                Directory.CreateDirectory(Path.GetDirectoryName(copy))
                File.Copy(source, copy)
            Next
        End If
        Try
            action()
        Finally
            If made Then Directory.Delete(target, True)
        End Try
    End Sub

    Function Preview(menu As OBJSimpleMenu) As String
        Return File.ReadAllText(menu.PreviewPath)
    End Function

End Module
