Namespace pRoMiSeUtil
    Public Class pRoMiSeUtil
        ''' <summary>
        ''' Indexed directly by the numbers 0 to 19; index 0 is empty, so a zero remainder adds no
        ''' word.
        ''' </summary>
        Private Shared ReadOnly Ones() As String = {"", "One", "Two", "Three", "Four", "Five", "Six", "Seven", "Eight", "Nine", "Ten",
            "Eleven", "Twelve", "Thirteen", "Fourteen", "Fifteen", "Sixteen", "Seventeen", "Eighteen", "Nineteen"}
        ''' <summary>
        ''' Indexed by the tens digit 2 to 9; Words uses it only for 20 to 99.
        ''' </summary>
        Private Shared ReadOnly Tens() As String = {"", "", "Twenty", "Thirty", "Forty", "Fifty", "Sixty", "Seventy", "Eighty", "Ninety"}

        ' The amount in English words, in baht and satang, rounded to 2 places.
        Public Shared Function ConvertMoneyToAlphabet(ByVal amount As Decimal) As String
            ' Rounding away from zero turns 19.005 into 1901 satang; CLng throws OverflowException
            ' beyond the Long range.
            Dim satangs As Long = CLng(Math.Round(amount, 2, MidpointRounding.AwayFromZero) * 100)
            ' Below one baht (fewer than 100 satang), the baht part says Zero, since Words(0)
            ' would be empty.
            Dim baht As String = If(satangs < 100, "Zero", Words(satangs \ 100)) & " Baht "
            Return baht & If(satangs Mod 100 = 0, "Only", Words(satangs Mod 100) & " Satang")
        End Function

        Private Shared Function Words(ByVal n As Long) As String
            ' Each branch splits off the high part and recurses on the rest; Trim removes the
            ' space left when the rest is 0, so 2500000 gives "Two Million Five Hundred Thousand".
            If n >= 1000000 Then Return (Words(n \ 1000000) & " Million " & Words(n Mod 1000000)).Trim
            If n >= 1000 Then Return (Words(n \ 1000) & " Thousand " & Words(n Mod 1000)).Trim
            If n >= 100 Then Return (Ones(CInt(n \ 100)) & " Hundred " & Words(n Mod 100)).Trim
            If n >= 20 Then Return (Tens(CInt(n \ 10)) & " " & Ones(CInt(n Mod 10))).Trim
            Return Ones(CInt(n))
        End Function
    End Class
End Namespace
