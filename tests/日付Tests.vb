Imports Xunit

Public Class 日付Tests

    <Fact>
    Public Sub J8_日付範囲()
        Dim obj日付 As New mCls日付管理
        With obj日付
            .mint期首 = 4
            ' Week start 1 is Sunday here: 20240115 is a Monday, and its week starts on 20240114.
            .mint週開始 = 1
            .mintStartDate = 20240115
            .mintEndDate = 20240314
            Assert.True(.Fnc日付範囲取得())
            Assert.Equal(202401, .mintStart年月度)
            Assert.Equal(202403, .mintEnd年月度)
            ' January comes before the April start of the fiscal year, so it belongs to fiscal
            ' 2023.
            Assert.Equal(2023, .mintStart年度)
            ' The day count is inclusive: 17 days of January, 29 of leap February and 14 of March
            ' make 60.
            Assert.Equal(60, .mint通算日数)
            Assert.Equal(1, .mint通算月数)
            Assert.Equal(0, .mint年齢年)
            Assert.Equal(1, .mint年齢月)
            ' The difference is counted like an age: Jan 15 to Feb 15 is one month, then 14 days
            ' to Feb 29 and 14 more to Mar 14 make 28.
            Assert.Equal(28, .mint年齢日)
            Assert.Equal(20240114, .mintStart週日付)
            Assert.Equal(20240316, .mintEnd週日付)
            ' Week 1 begins on Sunday 20231231, so 20240114 opens week 3, and the week from
            ' 20240310 is week 11.
            Assert.Equal(3, .mintStart週)
            Assert.Equal(11, .mintEnd週)

            .mintStartDate = 20240315
            ' A start after the end is rejected, and the next case is an impossible date.
            Assert.False(.Fnc日付範囲取得())
            .mintStartDate = 20240230
            Assert.False(.Fnc日付範囲取得())
        End With
    End Sub

    ' 締日 20: 21日以降は翌月度。経過日数は実際の開始日から数える。
    <Fact>
    Public Sub 日付範囲_締日()
        Dim obj日付 As New mCls日付管理
        With obj日付
            .mint期首 = 4
            .mint締日 = 20
            .mint週開始 = 1
            .mintStartDate = 20240125
            .mintEndDate = 20240320
            Assert.True(.Fnc日付範囲取得())
            ' The 25th is past the closing day, so January 25 falls in the February period.
            Assert.Equal(202402, .mintStart年月度)
            Assert.Equal(202403, .mintEnd年月度)
            .mintEndDate = 20240321
            Assert.True(.Fnc日付範囲取得())
            Assert.Equal(202404, .mintEnd年月度)
            Assert.Equal(2024, .mintEnd年度)
            .mintEndDate = 20240314
            Assert.True(.Fnc日付範囲取得())
            Assert.Equal(1, .mint年齢月)
            ' Jan 25 to Feb 25 is one month, then 4 days to Feb 29 and 14 more to Mar 14 make 18.
            Assert.Equal(18, .mint年齢日)
        End With
    End Sub

    ' 第1週は1月1日以前の週開始日から。2023年1月1日は日曜、週開始は月曜。
    <Fact>
    Public Sub 日付範囲_週番号()
        Dim obj日付 As New mCls日付管理
        With obj日付
            .mint週開始 = 2
            .mintStartDate = 20230101
            .mintEndDate = 20230102
            Assert.True(.Fnc日付範囲取得())
            Assert.Equal(20221226, .mintStart週日付)
            Assert.Equal(1, .mintStart週)
            ' Week 1 runs from Monday 20221226 to Sunday 20230101, so Monday 20230102 starts week
            ' 2.
            Assert.Equal(2, .mintEnd週)
            .mintStartDate = 20230108
            .mintEndDate = 20230109
            Assert.True(.Fnc日付範囲取得())
            Assert.Equal(2, .mintStart週)
            Assert.Equal(3, .mintEnd週)
        End With
    End Sub

    <Fact>
    Public Sub J9_年月範囲()
        Dim obj日付 As New mCls日付管理
        With obj日付
            .mint期首 = 4
            .mintStart年月度 = 202305
            .mintEnd年月度 = 202308
            Assert.True(.Fnc年月範囲取得())
            Assert.Equal(20230401, .mintStart年日付)
            Assert.Equal(20240331, .mintEnd年日付)
            Assert.Equal(20230501, .mintStart月日付)
            Assert.Equal(20230831, .mintEnd月日付)
            Assert.Equal(20230401, .mintStart４半日付)
            ' Quarters start in April: May lies in April–June and August in July–September, whose
            ' end is 0930. The halves likewise span April–September.
            Assert.Equal(20230930, .mintEnd４半日付)
            Assert.Equal(20230401, .mintStart２半日付)
            Assert.Equal(20230930, .mintEnd２半日付)

            .mintStart年月度 = 202309
            ' The reused object keeps the end of 202308, so a start of 202309 is out of order.
            Assert.False(.Fnc年月範囲取得())
        End With
    End Sub

    ' 締日 20: 月度は前月21日から当月20日まで。
    <Fact>
    Public Sub 年月範囲_締日()
        Dim obj日付 As New mCls日付管理
        With obj日付
            .mint期首 = 4
            .mint締日 = 20
            .mintStart年月度 = 202305
            .mintEnd年月度 = 202308
            Assert.True(.Fnc年月範囲取得())
            Assert.Equal(20230321, .mintStart年日付)
            Assert.Equal(20240320, .mintEnd年日付)
            Assert.Equal(20230421, .mintStart月日付)
            Assert.Equal(20230820, .mintEnd月日付)
            Assert.Equal(20230321, .mintStart４半日付)
            Assert.Equal(20230920, .mintEnd４半日付)
            Assert.Equal(20230920, .mintEnd２半日付)
        End With
    End Sub

    <Fact>
    Public Sub J10_年範囲()
        Dim obj日付 As New mCls日付管理
        With obj日付
            .mint期首 = 4
            .mintStart年度 = 2023
            .mintEnd年度 = 2024
            Assert.True(.Fnc年範囲取得())
            ' Fiscal 2024 runs from April 2024 to March 2025.
            Assert.Equal(202304, .mintStart年月度)
            Assert.Equal(202503, .mintEnd年月度)
            ' Fnc年月範囲取得 reads the 年月度 values just set by Fnc年範囲取得.
            Assert.True(.Fnc年月範囲取得())
            Assert.Equal(20250331, .mintEnd年日付)

            .mint期首 = 1
            ' When the year starts in January, fiscal and calendar years coincide.
            Assert.True(.Fnc年範囲取得())
            Assert.Equal(202301, .mintStart年月度)
            Assert.Equal(202412, .mintEnd年月度)
        End With
    End Sub

End Class
