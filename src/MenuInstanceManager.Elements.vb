Imports LMSimpleMenu.Model
Imports Newtonsoft.Json

''' <summary>
''' The part of the instance manager that follows the elements: loading, changes and resets.
''' </summary>
Partial Public Class MenuInstanceManager

    ''' <summary>
    ''' Gives the element its own copy of its instance's configuration and registers it under that
    ''' name.
    ''' </summary>
    ''' <param name="element">The menu object to load</param>
    ''' <param name="createDefaultIfNotFound">Make a default configuration when none exists</param>
    ''' <remarks>Links come from the .branch file unless another element of the instance already holds them</remarks>
    Public Sub LoadedElement(element As OBJSimpleMenu, Optional createDefaultIfNotFound As Boolean = False)
        Dim elementInstanceName As String = element.MenuInstance.Name
        Dim config As MenuConfiguration = Me.menuConfigurationManager.GetConfiguration(elementInstanceName, createDefaultIfNotFound)
        If IsNothing(config) Then Return

        Dim isShared As Boolean = Me.cacheInstances.ContainsKey(elementInstanceName) AndAlso
            Me.cacheInstances(elementInstanceName).Any(Function(other) other IsNot element)
        If Not isShared Then
            element.MenuConfiguration = config
            config = Me.menuConfigurationManager.LoadBranchesConfigurationFromFile(element)
        End If

        element.MenuConfiguration = CopyConfiguration(config)
        For index As Integer = 0 To element.MenuConfiguration.Elements.Count - 1
            UpdateElementIDToVersion10_1_0_12Format(element.MenuConfiguration.Elements(index))
        Next

        Register(element)
    End Sub

    ''' <summary>
    ''' Records the element's configuration as its instance's current one.
    ''' </summary>
    ''' <param name="element">The changed menu object</param>
    ''' <param name="updateAllInstances">Give every other element of the instance a copy and regenerate it</param>
    ''' <remarks>Each keeps its own size unless KeepSameSizeInAllInstances</remarks>
    Public Sub ChangedElement(element As OBJSimpleMenu, Optional updateAllInstances As Boolean = False)
        Dim elementInstanceName As String = element.MenuInstance.Name
        Register(element)
        Me.menuConfigurationManager.UpdateConfiguration(elementInstanceName, element.MenuConfiguration)
        If Not updateAllInstances Then Return

        For Each other As OBJSimpleMenu In Me.cacheInstances(elementInstanceName).ToList()
            If other Is element Then Continue For
            Dim oldConfiguration As MenuConfiguration = other.MenuConfiguration
            other.MenuConfiguration = CopyConfiguration(element.MenuConfiguration)
            If oldConfiguration IsNot Nothing AndAlso Not other.MenuConfiguration.KeepSameSizeInAllInstances Then
                other.MenuConfiguration.Width = oldConfiguration.Width
                other.MenuConfiguration.Height = oldConfiguration.Height
            End If
            other.ReGenerate()
        Next
    End Sub

    ''' <summary>
    ''' Gives every element of the instance the default style, keeping its items and its size.
    ''' </summary>
    ''' <param name="name">The instance to reset</param>
    Public Sub ResetInstance(name As String)
        If Not Me.cacheInstances.ContainsKey(name) Then Return
        Dim styleApplier As New PresetStyleApplier

        For Each simpleMenu As OBJSimpleMenu In Me.cacheInstances(name)
            Dim width As Integer = simpleMenu.MenuConfiguration.Width, height As Integer = simpleMenu.MenuConfiguration.Height
            styleApplier.ApplyDefault(simpleMenu)
            simpleMenu.MenuConfiguration.Width = width
            simpleMenu.MenuConfiguration.Height = height
            simpleMenu.ReGenerate()
        Next
        If Me.cacheInstances(name).Any() Then Me.menuConfigurationManager.UpdateConfiguration(name, Me.cacheInstances(name).Last().MenuConfiguration)
    End Sub

    Protected Sub Register(element As OBJSimpleMenu)
        Dim elementInstanceName As String = element.MenuInstance.Name
        If Not Me.cacheInstances.ContainsKey(elementInstanceName) Then
            Me.cacheInstances.Add(elementInstanceName, New List(Of OBJSimpleMenu))
        End If
        If Not Me.cacheInstances(elementInstanceName).Contains(element) Then
            Me.cacheInstances(elementInstanceName).Add(element)
        End If
    End Sub

    ''' <summary>
    ''' A copy of its own: JSON round trip, then new branches copied from the source's.
    ''' </summary>
    Protected Function CopyConfiguration(config As MenuConfiguration) As MenuConfiguration
        Dim copy As MenuConfiguration = JsonConvert.DeserializeObject(Of MenuConfiguration)(JsonConvert.SerializeObject(config))
        Me.menuConfigurationManager.RecursiveBranchCopy(copy.Elements, config.Elements)
        Return copy
    End Function

End Class
