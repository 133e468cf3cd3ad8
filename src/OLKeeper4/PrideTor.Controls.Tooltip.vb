Partial Class PrideTor
  Partial Friend Class ControlsTT
    ''' <summary>
    ''' Resource ids for a control's text and tooltip, where 0 means none. CaptionParams fill
    ''' placeholders in the caption text.
    ''' </summary>
    Friend Class ControlDescription
      Friend Caption As Integer = 0
      Friend CaptionParams() As String
      Friend ToolTip As Integer = 0
      Friend Sub New(ByVal iCaption As Integer)
        Caption = iCaption
      End Sub
      Friend Sub New(ByVal iCaption As Integer, ByVal iToolTip As Integer)
        Caption = iCaption
        ToolTip = iToolTip
      End Sub
      Friend Sub New(ByVal iCaption As Integer, ByVal iToolTip As Integer, ByVal ParamArray ar As String())
        Caption = iCaption
        ToolTip = iToolTip
        CaptionParams = ar
      End Sub
    End Class

    ''' <summary>
    ''' Tooltip id first, then one caption id per grid column or combo box item.
    ''' </summary>
    Friend Class GridColDescription
      Friend Caption() As Integer
      Friend ToolTip As Integer
      Friend Sub New(ByVal iToolTip As Integer, ByVal ParamArray iCaption() As Integer)
        Caption = iCaption
        ToolTip = iToolTip
      End Sub
    End Class
  End Class
End Class
