Imports System.ComponentModel
Imports LMSimpleMenu.Model
Imports System.IO


''' <summary>
''' Class to manage the running instance of menu. (in the context of a MWC kernel)
''' This can launch a garbage collector to dispose result of disposed element
''' </summary>
''' <remarks></remarks>
Partial Public Class MenuInstanceManager
#Region "Singleton Elements"
    Protected Shared _instance As MenuInstanceManager
    Protected Shared ReadOnly [_lock] As New Object

    ''' <summary>
    ''' Getting the instance
    ''' </summary>
    ''' <param name="kernel">The kernel to use to add/remove file , by default it is a nothing value</param>
    ''' <returns></returns>
    ''' <remarks>This instance is created on the first call of the method with a valid kernel value</remarks>
    Public Shared ReadOnly Property Instance(Optional kernel As LMHypKernelWrp10.CLMKernel = Nothing) As MenuInstanceManager
        Get
            ' Only the first call creates the instance, so its kernel argument is the one
            ' used. Kernel arguments on later calls are ignored.
            SyncLock [_lock]
                If _instance Is Nothing Then
                    _instance = New MenuInstanceManager(kernel)
                End If
            End SyncLock
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Clear the singleton
    ''' </summary>
    ''' <remarks>Only way to clear the _instance</remarks>
    Public Shared Sub ClearCache()
        ' This runs outside the lock, so a concurrent Instance call can still see the old
        ' object.
        If _instance IsNot Nothing Then _instance = Nothing
    End Sub

#End Region

    Private m_kernel As LMHypKernelWrp10.CLMKernel

    Public Delegate Sub ElementLoaded(element As OBJSimpleMenu)

    ''' <summary>
    ''' Protected constructor of the singleton (use Instance)
    ''' </summary>
    ''' <param name="kernel"></param>
    ''' <remarks></remarks>

    Protected Sub New(kernel As LMHypKernelWrp10.CLMKernel)
        ' With no kernel, no configuration manager exists until Kernel is set. SavedElement
        ' sets it from the element.
        If Not IsNothing(kernel) Then
            Me.Kernel = kernel
        End If
    End Sub

    ''' <summary>
    ''' Getter to the config manager
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMenuConfigurationManager() As MenuConfigurationManager
        Return Me.menuConfigurationManager
    End Function

    ''' <summary>
    ''' Return the names of all known instances
    ''' </summary>
    ''' <param name="dontIncludeBidonInstance">Exclude the bidon instance from the result</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAvailableInstance(Optional dontIncludeBidonInstance As Boolean = False) As IList(Of String)
        Dim availableInstances As IList(Of String) = Me.menuConfigurationManager.GetAllConfigurations()
        ' Union drops duplicates, so a name that is both saved and cached appears once.
        availableInstances = availableInstances.Union(Me.cacheInstances.Keys.ToList()).ToList()

        If dontIncludeBidonInstance Then availableInstances.Remove(Me.BidonInstanceName)
        Return availableInstances
    End Function


    ''' <summary>
    ''' Used to return the the properly Updated name of element in case of loading with a version 10.1.0.11 or lower MWC
    ''' </summary>
    ''' <param name="element">The menu item to update</param>
    ''' <remarks></remarks>
    Public Sub UpdateElementIDToVersion10_1_0_12Format(ByRef element As MenuElement)
        ' \w also matches underscores, so the whole prefix is replaced. Example:
        ' "Top_Bar_MenuItem3" becomes "@ObjectName@_MenuItem3".
        Dim pattern As String = "\w+_MenuItem"
        Dim replacement As String = "@ObjectName@_MenuItem"
        element.ID = System.Text.RegularExpressions.Regex.Replace(element.ID, pattern, replacement)

        For index As Integer = 0 To element.Children.Count - 1
            UpdateElementIDToVersion10_1_0_12Format(element.Children.ElementAt(index))
        Next
    End Sub


    Public Sub LoadedElementFromUndo(element As OBJSimpleMenu)
        Dim elementInstanceName As String = element.MenuInstance.Name

        ' The undone element's configuration is written to file before the instance is
        ' registered again, but only for names not already cached.
        If Not Me.cacheInstances.ContainsKey(elementInstanceName) Then
            Me.menuConfigurationManager.SaveConfigurationToFile(elementInstanceName, element.MenuConfiguration)
            LoadedElement(element, True)
        End If

        ' The cache is regrouped by each element's current name before the change is reported.
        Me.EnsureCacheWellOrdered()

        Me.ChangedElement(element, True)
    End Sub


    Public Function CanSwitchInstanceWithoutLosingData(instance As String) As Boolean
        Return Me.menuConfigurationManager.IsCacheSynced(instance)
    End Function
    Public Sub SwitchInstanceForElement(newInstance As String, element As OBJSimpleMenu)
        Dim elementInstanceName As String = element.MenuInstance.Name

        If newInstance = elementInstanceName Then Return

        ' The name must change before the rebuild, because EnsureCacheWellOrdered files each
        ' element under its current name.
        element.MenuInstance.Name = newInstance
        Me.EnsureCacheWellOrdered()
        LoadedElement(element, True)

    End Sub

    ''' <summary>
    ''' Create a new instance
    ''' </summary>
    ''' <param name="name"></param>
    ''' <remarks></remarks>
    Public Sub CreateInstance(name As String, element As OBJSimpleMenu)
        Dim newConfiguration As MenuConfiguration = Me.menuConfigurationManager.CreateConfiguration(name, False)

        ' An empty bucket is made first, so the new name exists even before the element moves
        ' in.
        If Not Me.cacheInstances.ContainsKey(name) Then
            Me.cacheInstances.Add(name, New List(Of OBJSimpleMenu))
        End If
        Me.SwitchInstanceForElement(name, element)
    End Sub


    ''' <summary>
    ''' Rename an instance
    ''' </summary>
    ''' <param name="oldName"></param>
    ''' <param name="newName"></param>
    ''' <remarks></remarks>
    Public Sub RenameInstance(oldName As String, newName As String)
        If oldName = newName Then Return

        If Me.cacheInstances.ContainsKey(oldName) Then
            ' The cache key changes first, then each element's name is updated to match, and
            ' then the stored configuration is renamed.
            Me.cacheInstances.RenameKey(oldName, newName)
            For Each simpleMenu As OBJSimpleMenu In Me.cacheInstances(newName)
                simpleMenu.MenuInstance.Name = newName
            Next
            Me.menuConfigurationManager.RenameConfiguration(oldName, newName)
        End If

    End Sub

    ''' <summary>
    ''' Delete an instance
    ''' </summary>
    ''' <param name="name"></param>
    ''' <remarks></remarks>
    Public Sub DeleteInstance(name As String)
        ' Names with no cached elements are ignored.
        If Not Me.cacheInstances.ContainsKey(name) Then Return


        Dim bidonName As String = Me.BidonInstanceName
        ' Everything up to UndoPropertyMarkEnd forms one undo step. Each element is pushed
        ' before it is modified, so undo restores its earlier state.
        Me.m_kernel.UndoPropertyMarkBegin(False)

        Me.menuConfigurationManager.DeleteConfiguration(name)

        ' All orphaned elements share one empty configuration, with size sync turned off.
        Dim oBidonMenuConfiguration As MenuConfiguration = MenuConfigurationFactory.CreateEmptyConfiguration()
        oBidonMenuConfiguration.KeepSameSizeInAllInstances = False

        For Each menuItem In cacheInstances(name)
            Me.m_kernel.PushUndoModifyObject(menuItem.m_objectwrp, False)
            menuItem.MenuInstance.Name = bidonName
            menuItem.MenuConfiguration = oBidonMenuConfiguration

        Next

        Me.cacheInstances.RenameKey(name, bidonName)
        Me.m_kernel.UndoPropertyMarkEnd(False)

    End Sub

    ''' <summary>
    ''' Called when an element is saved
    ''' </summary>
    ''' <param name="element"></param>
    ''' <remarks></remarks>
    Public Sub SavedElement(element As OBJSimpleMenu)
        ' When no kernel is set yet, it is taken from the first saved element. Setting Kernel
        ' also creates the configuration manager.
        If IsNothing(Me.Kernel) Then Me.Kernel = element.GetKernel()

        Dim elementInstanceName As String = element.MenuInstance.Name

        If Me.cacheInstances.ContainsKey(elementInstanceName) Then
            Me.menuConfigurationManager.SaveConfigurationToFile(elementInstanceName, element.MenuConfiguration)
        End If

    End Sub

    ''' <summary>
    ''' Dispose the element in the cache
    ''' </summary>
    ''' <param name="element"></param>
    ''' <remarks></remarks>
    Public Sub DisposedElement(element As OBJSimpleMenu)
        Dim elementInstanceName As String = element.MenuInstance.Name

        If Not Me.cacheInstances.ContainsKey(elementInstanceName) Then Return
        Dim elements As List(Of OBJSimpleMenu) = Me.cacheInstances(elementInstanceName)
        elements.Remove(element)

        ' When the last element leaves, its bucket is dropped and its configuration is
        ' released.
        If Not elements.Any() Then
            Me.cacheInstances.Remove(elementInstanceName)
            Me.menuConfigurationManager.ReleaseConfiguration(elementInstanceName)
        End If

    End Sub

    ''' <summary>
    ''' Find a valid name for a new instance
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindValidInstanceName() As String
        Dim potentialFileName As String, potentialInstanceName As String = Nothing
        Dim i As Integer = 1
        Dim directoryname As String = Me.menuConfigurationManager.WorkingDirectory

        ' Tries menu1 through menu999999 and picks the first name with no file on disk.
        ' Example: if menu1 and menu2 exist, the result is "menu3". Instances that exist only
        ' in the cache count as taken too.
        Do While i <= 999999
            potentialFileName = IO.Path.Combine(directoryname, "menu" & i.ToString() & Me.menuConfigurationManager.FileExtension)

            If Not File.Exists(potentialFileName) AndAlso Not Me.cacheInstances.ContainsKey("menu" & i.ToString()) Then
                potentialInstanceName = "menu" & i.ToString()
                Exit Do
            End If
            i = i + 1
        Loop

        ' If every numbered name is taken, the fallback is "menu " plus a GUID, with a space.
        If String.IsNullOrWhiteSpace(potentialInstanceName) Then potentialInstanceName = "menu " & Guid.NewGuid().ToString()
        Return potentialInstanceName
    End Function

    ''' <summary>
    ''' Clean the current cache of instances that have no more elements
    ''' </summary>
    ''' <param name="releaseConfiguration">Release configuration while disposing of an element (You may not want to release configuration in some case)</param>
    ''' <remarks></remarks>
    Protected Sub LaunchGarbageCollector(Optional releaseConfiguration As Boolean = True)
        ' Keys are collected first, because removing entries while enumerating the dictionary
        ' would throw.
        Dim removedInstance As List(Of String) = (From keyValue In cacheInstances Where Not keyValue.Value.Any Select keyValue.Key).ToList()

        For Each instance As String In removedInstance
            Me.cacheInstances.Remove(instance)
            If releaseConfiguration Then Me.menuConfigurationManager.ReleaseConfiguration(instance)
        Next

    End Sub


    ''' <summary>
    ''' Tool method that reorganize the cache consistency
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub EnsureCacheWellOrdered()
        ' Elements are flattened, then regrouped under each one's current name. Duplicates
        ' collapse and buckets left empty disappear.
        Dim flatCache As List(Of OBJSimpleMenu) = (From x In Me.cacheInstances.Values From y In x Select y).ToList()
        Me.cacheInstances.Clear()

        For Each item In flatCache
            If Not cacheInstances.ContainsKey(item.MenuInstance.Name) Then
                Me.cacheInstances.Add(item.MenuInstance.Name, New List(Of OBJSimpleMenu))
            End If

            If Not cacheInstances(item.MenuInstance.Name).Contains(item) Then
                cacheInstances(item.MenuInstance.Name).Add(item)
            End If
        Next

    End Sub

    Public ReadOnly BidonInstanceName As String = "_bidon_"
    Public Property Kernel() As LMHypKernelWrp10.CLMKernel
        Get
            Return Me.m_kernel
        End Get
        Set(value As LMHypKernelWrp10.CLMKernel)
            Me.m_kernel = value
            ' Each assignment replaces the configuration manager and its cached state, and
            ' writes an empty configuration for the placeholder instance.
            Me.menuConfigurationManager = New MenuConfigurationManager(Me.Kernel)

            Me.menuConfigurationManager.SaveConfigurationToFile(Me.BidonInstanceName, MenuConfigurationFactory.CreateEmptyConfiguration())
        End Set
    End Property

    Protected cacheInstances As New Dictionary(Of String, List(Of OBJSimpleMenu))
    Protected menuConfigurationManager As MenuConfigurationManager

    ''' <summary>
    ''' Kernel must have been set, otherwise menuConfigurationManager is Nothing.
    ''' </summary>
    Public Sub InternalClearCache()
        Me.cacheInstances.Clear()
        Me.menuConfigurationManager.ClearCache(False)
    End Sub


End Class
