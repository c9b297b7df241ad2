Imports Oracle.DataAccess.Client

Namespace clsTANRI

    ''' <summary>
    ''' 棚卸(TANRI)。会社 mintKAISYA・店舗 mintCD の mintTAN_DATE 以前の最新棚卸日を mintMAX_TAN_DATE に返す。
    ''' </summary>
    Public Class mclsTANRI
        ''' <summary>
        ''' The caller must supply an open connection; this class never opens or closes it.
        ''' </summary>
        Public mcnnMate As OracleConnection
        ''' <summary>
        ''' Used here only for logging, so its log path and file name must be set for psbLOG出力 to
        ''' write anything.
        ''' </summary>
        Public mobjcommDB As New clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mintTAN_DATE As Integer
        Public mintMAX_TAN_DATE As Integer

        '棚卸日取得(なし・エラーは False)'
        Public Function fncTANRI_棚卸日取得() As Boolean
            Dim objMAX As Object

            fncTANRI_棚卸日取得 = False
            ' Reset first, so every False return leaves 0 here.
            mintMAX_TAN_DATE = 0
            Try
                ' MAX returns one row holding NULL when nothing matches, so a missing date arrives
                ' as DBNull rather than as an empty result.
                With New OracleCommand("SELECT MAX(TAN_DATE) FROM TANRI WHERE KAISYA = :KAISYA AND CD = :CD AND TAN_DATE <= :TAN_DATE", mcnnMate)
                    .Parameters.Add("KAISYA", mintKAISYA)
                    .Parameters.Add("CD", mintCD)
                    .Parameters.Add("TAN_DATE", mintTAN_DATE)
                    objMAX = .ExecuteScalar()
                End With
            Catch ex As Exception
                mobjcommDB.psbLOG出力("fncTANRI_棚卸日取得 " & ex.Message)
                Exit Function
            End Try

            If Not IsDBNull(objMAX) Then
                ' The Object result converts implicitly to Integer.
                mintMAX_TAN_DATE = objMAX
                fncTANRI_棚卸日取得 = True
            End If
        End Function
    End Class

End Namespace
