' Converts amounts between tax-exclusive and tax-inclusive forms. The tax portion is computed,
' passed through a shared mcls4Out5in instance with the type, digit and judgment-digit settings,
' then added to or subtracted from the input. Set the public fields and call subTAXIN or
' subTAXOut, or use the two Get wrappers, which set every input except mintInHandanKeta.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class mclsTAX
    Public mintInType As Integer                '端数処理'
    Public mintInKeta As Integer                '端数桁数'
    Public mintTAX As Integer                   '現在消費税'
    Public mintInHandanKeta As Integer = 0      '端数判断桁数'
    Public mdecTAXInData As Decimal             '税込金額'
    Public mdecTAXOutData As Decimal            '税抜金額'


    ''' <summary>
    ''' Shared by both directions; its settings are overwritten before every call.
    ''' </summary>
    Dim mobj4Out5In As New mcls4Out5in

    '消費税算出データ（税抜・NET➔税込）
    Public Sub subTAXIN()
        Dim mdec消費税 As Decimal
        With mobj4Out5In
            ' Example: net 1000 at rate 10 gives tax 100 before adjustment.
            mdec消費税 = mdecTAXOutData * mintTAX / 100    '消費税を求める
            .mdecInData = mdec消費税    '消費税データを設定
            .mintInType = mintInType    '四捨五入
            .mintInKETA = mintInKeta    '小数点以下桁数
            .mintInHandanKeta = mintInHandanKeta    'データ判断桁数
            .sub4Out5In()           '指定処理を行う

            mdec消費税 = .mdecOutData   '処理後の消費税を求める
        End With
        mdecTAXInData = mdecTAXOutData + mdec消費税     '消費税込の金額

    End Sub

    '消費税算出データ（税込⇒税抜）
    Public Sub subTAXOut()
        Dim mdec消費税 As Decimal
        With mobj4Out5In
            ' Tax is taken out of the gross: 1100 at rate 10 gives 1100 * 10 / 110 = 100, so net
            ' is 1000.
            mdec消費税 = mdecTAXInData * mintTAX / (100 + mintTAX)    '消費税を求める
            .mdecInData = mdec消費税    '消費税データを設定
            .mintInType = mintInType    '四捨五入
            .mintInKETA = mintInKeta    '小数点以下桁数
            .mintInHandanKeta = mintInHandanKeta    'データ判断桁数
            .sub4Out5In()           '指定処理を行う

            mdec消費税 = .mdecOutData   '処理後の消費税を求める
        End With
        mdecTAXOutData = mdecTAXInData - mdec消費税     '消費税抜の金額
    End Sub

    '消費税込み金額　取得
    Public Function GetPriceWithTax(price As Decimal, rate As Decimal, decimals As Integer, roundingType As Integer) As Decimal
        mdecTAXOutData = price
        mintInType = roundingType
        mintInKeta = decimals
        ' rate is stored in an Integer field, so a fractional rate becomes a whole percent by
        ' banker's rounding (8.5 becomes 8).
        mintTAX = rate
        subTAXIN()
        Return mdecTAXInData
    End Function

    '消費税抜き金額　取得
    Public Function GetPriceWithoutTax(price As Decimal, rate As Decimal, decimals As Integer, roundingType As Integer) As Decimal
        mdecTAXInData = price
        mintInType = roundingType
        mintInKeta = decimals
        mintTAX = rate
        subTAXOut()
        Return mdecTAXOutData
    End Function

End Class
