''' <summary>
''' Checks a given string against a value assembled at run time. GetP fills a ten-entry index array
''' and joins the single characters of a fixed literal at those positions, in array order. Check
''' returns True only when the input equals that joined string.
''' </summary>
Module modPwd
    Public Function Check(ByVal pwd As String) As Boolean
        If pwd = GetP() Then Return True
        Return False
    End Function

    Public Function GetP() As String
        Dim irc As Integer, s1 As String, s2 As String, i As Integer
        Dim iPar(9) As Integer

        s1 = ""
        s2 = ""
        irc = -1
        irc = irc + 1 : iPar(irc) = 2
        irc = irc + 1 : iPar(irc) = 5
        irc = irc + 1 : iPar(irc) = 6
        irc = irc + 1 : iPar(irc) = 12
        irc = irc + 1 : iPar(irc) = 9
        irc = irc + 1 : iPar(irc) = 20
        irc = irc + 1 : iPar(irc) = 46
        irc = irc + 1 : iPar(irc) = 32
        irc = irc + 1 : iPar(irc) = 59
        irc = irc + 1 : iPar(irc) = 6

        s1 = "9NRW[=Bj\?kc]J)K0S?;)h\u,<EfNkL*sI@CbCXUJC%?O`$e - |T` MRnIrXaZa"

        For i = 0 To UBound(iPar)
            s2 = s2 & s1.Substring(iPar(i), 1)
        Next i

        Return s2
    End Function

End Module
