Option Explicit On

Partial Class PrideTor
  Friend Class Language
    Private Shared _LangId As Integer = 1031  ' Default-Lang-ID ist 1031

    ''' <summary>
    ''' Only 1031 and 1033 are accepted. Other values are ignored and the previous id stays.
    ''' </summary>
    Friend Shared Property LangId() As Integer
      Get
        Return _LangId
      End Get
      Set(ByVal value As Integer)
        Select Case value
          Case 1031, 1033
            _LangId = value
        End Select
      End Set
    End Property

    ''' <summary>
    ''' 10000 for English, matching the id ranges in Support.GetResource.
    ''' </summary>
    Friend Shared ReadOnly Property Offset() As Integer
      Get
        Select Case _LangId
          Case 1031
            Return 0
          Case 1033
            Return 10000
          Case Else
            Return 0
        End Select
      End Get
    End Property

  End Class
End Class
