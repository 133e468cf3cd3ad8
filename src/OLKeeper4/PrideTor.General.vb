Option Explicit On

Partial Class PrideTor

#Region " Helper Classes "

  ''' <summary>
  ''' Ordered list of unique strings, stored in a VB Collection keyed by the value itself. Keys
  ''' compare without regard to case, so "abc" is rejected after "ABC". Indexes start at 1.
  ''' </summary>
  Friend Class DataListUnique
    Implements ISerialize

    Private _Coll As New Collection
    Private _Changed As Boolean = False
    Private _Delimiter As String = vbNewLine

    Friend Property Changed() As Boolean
      Get
        Return _Changed
      End Get
      Set(ByVal Value As Boolean)
        _Changed = Value
      End Set
    End Property

    Friend Property Delimiter() As String
      Set(ByVal Value As String)
        _Delimiter = Value
      End Set
      Get
        Return _Delimiter
      End Get
    End Property

    Friend Function Add(ByVal value As String) As Boolean
      If _Coll.Contains(value) = False Then
        _Coll.Add(value, value)
        Changed = True
        Return True
      End If
      Return False
    End Function

    ''' <summary>
    ''' Inserts before the first entry. An empty list simply adds the value.
    ''' </summary>
    Friend Function InsertFirst(ByVal value As String) As Boolean
      If _Coll.Count > 0 AndAlso _Coll.Contains(value) = False Then
        _Coll.Add(value, value, 1)
        Changed = True
        Return True
      End If
      If _Coll.Contains(value) Then Return False
      _Coll.Add(value, value)
      Changed = True
      Return True
    End Function

    ''' <summary>
    ''' True when at least one value was new.
    ''' </summary>
    Friend Function Add(ByVal NewList As DataListUnique) As Boolean
      Add = False
      For Each s As String In NewList._Coll
        If Add(s) Then Add = True
      Next
    End Function

    ''' <summary>
    ''' Marks the list as changed even when it was already empty.
    ''' </summary>
    Friend Sub Clear()
      If _Coll.Count > 0 Then
        _Coll = New Collection
      End If
      Changed = True
    End Sub

    Friend ReadOnly Property Count() As Integer
      Get
        Return _Coll.Count
      End Get
    End Property

    ''' <summary>
    ''' False for unknown names and for entries that are empty text.
    ''' </summary>
    Default Friend ReadOnly Property Contains(ByVal name As String) As Boolean
      Get
        Return String.IsNullOrEmpty(Item(name)) = False
      End Get
    End Property

    Friend ReadOnly Property Item(ByVal index As Integer) As String
      Get
        ' An index past the end gives Nothing. An index of 0 or below throws.
        Return If(_Coll.Count >= index, CStr(_Coll.Item(index)), Nothing)
      End Get
    End Property

    Friend ReadOnly Property Item(ByVal key As String) As String
      Get
        Return If(_Coll.Contains(key), CStr(_Coll.Item(key)), Nothing)
      End Get
    End Property

    Friend Sub Remove(ByVal index As Integer)
      If _Coll.Count >= index Then
        _Coll.Remove(index)
        Changed = True
      End If
    End Sub

    Friend Sub Remove(ByVal key As String)
      If _Coll.Contains(key) Then
        _Coll.Remove(key)
        Changed = True
      End If
    End Sub

    ''' <summary>
    ''' Each entry is followed by the delimiter, including the last one. The setter splits on the
    ''' first character of the delimiter only and trims each part. With CR LF, "a" CR LF "b" splits
    ''' into "a" and LF "b", and the trim gives "b". Changed is False after loading.
    ''' </summary>
    Friend Property Data() As String
      Get
        Dim s As String = ""
        For i = 1 To _Coll.Count
          s &= _Coll.Item(i) & _Delimiter
        Next
        Return s
      End Get
      Set(ByVal Value As String)
        Clear()
        If Value.Length > 0 Then
          Dim ar() As String = Value.Split(CChar(_Delimiter))
          Dim s As String = ""
          For i = 0 To ar.Length - 1
            s = ar(i).Trim
            If s.Length > 0 Then
              Add(s)
            End If
          Next
        End If
        Changed = False
      End Set
    End Property

    ''' <summary>
    ''' Data without the final delimiter.
    ''' </summary>
    Friend ReadOnly Property DataTrimmed() As String
      Get
        Dim s As String = Data
        If s.EndsWith(_Delimiter) Then
          Return s.Substring(0, s.Length - _Delimiter.Length)
        Else
          Return s
        End If
      End Get
    End Property

    Friend Sub New(Optional ByVal Delim As String = vbNewLine)
      _Delimiter = Delim
    End Sub

  End Class

#End Region

End Class
