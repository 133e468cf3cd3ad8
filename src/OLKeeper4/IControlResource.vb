Partial Class PrideTor

  ''' <summary>
  ''' Supplies the form to label and resource texts by numeric id.
  ''' </summary>
  Friend Interface IControlResource

    ReadOnly Property Formular() As System.Windows.Forms.Form
    Function GetResource(ByVal Tag As Integer) As String

  End Interface

End Class
