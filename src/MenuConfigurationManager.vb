#Region "Imports"

Imports System.IO
Imports KernFileIO
Imports LMHypKernelWrp10
Imports LMSimpleMenu.Model
Imports Newtonsoft.Json

#End Region

''' <summary>
''' Caches MenuConfiguration objects by menu name. Each menu is stored in WorkingDirectory as a
''' name.json settings file plus a name.branch file that holds the branch data of every element.
''' </summary>
Public Class MenuConfigurationManager

    Protected ReadOnly extension As String = ".json"
    Protected ReadOnly branchExtension As String = ".branch"

    Protected kernel As CLMKernel

    Protected cache As New Dictionary(Of String, MenuConfiguration)

    Public Sub New(kernel As CLMKernel)
        Me.kernel = kernel
    End Sub

    Public ReadOnly Property FileExtension As String
        Get
            FileExtension = extension
        End Get
    End Property

    ''' <summary>
    ''' Creates the Menu folder under the kernel's scene path on every read, so callers can build
    ''' paths without checking that it exists.
    ''' </summary>
    Public ReadOnly Property WorkingDirectory As String
        Get

            Dim wdir = Path.Combine(kernel.ScnPath, "Menu")

            If Not Directory.Exists(wdir) Then
                Directory.CreateDirectory(wdir)
            End If

            WorkingDirectory = wdir
        End Get
    End Property

    ''' <summary>
    ''' Discards every cached configuration without writing it, so later reads load from disk again.
    ''' </summary>
    Public Sub ClearCache(Optional saveCacheBeforeRelease As Boolean = False)
        cache.Clear()
    End Sub

    ''' <summary>
    ''' Looks in the cache, then on disk, and loading also caches the result. Without a file, a
    ''' default is cached (but not written) only when createDefaultIfNotFound is set; otherwise
    ''' Nothing is returned and nothing is cached.
    ''' </summary>
    Public Function GetConfiguration(name As String,
                                     Optional createDefaultIfNotFound As Boolean = False) As MenuConfiguration

        If cache.ContainsKey(name) Then
            Return cache(name)
        End If

        Dim config = LoadConfigurationFromFile(name)

        If IsNothing(config) Then
            If createDefaultIfNotFound Then
                config = MenuConfigurationFactory.CreateDefaultConfiguration(kernel)
                cache(name) = config
            End If
        End If

        Return config

    End Function

    ''' <summary>
    ''' An already cached name is returned unchanged, and saveToDisk is then ignored. Saving writes
    ''' only the JSON file, overwriting any existing one; no branch file is created.
    ''' </summary>
    Public Function CreateConfiguration(name As String,
                                        Optional saveToDisk As Boolean = False) As MenuConfiguration
        Dim config As MenuConfiguration

        If cache.ContainsKey(name) Then
            Return cache(name)
        End If

        config = MenuConfigurationFactory.CreateDefaultConfiguration(kernel)

        If saveToDisk Then
            Dim configurationFilePath = Path.Combine(WorkingDirectory, name & extension)
            File.WriteAllText(configurationFilePath, JsonConvert.SerializeObject(config))
        End If
        cache.Add(name, config)

        Return config

    End Function

    ''' <summary>
    ''' A missing file counts as unsynced. A name that is not cached has nothing to diverge, so it
    ''' counts as synced. Otherwise the cached object is serialized with the same default settings
    ''' as SaveConfigurationToFile and compared to the file text exactly.
    ''' </summary>
    Public Function IsCacheSynced(name As String) As Boolean
        Dim jsonPath = Path.Combine(WorkingDirectory, name & extension)
        If Not File.Exists(jsonPath) Then Return False
        If Not cache.ContainsKey(name) Then Return True
        Dim textjson = File.ReadAllText(jsonPath)
        Dim cachejson = JsonConvert.SerializeObject(cache(name))
        Return cachejson = textjson
    End Function

    Public Sub ReleaseConfiguration(name As String)

        If cache.ContainsKey(name) Then
            cache.Remove(name)
        End If
    End Sub

    ''' <summary>
    ''' Only replaces an existing cache entry; unknown names are ignored and nothing is written to
    ''' disk.
    ''' </summary>
    Public Sub UpdateConfiguration(name As String,
                                   config As MenuConfiguration)
        If cache.ContainsKey(name) Then
            cache(name) = config
        End If
    End Sub

    Public Sub RenameConfiguration(oldName As String,
                                   newName As String)
        If cache.ContainsKey(oldName) Then
            cache.RenameKey(oldName, newName)
        End If

        Dim jsonoldpath = Path.Combine(WorkingDirectory, oldName & extension)
        Dim jsonnewpath = Path.Combine(WorkingDirectory, newName & extension)
        ' Each file moves only when the new name is free, so another menu's files are never
        ' overwritten. The JSON and branch files are handled independently.
        If File.Exists(jsonoldpath) And Not File.Exists(jsonnewpath) Then
            File.Move(jsonoldpath, jsonnewpath)
        End If

        Dim brancholdpath = Path.Combine(WorkingDirectory, oldName & branchExtension)
        Dim branchnewpath = Path.Combine(WorkingDirectory, newName & branchExtension)
        If File.Exists(brancholdpath) And Not File.Exists(branchnewpath) Then
            File.Move(brancholdpath, branchnewpath)
        End If

    End Sub

    Public Sub DeleteConfiguration(name As String)

        If cache.ContainsKey(name) Then
            cache.Remove(name)
        End If

        ' Missing files are skipped, so deleting a menu that was never saved only clears the
        ' cache.
        Dim jsonpath = Path.Combine(WorkingDirectory, name & extension)
        If File.Exists(jsonpath) Then File.Delete(jsonpath)

        Dim branchpath = Path.Combine(WorkingDirectory, name & branchExtension)
        If File.Exists(branchpath) Then File.Delete(branchpath)

    End Sub

    ''' <summary>
    ''' Persists menu configuration with branches.
    ''' </summary>
    ''' <param name="name">The name of configuration.</param>
    ''' <param name="config">
    ''' The configuration to be saved. If it is null, then <see cref="MenuConfigurationManager.cache"/> will be consulted. If no configuration with that name exists in cache, then nothing will happen.
    ''' Optional parameter intended to avoid unnecessary calls to reading from file.
    ''' </param>
    Public Sub SaveConfigurationToFile(name As String,
                                       Optional config As MenuConfiguration = Nothing)
        ' The cache is consulted only when no config is passed.
        If IsNothing(config) And cache.ContainsKey(name) Then
            config = cache(name)
        End If
        If IsNothing(config) Then Return

        Dim jsonpath = Path.Combine(WorkingDirectory, name & extension)
        Dim jsontext = JsonConvert.SerializeObject(config)
        File.WriteAllText(jsonpath, jsontext)

        Dim branchpath = Path.Combine(WorkingDirectory, name & branchExtension)
        ' File.Create truncates any old branch file. Branches are written depth first, parent
        ' before children, and RecursiveLoadBranches reads them back in that same order.
        Dim fs As FileStream = File.Create(branchpath)
        RecursiveSaveBranches(config.Elements, fs)
        fs.Close()

        'Update cache
        cache(name) = JsonConvert.DeserializeObject(Of MenuConfiguration)(jsontext)
        ' The JSON round trip gives the cache its own copy of the tree, shaped like the caller's,
        ' so branches can be paired by index. Each cached element then gets a fresh copy of the
        ' caller's branch.
        RecursiveBranchCopy(cache(name).Elements, config.Elements)

    End Sub

    Public Function GetAllConfigurations() As IList(Of String)
        Dim filescfgs = Directory.EnumerateFiles(WorkingDirectory, "*" & extension) _
            .Select(Function(filename) Path.GetFileNameWithoutExtension(filename))

        ' Adds cached names that have not been saved yet; Union drops names present in both.
        GetAllConfigurations = filescfgs.Union(cache.Keys.ToList).ToList
    End Function

    ''' <summary>
    ''' Uses cache.Add, so the name must not be cached yet or this throws; GetConfiguration checks
    ''' first. A Nothing result from the JSON is cached as well.
    ''' </summary>
    Protected Function LoadConfigurationFromFile(name As String) As MenuConfiguration
        Dim jsonpath = Path.Combine(WorkingDirectory, name & extension)
        If Not File.Exists(jsonpath) Then Return Nothing

        Dim jsontext = File.ReadAllText(jsonpath)
        Dim config = JsonConvert.DeserializeObject(Of MenuConfiguration)(jsontext)
        If Not (config Is Nothing) Then
            'in case the config was saved before without this flag
            config.FixMissingValues()
        End If
        cache.Add(name, config)

        LoadConfigurationFromFile = config
    End Function

    ''' <summary>
    ''' Attach branches to the given element, both its own and its descendants' branches.
    ''' </summary>
    ''' <param name="element">The root element.</param>
    ''' <returns>The configuration from which element and its descendants were taken from.</returns>
    Public Function LoadBranchesConfigurationFromFile(ByRef element As OBJSimpleMenu) As MenuConfiguration
        'NOTE: element must be root (recursive procedure cannot look outside given elements)
        Dim name = element.MenuInstance.Name
        ' Works only on configurations already cached; otherwise returns Nothing without reading
        ' any file.
        If Not cache.ContainsKey(name) Then Return Nothing

        Dim config = cache(name)

        Dim branchpath = Path.Combine(WorkingDirectory, name & branchExtension)
        Dim fs As FileStream

        Dim useJsonData As Boolean = False
        ' With no branch file, an empty one is created and branches are built from the elements'
        ' JSON fields instead. The save below then writes a real branch file for the next load.
        If Not File.Exists(branchpath) Then
            File.Create(branchpath).Close()
            useJsonData = True
        End If

        ' The stream is read sequentially, so config.Elements must have the same shape and order
        ' as when the file was saved.
        fs = File.OpenRead(branchpath)
        Try
            RecursiveLoadBranches(element, config.Elements, fs, useJsonData)
        Finally
            fs.Close()
        End Try

        If useJsonData Then SaveConfigurationToFile(element.MenuInstance.Name, element.MenuConfiguration)

        LoadBranchesConfigurationFromFile = config
    End Function

    ''' <summary>
    ''' Save both branches of the given elements and its descendants.
    ''' </summary>
    Public Sub RecursiveSaveBranches(ByRef elements As List(Of MenuElement),
                                     ByRef fio As KernFileIO.KernFileIO)
        ' Parent before children; changing this order breaks RecursiveLoadBranches on files
        ' already saved.
        For Each element In elements
            element.Branch.SaveEx(fio.hfile)
            RecursiveSaveBranches(element.Children, fio)
        Next
    End Sub
    Public Sub RecursiveSaveBranches(ByRef elements As List(Of MenuElement),
                                     ByRef filestream As FileStream)
        For Each element In elements
            element.Branch.SaveEx(filestream.Handle)
            RecursiveSaveBranches(element.Children, filestream)
        Next
    End Sub

    ''' <summary>
    ''' Load branches of the given elements and its own descendants.
    ''' </summary>
    ''' <param name="obj">The root object from which given <paramref name="elements"/> are taken from.</param>
    ''' <param name="elements">
    ''' The elements to attach branches to.
    ''' </param>
    ''' <param name="filestream">The file stream to perform loading.</param>
    ''' <param name="useJsonData">Identify if data from JSON element should be used instead of values in branch data.</param>
    Protected Sub RecursiveLoadBranches(ByRef obj As OBJSimpleMenu,
                                        ByRef elements As List(Of MenuElement),
                                        ByRef filestream As FileStream,
                                        Optional useJsonData As Boolean = False)
        For Each element In elements
            ' Every element gets a new branch, replacing any previous one.
            element.Branch = New CLMBranch
            element.Branch.SetKernel(kernel)
            'in case it is saved in a BRANCH saver OBJ
            element.Branch.SetForceRoot(True)

            If useJsonData Then
                element.Branch.LinkTo = element.RelatifLink
                element.Branch.Title = element.Title
                element.Branch.BrowserWindowName = element.Cible
                element.Branch.delay = element.Delay
            Else
                'most important to have the same object data for the branches of the child elements
                element.Branch.LoadEx(filestream.Handle, obj.ObjectName)
            End If

            RecursiveLoadBranches(obj, element.Children, filestream, useJsonData)
        Next
    End Sub
    Public Sub RecursiveLoadBranches(ByRef obj As OBJSimpleMenu,
                       ByRef elements As List(Of MenuElement),
                       ByRef fio As KernFileIO.KernFileIO,
                       Optional useJsonData As Boolean = False)
        For Each element In elements
            element.Branch = New CLMBranch
            ' Unlike the FileStream overload, the kernel comes from obj rather than from this
            ' manager.
            element.Branch.SetKernel(obj.GetKernel())
            'in case it is saved in a BRANCH saver OBJ
            element.Branch.SetForceRoot(True)

            If useJsonData Then
                element.Branch.LinkTo = element.RelatifLink
                element.Branch.Title = element.Title
                element.Branch.BrowserWindowName = element.Cible
                element.Branch.delay = element.Delay
            Else
                'most important to have the same object data for the branches of the child elements
                element.Branch.LoadEx(fio.hfile, obj.ObjectName)
            End If

            RecursiveLoadBranches(obj, element.Children, fio, useJsonData)
        Next
    End Sub

    ''' <summary>
    ''' Copy branches only.
    ''' </summary>
    ''' <param name="elementsToCopy">If empty, then nothing is copied.</param>
    ''' <remarks>
    ''' The number of elements must match.
    ''' </remarks>
    Public Sub RecursiveBranchCopy(ByRef elements As List(Of MenuElement),
                                    ByRef elementsToCopy As List(Of MenuElement))

        ' Elements are paired by index up to elements.Count, so elementsToCopy must hold at least
        ' as many items at every level or indexing throws. The target gets new branch objects, not
        ' references to the source's.
        If Not elementsToCopy.Any Then Exit Sub

        For i = 0 To elements.Count - 1
            elements(i).Branch = New CLMBranch
            elementsToCopy(i).Branch.CopyTo(elements(i).Branch)
            RecursiveBranchCopy(elements(i).Children, elementsToCopy(i).Children)
        Next

    End Sub
End Class
