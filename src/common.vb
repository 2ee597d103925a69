''' <summary>
''' Turns text into a short slug of ASCII letters, digits and single dashes.
''' </summary>
Public Class common

    '------------------------------------------------------------------
    Public Shared Function search_str_replace(ByVal strrep As String) As String

        Dim array_suchstring As New List(Of String)

        For i = 0 To strrep.Length - 1
            If "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789".Contains(strrep.Substring(i, 1)) Then


                array_suchstring.Add(strrep.Substring(i, 1))

            Else

                array_suchstring.Add("-")

            End If

        Next

        strrep = String.Join("", array_suchstring.ToArray)


        ' Runs of dashes collapse to one, so "x, y" becomes "x--y" and then "x-y".
        strrep = System.Text.RegularExpressions.Regex.Replace(strrep, "-{2,}", "-")
        array_suchstring.Clear()

        ' Text over 80 characters is cut to 75, and text of 76 to 80 characters is kept whole.
        If strrep.Length > 80 Then strrep = strrep.Substring(0, 75)

        Return strrep
    End Function

End Class
