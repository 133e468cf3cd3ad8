''' <summary>
''' Receives Outlook close notifications; BeforeClose reports its decision through the ByRef Action
''' argument.
''' </summary>
Public Interface IOutlookClose

    Sub BeforeClose(ByVal CloseRequestedBy As Application.CloseRequest, ByRef Action As Application.CloseResult)
    Sub Quit()
End Interface
