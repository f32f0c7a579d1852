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

    Function Preview(menu As OBJSimpleMenu) As String
        Return File.ReadAllText(menu.PreviewPath)
    End Function

End Module
