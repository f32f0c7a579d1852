' Builds menu configurations for a kernel. The default configuration has three top-level elements,
' with two children under each of the first two, and font colours adjusted to the background. The
' empty configuration has KeepSameSizeInAllInstances turned off. In the default configuration,
' each element gets its own branch that is bound to the kernel and forced to root.
Imports LMHypKernelWrp10
Imports System.Diagnostics.CodeAnalysis

Public Module MenuConfigurationFactory
    Public Function CreateDefaultConfiguration(ByRef kernel As CLMKernel) As Model.MenuConfiguration
        Dim result As New Model.MenuConfiguration

        result.FixMissingValues()

        result.Elements.Add(New Model.MenuElement("Element 1", GetDefaultBranch(kernel)))
        result.Elements.Add(New Model.MenuElement("Element 2", GetDefaultBranch(kernel)))
        result.Elements.Add(New Model.MenuElement("Element 3", GetDefaultBranch(kernel)))

        ' Children are added under the first two top-level entries, and the third entry gets none.
        result.Elements(0).Children.Add(New Model.MenuElement("Element 1-1 ", GetDefaultBranch(kernel)))
        result.Elements(0).Children.Add(New Model.MenuElement("Element 1-2", GetDefaultBranch(kernel)))
        result.Elements(1).Children.Add(New Model.MenuElement("Element 2-1 ", GetDefaultBranch(kernel)))
        result.Elements(1).Children.Add(New Model.MenuElement("Element 2-2", GetDefaultBranch(kernel)))
        ' A new or reset menu gets text that reads on its palette background.
        Dim cssBuilder As New MenuCSSBuilder(kernel)
        cssBuilder.EnsureFontColorIsCompatibleWithBackground(result)

        Return result
    End Function

    Private Function GetDefaultBranch(ByRef kernel As CLMKernel) As CLMBranch
        ' A new branch is created on every call, so no two elements share one CLMBranch object.
        Dim result As New CLMBranch
        result.SetKernel(kernel)
        result.SetForceRoot(True)
        Return result
    End Function

    Public Function CreateEmptyConfiguration() As Model.MenuConfiguration
        Dim result = New Model.MenuConfiguration
        result.FixMissingValues()
        result.KeepSameSizeInAllInstances = False
        Return result
    End Function
End Module
