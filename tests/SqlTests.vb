Imports Xunit

Public Class SqlTests

    ''' <summary>
    ''' Column names in the expected SQL are the property names with a leading int, str, lng or dec
    ''' removed; 更新日 has no such prefix and stays as it is.
    ''' </summary>
    Public Class 商品
        Public Property intID As Integer
        Public Property strName As String
        Public Property lngJAN As Long
        Public Property intPrintNo As Integer
        Public Property decPrice As Decimal
        Public Property 更新日 As Date
    End Class

    <Fact>
    Public Sub J11_Where句()
        Dim intMin As Integer = 3
        Dim objSql As New SqlCreator(Of 商品)
        ' The captured local intMin appears as the literal 3, the apostrophe is doubled, and each
        ' Where or Contains call adds one parenthesized term joined by AND.
        objSql.Where(Function(x) x.strName = "it's").Where(Function(x) x.intID >= intMin).Contains(Function(x) x.intID, New Integer() {1, 2})
        Assert.Equal("(Name = 'it''s') AND (ID >= 3) AND (ID IN (1,2))", objSql.WhereStatement)
    End Sub

    ' AND の中の OR は括弧付き、<> は文字列・数値とも、接頭辞だけを外した列名、空の Contains。
    <Fact>
    Public Sub Where句_括弧と不等号()
        Dim objSql As New SqlCreator(Of 商品)
        ' An empty list gives IN (NULL), which matches no row.
        objSql.Where(Function(x) (x.intID = 1 OrElse x.intPrintNo = 2) AndAlso x.strName <> "a").Where(Function(x) x.lngJAN <> 3).Contains(Function(x) x.intID, New Integer() {})
        Assert.Equal("((ID = 1 OR PrintNo = 2) AND Name <> 'a') AND (JAN <> 3) AND (ID IN (NULL))", objSql.WhereStatement)
    End Sub

    ' 小数と日付の値は地域設定によらず書き、日付は TIMESTAMP リテラルにする。
    <Fact>
    Public Sub Where句_小数と日付()
        Dim decPrice As Decimal = 1.5D
        Dim dtm更新日 As Date = #1/15/2024#
        Dim objCulture = Threading.Thread.CurrentThread.CurrentCulture
        ' German formatting would write 1.5 as 1,5, so this checks that values are written
        ' independently of the culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim objSql As New SqlCreator(Of 商品)
            objSql.Where(Function(x) x.decPrice >= decPrice AndAlso x.更新日 < dtm更新日)
            Assert.Equal("(Price >= 1.5 AND 更新日 < TIMESTAMP '2024-01-15 00:00:00')", objSql.WhereStatement)
        Finally
            ' Restored because the thread's culture would otherwise leak into later tests.
            Threading.Thread.CurrentThread.CurrentCulture = objCulture
        End Try
    End Sub

    ' 一つの Where の中の OR、文字列と Long の Contains。
    <Fact>
    Public Sub Where句_ORとContains()
        Dim objSql As New SqlCreator(Of 商品)
        ' A Nothing in the list becomes '' rather than NULL.
        objSql.Where(Function(x) x.intID < 2 OrElse x.lngJAN <= 5).Contains(Function(x) x.strName, {"a", "b'c", Nothing}).Contains(Function(x) x.lngJAN, New Long() {49L})
        Assert.Equal("(ID < 2 OR JAN <= 5) AND (Name IN ('a','b''c','')) AND (JAN IN (49))", objSql.WhereStatement)
    End Sub

    <Fact>
    Public Sub J12_OrderBy句()
        Dim objSql As New SqlCreator(Of 商品)
        objSql.OrderBy(Function(x) x.intID).ThenByDescending(Function(x) x.strName)
        ' Ascending columns carry no ASC, and the terms follow a leading space and are separated
        ' by " , ".
        Assert.Equal(" Order By ID , Name DESC", objSql.OrderByStatement)
        ' A fresh creator is used, so the expected text holds only the second chain.
        objSql = New SqlCreator(Of 商品)
        objSql.OrderByDescending(Function(x) x.lngJAN).ThenBy(Function(x) x.intID)
        Assert.Equal(" Order By JAN DESC , ID", objSql.OrderByStatement)
    End Sub

End Class
