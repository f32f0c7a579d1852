''' <summary>
''' Moves a dictionary value from one key to another, overwriting any value already stored under the
''' target key.
''' </summary>
Friend Module DictionaryExtensions
    <System.Runtime.CompilerServices.Extension>
    Public Sub RenameKey(Of TKey, TValue)(ByVal dic As IDictionary(Of TKey, TValue), ByVal fromKey As TKey, ByVal toKey As TKey)
        Dim value = dic(fromKey)
        dic.Remove(fromKey)
        dic(toKey) = value
    End Sub
End Module
