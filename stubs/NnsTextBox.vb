' 代替(stand-in): 外部コントロール NnsTextBox の代わり。どのレジストリにもないため、デザイナーが設定する
' メンバーだけを持つ TextBox。NnsMode 半角数字では数字(0～9)と編集キーだけを受け付け、NnsMaxByte で入力桁数を抑える。
' ほかのメンバーは値を持つだけ。
Imports System.Windows.Forms

Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox

        Public Enum CHAR_MODE
            未指定
        End Enum

        Public Enum USE_MODE
            半角数字
        End Enum

        Public Property NnsCharMode As CHAR_MODE
        Public Property NnsMode As USE_MODE
        Public Property NnsDecimal As Integer
        Public Property NnsDefault As String
        Public Property NnsErrValue As Boolean
        Public Property NnsExitCheck As Boolean
        Public Property NnsFormat As String
        Public Property NnsMaxValue As Decimal
        Public Property NnsMinValue As Decimal
        Public Property NnsMsg As String
        Public Property NnsNextFocus As Boolean
        Public Property NnsOnlyChar As String
        Public Property NnsSelAll As Boolean
        Public Property Nnsﾏｲﾅｽ As Boolean

        Public Property NnsMaxByte As Integer
            Get
                Return MaxLength
            End Get
            Set(value As Integer)
                MaxLength = value
            End Set
        End Property

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If NnsMode = USE_MODE.半角数字 AndAlso Not Char.IsControl(e.KeyChar) AndAlso (e.KeyChar < "0"c Or e.KeyChar > "9"c) Then
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub
    End Class

End Namespace
