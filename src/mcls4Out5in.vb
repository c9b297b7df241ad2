''' <summary>
''' 端数処理。mdecInData を mintInType(0 四捨五入・1 切り捨て・2 切り上げ)で小数点以下 mintInKETA 桁に丸め、
''' mdecOutData に返す。mintInHandanKeta が 0 より大きいときは、残す桁の下の その桁数だけで判断する。
''' </summary>
Public Class mcls4Out5in
    Public mdecInData As Decimal            '入力データ'
    Public mintInType As Integer            '端数処理'
    Public mintInKETA As Integer            '小数点以下桁数'
    Public mintInHandanKeta As Integer = 0  '端数判断桁数'
    Public mdecOutData As Decimal           '出力データ'

    Public Sub sub4Out5In()
        Dim dec桁 As Decimal = CDec(10 ^ mintInKETA)
        Dim dec判断桁 As Decimal = CDec(10 ^ mintInHandanKeta)
        Dim decData As Decimal

        decData = mdecInData * dec桁
        '判断桁より下は見ない'
        If mintInHandanKeta > 0 Then
            decData = Fix(decData * dec判断桁) / dec判断桁
        End If

        Select Case mintInType
            Case 1  '切り捨て'
                decData = Fix(decData)
            Case 2  '切り上げ'
                decData = Fix(decData) + Math.Sign(decData - Fix(decData))
            Case Else   '四捨五入'
                decData = Math.Round(decData, MidpointRounding.AwayFromZero)
        End Select

        mdecOutData = decData / dec桁
    End Sub
End Class
