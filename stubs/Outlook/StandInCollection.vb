' Part of the stand-ins of this folder for Outlook, Office and the MAPI library: the 1-based
' collection that their collections share.

''' <summary>A collection as Office's are: counted, 1-based, enumerable while it changes.</summary>
Public Class StandInCollection(Of T)
  Implements IEnumerable

  Friend ReadOnly List As New List(Of T)

  Public ReadOnly Property Count As Integer
    Get
      Return List.Count
    End Get
  End Property

  Default Public ReadOnly Property Item(ByVal Index As Integer) As T
    Get
      Return List(Index - 1)
    End Get
  End Property

  Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
    Return List.ToList().GetEnumerator()
  End Function
End Class
