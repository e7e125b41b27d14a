Public Class Name
    ''' <summary>
    ''' Returns wordCount words from a generator seeded with PCInfo.Seed + seed, so the same pair always
    ''' gives the same text. Every word is followed by a space, so the result ends with one.
    ''' </summary>
    Public Shared Function Create(ByVal seed As Integer, ByVal wordCount As Integer)
        Dim conso As String
        Dim Length As Integer
        Dim rnd As New Random(PCInfo.Seed + seed)
        ' Chosen once, so all words share one length: the inclusive loop gives Length + 1 letters,
        ' 4 to 8.
        Length = rnd.Next(3, 8)
        Dim name As String
        Dim cons As Boolean
        Dim vow As String = "aeiou"
        conso = "bcdfghjklmnpqrstvwxyz"
        cons = True
        name = ""
        For word = 0 To wordCount - 1
            For r = 0 To Length
                If r = 0 Then
                    If rnd.Next(0, 100) > 50 Then
                        name += vow.Substring(rnd.Next(0, vow.Length), 1).ToUpper
                    Else
                        name += conso.Substring(rnd.Next(0, conso.Length), 1).ToUpper
                        cons = False
                    End If
                Else
                    ' After the first letter, vowels and consonants alternate. cons carries over
                    ' from the previous word.
                    If Not cons Then
                        name += vow.Substring(rnd.Next(0, vow.Length), 1)
                        cons = True
                    Else
                        name += conso.Substring(rnd.Next(0, conso.Length), 1)
                        cons = False
                    End If
                End If
            Next
            name += " "
        Next

        Return name
    End Function
End Class
