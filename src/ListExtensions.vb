' Swaps a list item with its neighbour above or below. The CanMove checks report whether an index
' has that neighbour, and the Move methods assume the caller has checked first.
Imports System.Runtime.CompilerServices

Public Module ListExtensions
    <Extension>
    Public Function CanMoveUp(Of T)(ByVal list As IList(Of T), ByVal indexToMove As Integer) As Boolean
        Return indexToMove > 0 And indexToMove <= list.Count - 1
    End Function
    <Extension>
    Public Function CanMoveDown(Of T)(ByVal list As IList(Of T), ByVal indexToMove As Integer) As Boolean
        ' For a list of 3 items, only indexes 0 and 1 can move down, because index 2 has nothing
        ' below it.
        Return indexToMove >= 0 And indexToMove < (list.Count - 1)
    End Function
    <Extension>
    Public Sub MoveUp(Of T)(ByVal list As IList(Of T), ByVal indexToMove As Integer)
        Dim temp As T = list(indexToMove - 1)

        list(indexToMove - 1) = list(indexToMove)
        list(indexToMove) = temp
    End Sub
    <Extension>
    Public Sub MoveDown(Of T)(ByVal list As IList(Of T), ByVal indexToMove As Integer)
        Dim temp As T = list(indexToMove + 1)

        list(indexToMove + 1) = list(indexToMove)
        list(indexToMove) = temp
    End Sub
End Module
