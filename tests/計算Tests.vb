Imports Xunit

Public Class 計算Tests

    <Fact>
    Public Sub J1_消費税_税込と税抜()
        Dim objTAX As New mclsTAX
        ' 1234 × 1.08 = 1332.72: with a fourth argument of 0 it becomes 1333, and with 1 it
        ' becomes 1332.
        Assert.Equal(1333D, objTAX.GetPriceWithTax(1234D, 8D, 0, 0))
        Assert.Equal(1332D, objTAX.GetPriceWithTax(1234D, 8D, 0, 1))
        Assert.Equal(1000D, objTAX.GetPriceWithoutTax(1100D, 10D, 0, 0))
        With objTAX
            .mintTAX = 8
            .mintInType = 0
            ' One decimal place keeps 1332.7. Back again, 1332.7 / 1.08 = 1233.98… rounds to
            ' 1234.0, which Decimal equality treats as 1234.
            .mintInKeta = 1
            .mdecTAXOutData = 1234D
            .subTAXIN()
            Assert.Equal(1332.7D, .mdecTAXInData)
            .subTAXOut()
            Assert.Equal(1234D, .mdecTAXOutData)
        End With
    End Sub

    <Fact>
    Public Sub J2_歩積み_両方向()
        Dim obj歩積み As New mcls歩積み
        With obj歩積み
            .mdecBUDUMIP = 10D
            .mdecBUDUMIOutData = 1000D
            .subBUDUMIIN()
            ' 1000 plus 10% is 1100, and dividing 1100 by 1.1 restores 1000.
            Assert.Equal(1100D, .mdecBUDUMIInData)
            .mdecBUDUMIInData = 1100D
            .mdecBUDUMIOutData = 0D
            .subBUDUMIOut()
            Assert.Equal(1000D, .mdecBUDUMIOutData)
        End With
    End Sub

    ' 種類(0 四捨五入・1 切り捨て・2 切り上げ)、桁数、端数判断桁数。
    <Theory>
    <InlineData(2.5, 0, 0, 0, 3.0)>
    <InlineData(1.25, 0, 1, 0, 1.3)>
    <InlineData(1.99, 1, 0, 0, 1.0)>
    <InlineData(1.001, 2, 0, 0, 2.0)>
    <InlineData(-1.001, 2, 0, 0, -2.0)>
    <InlineData(1.001, 2, 0, 1, 1.0)>
    Public Sub J3_端数処理(dblIn As Double, intType As Integer, intKeta As Integer, intHandan As Integer, dblOut As Double)
        Dim obj4Out5In As New mcls4Out5in
        With obj4Out5In
            .mdecInData = CDec(dblIn)
            .mintInType = intType
            .mintInKETA = intKeta
            .mintInHandanKeta = intHandan
            ' 2.5 rounds away from zero to 3, and 1.25 becomes 12.5, then 13, then 1.3. The
            ' ceiling of -1.001 adds Sign(-0.001) to Fix, giving -2. With one judging digit, 1.001
            ' is cut to 1.0 first, so nothing rounds up.
            .sub4Out5In()
            Assert.Equal(CDec(dblOut), .mdecOutData)
        End With
    End Sub

    <Fact>
    Public Sub J4_和暦西暦_元号の境()
        Dim obj和暦 As New mcls和暦西暦
        With obj和暦
            .mintYYYYMMDD = 20190430
            Assert.True(.Fnc西暦_To_和暦())
            ' The day before the era change still gives Heisei 31, with the letter H.
            Assert.Equal("H", .mstrGengo)
            Assert.Equal(31, .mintYY)
            .mintYYYYMMDD = 20190501
            Assert.True(.Fnc西暦_To_和暦())
            ' The full era name is read from mStr元号, unlike the letter in mstrGengo checked above.
            Assert.Equal("令和", .mStr元号)
            Assert.Equal(1, .mintYY)
            .mstrGengo = "S"
            .mintYY = 64
            Assert.True(.Fnc和暦_To_西暦())
            ' Showa 64 is 1989.
            Assert.Equal(1989, .mintYYYY)
            .mstrGengo = "X"
            Assert.False(.Fnc和暦_To_西暦())
        End With
    End Sub

End Class
