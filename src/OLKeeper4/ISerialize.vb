Partial Class PrideTor

  ''' <summary>
  ''' Marks a class whose content can be saved and loaded as text, as DataListUnique does through
  ''' its Data property.
  ''' </summary>
  Friend Interface ISerialize
  End Interface

End Class
