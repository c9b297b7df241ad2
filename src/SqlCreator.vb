''' <summary>
''' 簡易SqlのためのWhere節を生成するクラス
''' </summary>
''' <typeparam name="T"></typeparam>
Public Class SqlCreator(Of T As Class)

    ''' <summary>
    ''' Each Where or Contains call adds one parenthesized condition; an empty list makes
    ''' WhereStatement an empty string.
    ''' </summary>
    Private _whereStatement As New List(Of String)()
    ''' <summary>
    ''' Starts empty and is only appended to; the result begins with a space, e.g. " Order By ID ,
    ''' Name DESC".
    ''' </summary>
    Private _orderByStatement As String = String.Empty

#Region "Property"
    Public ReadOnly Property WhereStatement() As String
        Get
            ' Two conditions give "(a) AND (b)", with no leading WHERE keyword.
            Return String.Join(" AND ", _whereStatement)
        End Get
    End Property

    Public ReadOnly Property OrderByStatement() As String
        Get
            Return _orderByStatement
        End Get
    End Property
#End Region

#Region "Where method"
    Public Function Where(predicate As System.Linq.Expressions.Expression(Of Func(Of T, Boolean))) As SqlCreator(Of T)
        ' A new visitor per call, because a visitor's text only accumulates.
        Dim visitor As New SqlExpressionVisitor()

        visitor.Visit(predicate)

        ' The parentheses keep an OR inside one predicate from binding across the AND joins.
        _whereStatement.Add("(" & visitor.Statement & ")")

        Return Me

    End Function
#End Region

#Region "Contains method"
    ''' <summary>
    ''' 指定された sequence に element が含まれているか確認します。
    ''' <code>Contains(x=>x.ID,{1,2,3})</code>
    ''' →id IN (1,2,3)
    ''' </summary>
    ''' <typeparam name="TKey">当クラスの型</typeparam>
    ''' <param name="keySelecter">select key(linq)</param>
    ''' <param name="values">比較などをしたい値群</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Contains(Of TKey)(keySelecter As System.Linq.Expressions.Expression(Of Func(Of T, TKey)), values As IEnumerable(Of Integer)) As SqlCreator(Of T)

        Dim visitor As New SqlExpressionVisitor()

        visitor.Visit(keySelecter)

        ' Integer values are written unquoted, e.g. {1,2,3} gives "(ID IN (1,2,3))"; an empty list
        ' gives "(ID IN (NULL))", which matches no row.
        _whereStatement.Add("(" & visitor.Statement & " IN (" & If(values.Any(), String.Join(",", values), "NULL") & "))")

        Return Me
    End Function

    ''' <summary>
    ''' 指定された sequence に element が含まれているか確認します。
    ''' </summary>
    ''' <typeparam name="TKey">当クラスの型</typeparam>
    ''' <param name="keySelecter">select key(linq)</param>
    ''' <param name="values">比較などをしたい値群</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Contains(Of TKey)(keySelecter As System.Linq.Expressions.Expression(Of Func(Of T, TKey)), values As IEnumerable(Of Long)) As SqlCreator(Of T)
        Dim visitor As New SqlExpressionVisitor()

        visitor.Visit(keySelecter)

        _whereStatement.Add("(" & visitor.Statement & " IN (" & If(values.Any(), String.Join(",", values), "NULL") & "))")

        Return Me
    End Function

    ''' <summary>
    ''' 指定された sequence に element が含まれているか確認します。
    ''' </summary>
    ''' <typeparam name="TKey">当クラスの型</typeparam>
    ''' <param name="keySelecter">select key(linq)</param>
    ''' <param name="values">比較などをしたい値群</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Contains(Of TKey)(keySelecter As System.Linq.Expressions.Expression(Of Func(Of T, TKey)), values As IEnumerable(Of String)) As SqlCreator(Of T)
        Dim visitor As New SqlExpressionVisitor()

        visitor.Visit(keySelecter)

        ' Nothing becomes an empty string and single quotes are doubled, so "it's" is written as
        ' 'it''s'.
        Dim escapedValues = values.Select(Function(v) If(v, String.Empty).Replace("'", "''"))

        ' Every value is quoted, giving "(Name IN ('a','b'))".
        _whereStatement.Add("(" & visitor.Statement & " IN ('" & String.Join("','", escapedValues) & "'))")

        Return Me
    End Function
#End Region

#Region "OrderBy method"
    ''' <summary>
    ''' 値を昇順でSortします
    ''' </summary>
    ''' <typeparam name="TKey"></typeparam>
    ''' <param name="keySelecter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OrderBy(Of TKey)(keySelecter As System.Linq.Expressions.Expression(Of Func(Of T, TKey))) As SqlCreator(Of T)
        Dim visitor As New SqlExpressionVisitor()

        visitor.Visit(keySelecter)

        ' Each call appends its own Order By keyword, so call this once and add further keys with
        ' ThenBy.
        _orderByStatement = _orderByStatement & " Order By " & visitor.Statement

        Return Me
    End Function

    ''' <summary>
    ''' 値を降順でsortします。
    ''' </summary>
    ''' <typeparam name="TKey"></typeparam>
    ''' <param name="keySelecter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OrderByDescending(Of TKey)(keySelecter As System.Linq.Expressions.Expression(Of Func(Of T, TKey))) As SqlCreator(Of T)
        Dim visitor As New SqlExpressionVisitor()

        visitor.Visit(keySelecter)

        _orderByStatement = _orderByStatement & " Order By " & visitor.Statement & " DESC"

        Return Me
    End Function

    ''' <summary>
    ''' 値を昇順でSortします
    ''' </summary>
    ''' <typeparam name="TKey"></typeparam>
    ''' <param name="keySelecter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ThenBy(Of TKey)(keySelecter As System.Linq.Expressions.Expression(Of Func(Of T, TKey))) As SqlCreator(Of T)
        Dim visitor As New SqlExpressionVisitor()

        visitor.Visit(keySelecter)

        ' Appends only a comma and the column, so a prior OrderBy or OrderByDescending call is
        ' required for valid text.
        _orderByStatement = _orderByStatement & " , " & visitor.Statement

        Return Me
    End Function

    ''' <summary>
    ''' 値を降順でsortします。
    ''' </summary>
    ''' <typeparam name="TKey"></typeparam>
    ''' <param name="keySelecter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ThenByDescending(Of TKey)(keySelecter As System.Linq.Expressions.Expression(Of Func(Of T, TKey))) As SqlCreator(Of T)
        Dim visitor As New SqlExpressionVisitor()

        visitor.Visit(keySelecter)

        _orderByStatement = _orderByStatement & " , " & visitor.Statement & " DESC"

        Return Me
    End Function
#End Region

End Class
