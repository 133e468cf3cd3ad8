Partial Class PrideTor

  ''' <summary>
  ''' Supplies resource texts by numeric id for objects without a form.
  ''' </summary>
  Friend Interface IObjectResource

    Function GetResource(ByVal Tag As Integer) As String

  End Interface

End Class
