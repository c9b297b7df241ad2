Imports Xunit

Public Class JANTests

    <Fact>
    Public Sub J5_JANチェック_商品コードとメーカー()
        Dim objJAN As New mClsＪＡＮ管理
        With objJAN
            ' The weighted sum of the first twelve digits (weights 1,3,1,3…) is 126, and 130 − 126
            ' gives the final 4.
            .mlngInJAN = 4901234567894
            Assert.True(.fncＪＡＮ_Chk())
            Assert.Equal(4901234567894, .mlngOutJAN)
            ' The maker is the company prefix without its leading 49, so 4901234 becomes 1234.
            Assert.Equal(1234, .mintMaker)
            .mlngInJAN = 4901234567895
            Assert.False(.fncＪＡＮ_Chk())
            .mlngInJAN = 0
            Assert.False(.fncＪＡＮ_Chk())
            ' 桁数未満のコードはチェックなしでそのまま。
            .mlngInJAN = 12345
            Assert.True(.fncＪＡＮ_Chk())
            Assert.Equal(12345, .mlngOutJAN)
            Assert.Equal(12345, .mlngInJAN)
        End With
    End Sub

    ' メーカーの範囲: 8桁 49、13桁 49・45・456～459、11桁(UPC-A)、どれでもないもの。
    <Theory>
    <InlineData(49123456L, 1234)>
    <InlineData(4501234567896L, 1234)>
    <InlineData(4560123456789L, 6012345)>
    <InlineData(12345678905L, 12345)>
    <InlineData(4001234567891L, 0)>
    Public Sub JANチェック_メーカー範囲(lngJAN As Long, intMaker As Integer)
        Dim objJAN As New mClsＪＡＮ管理
        With objJAN
            .mlngInJAN = lngJAN
            Assert.True(.fncＪＡＮ_Chk())
            ' 49123456 gives 1234, 4501234… gives 1234, 4560123… gives 6012345, and the 11-digit
            ' UPC-A (its leading 0 dropped) gives 12345. A 40 prefix gives 0.
            Assert.Equal(intMaker, .mintMaker)
        End With
    End Sub

    ' UPC-E は6桁目で UPC-A に展開してからチェックデジットを求める。
    <Theory>
    <InlineData(123450L, 1234505L)>
    <InlineData(123453L, 1234531L)>
    <InlineData(123454L, 1234543L)>
    <InlineData(123457L, 1234572L)>
    Public Sub JANチェック_UPC_E展開(lngIn As Long, lngOut As Long)
        Dim objJAN As New mClsＪＡＮ管理
        With objJAN
            ' 123450 ends in 0, so it expands to UPC-A 01200000345. Weights 3,1,3… sum to 35, so
            ' check digit 5 is appended to the UPC-E code, giving 1234505.
            .mlngInJAN = lngIn
            Assert.True(.fncＪＡＮ_Chk_Add())
            Assert.Equal(lngOut, .mlngOutJAN)
            .mlngInJAN = lngOut
            Assert.True(.fncＪＡＮ_Chk())
        End With
    End Sub

    <Fact>
    Public Sub J6_チェックデジット付加()
        Dim objJAN As New mClsＪＡＮ管理
        With objJAN
            .mlngInJAN = 490123456789
            Assert.True(.fncＪＡＮ_Chk_Add())
            Assert.Equal(4901234567894, .mlngOutJAN)
            ' Unlike fncＪＡＮ_Chk, this also extends a short code: for 12345, weights 3,1,3,1,3 from
            ' the right sum to 33, giving 7.
            .mlngInJAN = 12345
            Assert.True(.fncJAN_Chk_Add_All())
            Assert.Equal(123457, .mlngOutJAN)
        End With
    End Sub

    ' 02/04 ラベル: 種類 1・2 は下5桁を 0 にしてチェックデジットを付け、メーカーは 0。種類 0 は通常。
    <Fact>
    Public Sub チェックデジット付加_0204ラベル()
        Dim objJAN As New mClsＪＡＮ管理
        With objJAN
            .mint02LabelType = 1
            .mlngInJAN = 21234567890
            Assert.True(.fncＪＡＮ_Chk_Add())
            ' 21234567890 keeps 212345, its lower five digits are zeroed, and check digit 7 is
            ' added.
            Assert.Equal(212345000007, .mlngOutJAN)
            Assert.True(.mbln0204Label)
            .mlngInJAN = 212345678909
            Assert.True(.fncＪＡＮ_Chk())
            Assert.Equal(0, .mintMaker)

            ' Settings persist on the reused object, so the 02 type is reset before the 04 case is
            ' tested.
            .mint02LabelType = 0
            .mint04LabelType = 2
            .mlngInJAN = 41234567890
            Assert.True(.fncＪＡＮ_Chk_Add())
            Assert.Equal(412345000001, .mlngOutJAN)
            .mlngInJAN = 21234567890
            Assert.True(.fncＪＡＮ_Chk_Add())
            Assert.Equal(212345678909, .mlngOutJAN)
            Assert.False(.mbln0204Label)
        End With
    End Sub

    <Fact>
    Public Sub J7_顧客ラベル_権利者コード()
        Dim objJAN As New mClsＪＡＮ管理
        With objJAN
            .mintKYAKU_Label_CD = 21
            .mlngInJAN = 2112345678900
            Assert.True(.Fnc顧客ラベル処理())
            ' The label prefix 21 and the final check digit 0 are removed, leaving the ten-digit
            ' right-holder code.
            Assert.Equal(1234567890, .mlngOutJAN)
            .mlngInJAN = 123456789
            Assert.True(.Fnc顧客ラベル処理())
            ' A nine-digit code passes unchanged, while the eleven-digit code in the next test is
            ' a length error.
            Assert.Equal(123456789, .mlngOutJAN)
        End With
    End Sub

    ' エラーコード: 1 桁数、2 チェックデジット、3 ラベル鑑札サフィックス、4 権利者コード 0。
    <Theory>
    <InlineData(12345678901L, 21, 1)>
    <InlineData(2112345678901L, 21, 2)>
    <InlineData(2112345678900L, 22, 3)>
    <InlineData(2100000000005L, 21, 4)>
    Public Sub 顧客ラベル_エラーコード(lngJAN As Long, intLabel As Integer, intErr As Integer)
        Dim objJAN As New mClsＪＡＮ管理
        With objJAN
            .mintKYAKU_Label_CD = intLabel
            .mlngInJAN = lngJAN
            Assert.False(.Fnc顧客ラベル処理())
            ' Error 2 occurs because the check digit of 211234567890 is 0, error 3 because prefix
            ' 21 differs from label code 22, and error 4 because the ten digits after 21 are all
            ' zero.
            Assert.Equal(intErr, .mintErr_CD)
        End With
    End Sub

End Class
