Namespace pRoMiSeUtil
    Public Class pRoMiSeUtil
        ' The amount in Thai words: baht, then "บาทถ้วน", or "บาท", the satang and "สตางค์".
        Public Shared Function ConvertMoneyToAlphabet(ByVal amount As Decimal) As String
            ' Working in whole satang means rounding happens once for both parts. Decimal
            ' Math.Round rounds a half to even, so 0.125 becomes 12 satang. For example, 1669.2
            ' gives 166920, which splits into 1669 baht and 20 satang.
            Dim totalSatang As Long = CLng(Math.Round(amount * 100))
            Dim baht As Long = totalSatang \ 100, satang As Long = totalSatang Mod 100
            If satang = 0 Then Return ThaiNumber(baht) & "บาทถ้วน"
            ' An amount under one baht names only the satang: 0.5 gives ThaiNumber(50) followed by
            ' the satang word.
            If baht = 0 Then Return ThaiNumber(satang) & "สตางค์"
            Return ThaiNumber(baht) & "บาท" & ThaiNumber(satang) & "สตางค์"
        End Function

        Private Shared Function ThaiNumber(ByVal number As Long) As String
            Dim digitNames() As String = {"ศูนย์", "หนึ่ง", "สอง", "สาม", "สี่", "ห้า", "หก", "เจ็ด", "แปด", "เก้า"}
            Dim placeNames() As String = {"", "สิบ", "ร้อย", "พัน", "หมื่น", "แสน"}
            If number = 0 Then Return digitNames(0)
            Dim digits As String = number.ToString()
            Dim result As String = ""
            For i As Integer = 0 To digits.Length - 1
                ' position counts digits from the right, and place repeats every six digits, so
                ' position 6 is place 0 again and gets the millions word after it.
                Dim position As Integer = digits.Length - 1 - i
                Dim digit As Integer = AscW(digits(i)) - AscW("0"c)
                Dim place As Integer = position Mod 6
                ' In the tens place, a 1 writes placeNames(1) alone and a 2 writes a prefix before
                ' it. A final 1 after any other digit uses its own word, so 21 ends with that
                ' word, and so does 101.
                If digit = 1 AndAlso place = 1 Then
                    result &= placeNames(1)
                ElseIf digit = 2 AndAlso place = 1 Then
                    result &= "ยี่" & placeNames(1)
                ElseIf digit = 1 AndAlso place = 0 AndAlso i > 0 Then
                    result &= "เอ็ด"
                ElseIf digit <> 0 Then
                    result &= digitNames(digit) & placeNames(place)
                End If
                ' Zero digits write nothing, but the millions word still follows place 0, so
                ' 1000000 gives digitNames(1) followed only by the millions word.
                If place = 0 AndAlso position > 0 Then result &= "ล้าน"
            Next
            Return result
        End Function
    End Class
End Namespace
