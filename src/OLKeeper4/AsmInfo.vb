''' <summary>
''' Holds one constant text describing the assembly, written in German.
''' </summary>
Class AsmInfo
    Friend Const Description As String = "Addin für Microsoft Outlook"
End Class
