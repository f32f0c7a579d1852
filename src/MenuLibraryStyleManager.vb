Imports System.IO

''' <summary>
''' Manage the load of json file to build a MenuStyle
''' </summary>
''' <remarks></remarks>
Public Class MenuLibraryStyleManager

    Protected ReadOnly [extension] As String = ".json"
    ''' <summary>
    ''' Templates are looked up next to the executable, so the current working directory has no
    ''' effect.
    ''' </summary>
    Protected ReadOnly libraryLocation As String = System.IO.Path.Combine(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "Lib", "Materials", "SimpleMenuTemplates")
    Protected menuStyles As Dictionary(Of String, MenuStyle)
    ''' <summary>
    ''' Get All styles
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMenuStyles() As List(Of MenuStyle)
        Return menuStyles.Values.ToList()
    End Function

    Public Sub New()
        LoadAllStylesFromDisk()
    End Sub

    ''' <summary>
    ''' A missing folder leaves an empty dictionary, so the getters return empty lists instead
    ''' of failing on Nothing.
    ''' </summary>
    Protected Sub LoadAllStylesFromDisk()
        menuStyles = New Dictionary(Of String, MenuStyle)
        If Not Directory.Exists(libraryLocation) Then
            Return
        End If

        Dim filenames = Directory.EnumerateFiles(libraryLocation, "*.json")
        Dim filecontent As String = Nothing, oMenuStyle As MenuStyle = Nothing
        For Each filename As String In filenames
            ' A read error, or a MenuStyle constructor failure, propagates out of the class
            ' constructor.
            filecontent = System.IO.File.ReadAllText(filename)
            oMenuStyle = New MenuStyle(Path.GetFileNameWithoutExtension(filename), filecontent)
            ' Add throws if two files produce the same Name, and loading stops at that file.
            menuStyles.Add(oMenuStyle.Name, oMenuStyle)
        Next
    End Sub
    ''' <summary>
    ''' Return the list of name of all styles
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAvailableStylesName() As List(Of String)
        Return menuStyles.Keys.ToList()
    End Function

    ''' <summary>
    ''' Check for presence of a style
    ''' </summary>
    ''' <param name="name">name of the style</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasStyle(name As String) As Boolean
        Return menuStyles.ContainsKey(name)
    End Function

    ''' <summary>
    ''' Retrieve a style
    ''' </summary>
    ''' <param name="name">name of the style</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMenuStyle(name As String) As MenuStyle
        ' An unknown name yields Nothing rather than an exception, so callers must check the
        ' result.
        If menuStyles.ContainsKey(name) Then
            Return menuStyles(name)
        End If
        Return Nothing
    End Function
End Class
