Partial Class PrideTor

  ''' <summary>
  ''' Exposes the wrapped Outlook item through late binding.
  ''' </summary>
  Friend Interface IOutlookItem
    ReadOnly Property MsItem() As Object
  End Interface

End Class
