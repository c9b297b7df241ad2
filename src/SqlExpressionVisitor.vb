' Turns a LINQ predicate or key-selector lambda into SQL text, which builds up in a StringBuilder
' and is read back through Statement. Members of the lambda parameter become column names with
' their type prefix removed. Any other member access or method call is evaluated by reflection at
' once and written as a literal through VisitConstant. Binary nodes write comparison and AND/OR
' operators, and VB string comparisons are unwrapped to their two operands. Text keeps building
' across Visit calls, so each clause needs a new instance.
Imports System.Text
Imports System.Reflection
Imports System.Linq.Expressions

Friend Class SqlExpressionVisitor
    Inherits ExpressionVisitor

    'StringBuilderインスタンスを生成
    Private sb As New StringBuilder

    ''' <summary>
    ''' Returns everything appended so far, and a second Visit on the same instance adds to it.
    ''' </summary>
    Public ReadOnly Property Statement() As String
        Get
            Return sb.ToString()
        End Get
    End Property

    Protected Overrides Function VisitConstant(node As System.Linq.Expressions.ConstantExpression) As System.Linq.Expressions.Expression

        If node.Type Is GetType(String) Then
            ' Strings are quoted with single quotes doubled; dates are written as TIMESTAMP literals
            ' and other types independent of the culture. A Nothing value throws here.
            sb.Append("'" + node.Value.ToString().Replace("'", "''") + "'")
        ElseIf node.Type Is GetType(Date) Then
            sb.Append("TIMESTAMP '" + CDate(node.Value).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) + "'")
        Else
            ' Non-string, non-date constants must implement IConvertible; for example, Integer 5
            ' gives "5", Decimal 1.5 gives "1.5" in any culture, and Boolean gives "True".
            sb.Append(DirectCast(node.Value, IConvertible).ToString(Globalization.CultureInfo.InvariantCulture))
        End If

        ' The base call returns the node unchanged, because the literal is already written.
        Return MyBase.VisitConstant(node)
    End Function


    Protected Overrides Function VisitMethodCall(node As System.Linq.Expressions.MethodCallExpression) As Expression
        ' The call runs now and its result becomes a literal, e.g. Today.AddDays(1). A call that
        ' depends on the lambda parameter reaches a Parameter node in EvalExpression and throws
        ' NotSupportedException.
        Return Visit(Expression.Constant(EvalExpression(node)))
    End Function

    ''' <remarks>メンバー名が要素名なのをいいことにフィールドかプロパティと勝手に解釈.nstr,.dec,.lng,.int項目を識別。</remarks>
    Protected Overrides Function VisitMember(node As MemberExpression) As Expression

        ' A member on the parameter is a column: a leading "int", "lng", "dec" or "str" is removed
        ' from the name, e.g. intID gives ID.
        If Not node.Expression Is Nothing AndAlso node.Expression.NodeType = System.Linq.Expressions.ExpressionType.Parameter Then
            'xxxx.int***等を想定
            Dim typekey = RegularExpressions.Regex.Replace(node.Member.Name, "^(int|lng|dec|str)", String.Empty)
            sb.Append(typekey)

            ' The base visits node.Expression, the parameter, and VisitParameter is not
            ' overridden, so nothing more is appended.
            Return MyBase.VisitMember(node)

        Else
            ' Captured locals (closure fields) and static members are read at their current value,
            ' so a captured id holding 3 is written as "3".
            Return Visit(Expression.Constant(EvalExpression(node)))
        End If

    End Function

    ''' <summary>
    ''' Evaluates constants, property or field reads and method calls recursively, from the
    ''' innermost instance outward. Any other node type, such as a parameter, conversion or
    ''' arithmetic, throws NotSupportedException.
    ''' </summary>
    Private Function EvalExpression(node As Expression) As Object

        If node.NodeType = ExpressionType.Constant Then
            Return DirectCast(node, ConstantExpression).Value
        End If

        If node.NodeType = ExpressionType.MemberAccess Then
            Dim memberExpression = DirectCast(node, MemberExpression)
            ' A static member has no target expression and is read with a Nothing instance.
            Dim instance = If(memberExpression.Expression IsNot Nothing, EvalExpression(memberExpression.Expression), Nothing)
            Dim prop = TryCast(memberExpression.Member, PropertyInfo)
            If prop IsNot Nothing Then
                Return prop.GetValue(instance, Nothing)
            End If
            Dim field = TryCast(memberExpression.Member, FieldInfo)
            If field IsNot Nothing Then
                Return field.GetValue(instance)
            End If

        End If

        If node.NodeType = ExpressionType.Call Then
            Dim callExpression = DirectCast(node, MethodCallExpression)
            Dim instance = If(callExpression.Object IsNot Nothing, EvalExpression(callExpression.Object), Nothing)
            ' Each argument is evaluated by the same recursion before the method is invoked.
            Return callExpression.Method.Invoke(instance, callExpression.Arguments.[Select](AddressOf EvalExpression).ToArray())
        End If
        Throw New NotSupportedException("Unsupported expression.")
    End Function

    Protected Overrides Function VisitBinary(node As System.Linq.Expressions.BinaryExpression) As Expression

        '■VB-RETURN
        Dim left = TryCast(node.Left, MethodCallExpression)
        ' VB compiles a string comparison such as x.strName = "a" into CompareString(left, right,
        ' textCompare) compared with 0. This branch writes only the two string operands with the
        ' node's operator and drops the 0 and the third argument.
        If ((Not left Is Nothing) AndAlso (left.Method.DeclaringType Is GetType(Microsoft.VisualBasic.CompilerServices.Operators)) AndAlso (left.Method.Name = "CompareString")) Then

            Dim exprLeft = left.Arguments(0)
            Dim exprRight = left.Arguments(1)

            Visit(exprLeft)
            Select Case node.NodeType

                Case ExpressionType.Equal
                    sb.Append(" = ")
                Case ExpressionType.NotEqual
                    sb.Append(" <> ")
                Case ExpressionType.GreaterThan
                    sb.Append(" > ")
                Case ExpressionType.GreaterThanOrEqual
                    sb.Append(" >= ")
                Case ExpressionType.LessThan
                    sb.Append(" < ")
                Case ExpressionType.LessThanOrEqual
                    sb.Append(" <= ")
            End Select
            Visit(exprRight)

        Else
            ' An AND or OR operand is parenthesized, so that (a OR b) AND c keeps its meaning.
            Dim logical = {ExpressionType.AndAlso, ExpressionType.And, ExpressionType.OrElse, ExpressionType.Or}
            If logical.Contains(node.Left.NodeType) Then sb.Append("(")
            Visit(node.Left)
            If logical.Contains(node.Left.NodeType) Then sb.Append(")")

            Select Case node.NodeType

                Case ExpressionType.Equal
                    sb.Append(" = ")
                Case ExpressionType.NotEqual
                    sb.Append(" <> ")
                Case ExpressionType.GreaterThan
                    sb.Append(" > ")
                Case ExpressionType.GreaterThanOrEqual
                    sb.Append(" >= ")
                Case ExpressionType.LessThan
                    sb.Append(" < ")
                Case ExpressionType.LessThanOrEqual
                    sb.Append(" <= ")
                Case ExpressionType.AndAlso, ExpressionType.And
                    sb.Append(" AND ")
                Case ExpressionType.OrElse, ExpressionType.Or
                    sb.Append(" OR ")
            End Select
            If logical.Contains(node.Right.NodeType) Then sb.Append("(")
            Visit(node.Right)
            If logical.Contains(node.Right.NodeType) Then sb.Append(")")
        End If

        ' Returns the node without calling the base method, so its children are not visited again
        ' and text is not appended twice.
        Return node
    End Function


End Class
