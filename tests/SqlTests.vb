Imports Xunit

Public Class SqlTests

    Public Class 商品
        Public Property intID As Integer
        Public Property strName As String
        Public Property lngJAN As Long
    End Class

    <Fact>
    Public Sub J11_Where句()
        Dim intMin As Integer = 3
        Dim objSql As New SqlCreator(Of 商品)
        objSql.Where(Function(x) x.strName = "it's").Where(Function(x) x.intID >= intMin).Contains(Function(x) x.intID, New Integer() {1, 2})
        Assert.Equal("(Name = 'it''s') AND (ID >= 3) AND (ID IN (1,2))", objSql.WhereStatement)
    End Sub

    ' 一つの Where の中の OR、文字列と Long の Contains。
    <Fact>
    Public Sub Where句_ORとContains()
        Dim objSql As New SqlCreator(Of 商品)
        objSql.Where(Function(x) x.intID < 2 OrElse x.lngJAN <= 5).Contains(Function(x) x.strName, {"a", "b'c", Nothing}).Contains(Function(x) x.lngJAN, New Long() {49L})
        Assert.Equal("(ID < 2 OR JAN <= 5) AND (Name IN ('a','b''c','')) AND (JAN IN (49))", objSql.WhereStatement)
    End Sub

    <Fact>
    Public Sub J12_OrderBy句()
        Dim objSql As New SqlCreator(Of 商品)
        objSql.OrderBy(Function(x) x.intID).ThenByDescending(Function(x) x.strName)
        Assert.Equal(" Order By ID , Name DESC", objSql.OrderByStatement)
        objSql = New SqlCreator(Of 商品)
        objSql.OrderByDescending(Function(x) x.lngJAN).ThenBy(Function(x) x.intID)
        Assert.Equal(" Order By JAN DESC , ID", objSql.OrderByStatement)
    End Sub

End Class
