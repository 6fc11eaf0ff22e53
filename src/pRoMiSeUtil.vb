Namespace pRoMiSeUtil
    Public Class pRoMiSeUtil
        ''' <summary>
        ''' Indexed by digit value, 0 to 9.
        ''' </summary>
        Private Shared ReadOnly Digits() As String = {"ศูนย์", "หนึ่ง", "สอง", "สาม", "สี่", "ห้า", "หก", "เจ็ด", "แปด", "เก้า"}
        ''' <summary>
        ''' Indexed by a digit's place within a group of up to six digits, from units to
        ''' hundred-thousands.
        ''' </summary>
        Private Shared ReadOnly Places() As String = {"", "สิบ", "ร้อย", "พัน", "หมื่น", "แสน"}

        'The amount read out in Thai as on a cheque: baht, then satang or "ถ้วน"
        Public Shared Function ConvertMoneyToAlphabet(ByVal amount As Decimal) As String
            ' Math.Round rounds halves to even; satang is then the fraction times 100, so 101.25
            ' gives 101 baht and 25 satang.
            amount = Math.Round(amount, 2)
            Dim baht As Decimal = Math.Floor(amount)
            Dim satang As Integer = (amount - baht) * 100
            Dim text As String = ""
            ' The baht part is written when there are baht or no satang, so 0 reads "ศูนย์บาทถ้วน"
            ' and 0.5 only "ห้าสิบสตางค์".
            If baht > 0 Or satang = 0 Then
                text = ReadNumber(baht) & "บาท"
            End If
            If satang = 0 Then
                Return text & "ถ้วน"
            End If
            Return text & ReadNumber(satang) & "สตางค์"
        End Function

        Private Shared Function ReadNumber(ByVal number As Decimal) As String
            If number = 0 Then
                Return Digits(0)
            End If
            Dim text As String = ""
            If number >= 1000000 Then
                ' The millions are read recursively, so 21000000 reads 21 plus "ล้าน" and the zero
                ' remainder adds nothing.
                text = ReadNumber(Math.Floor(number / 1000000)) & "ล้าน"
                number = number Mod 1000000
            End If
            Dim numberText As String = number.ToString("0")
            For i As Integer = 0 To numberText.Length - 1
                Dim digit As Integer = Val(numberText(i))
                Dim place As Integer = numberText.Length - 1 - i
                If digit = 0 Then
                    Continue For
                ElseIf place = 1 And digit = 1 Then
                    text &= Places(1)
                ElseIf place = 1 And digit = 2 Then
                    text &= "ยี่" & Places(1)
                ElseIf place = 0 And digit = 1 And text <> "" Then
                    text &= "เอ็ด"
                Else
                    text &= Digits(digit) & Places(place)
                End If
            Next
            Return text
        End Function
    End Class
End Namespace
