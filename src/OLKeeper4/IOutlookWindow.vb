Partial Class PrideTor

  ''' <summary>
  ''' Read-only view of an Outlook window. IsInspector tells an Inspector from an Explorer.
  ''' </summary>
  Friend Interface IOutlookWindow

#Region " Properties "
    ReadOnly Property Caption() As String
    ReadOnly Property MsgClass() As String
    ReadOnly Property IsInspector() As Boolean
    ReadOnly Property MsWindow() As Object
#End Region

  End Interface

End Class
