' cls共通 を呼ぶ側の例: 税込金額、和暦、JAN のチェックデジット、データベースの最新棚卸日。
Module Program

    Sub Main(args As String())
        Dim objTAX As New cls共通.mclsTAX
        ' The fourth argument selects rounding: 1234 × 1.08 = 1332.72, and with 0 this gives 1333,
        ' as the calculation test expects.
        Console.WriteLine("1234 税込(8%・四捨五入): " & objTAX.GetPriceWithTax(1234D, 8D, 0, 0))

        Dim obj和暦 As New cls共通.mcls和暦西暦
        With obj和暦
            .mintYYYYMMDD = 20190501
            .Fnc西暦_To_和暦()
            Console.WriteLine("20190501: " & .mStr元号 & .mintYY & "年")
        End With

        Dim objJAN As New cls共通.mClsＪＡＮ管理
        With objJAN
            ' The input has twelve digits, and the appended check digit makes 4901234567894,
            ' matching the JAN tests.
            .mlngInJAN = 490123456789
            .fncＪＡＮ_Chk_Add()
            Console.WriteLine("490123456789 チェックデジット付き: " & .mlngOutJAN)
        End With

        ' 会社・店舗・日付は引数で(既定 1 1 今日)。
        Dim obj棚卸 As New cls共通.mCls棚卸日取得
        With obj棚卸
            ' CInt throws on a non-numeric argument, and in that case there is no fallback to the
            ' default.
            .mintInKaisyaCd = If(args.Length > 0, CInt(args(0)), 1)
            .mintInCd = If(args.Length > 1, CInt(args(1)), 1)
            .mintInTan_Date = If(args.Length > 2, CInt(args(2)), CInt(Format(Now, "yyyyMMdd")))
            ' mintOutTan_Date stays 0 when there is no stocktake date on or before the given day.
            .fnc棚卸日取得()
            Console.WriteLine("会社 " & .mintInKaisyaCd & " 店舗 " & .mintInCd & " の " & .mintInTan_Date & " 以前の最新棚卸日: " & .mintOutTan_Date)
        End With
    End Sub

End Module
