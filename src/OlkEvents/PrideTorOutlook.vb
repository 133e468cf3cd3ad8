' Hands out increasing string keys ("1", "2", …) from a shared counter for Explorer wrappers.
Partial Class PrideTorOutlook
    Friend Shared Function GetNextKey() As String
        m_nNextKey += 1
        Return m_nNextKey.ToString()
    End Function

    Private Shared m_nNextKey As Integer
End Class
