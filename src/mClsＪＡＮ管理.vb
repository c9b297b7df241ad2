' Validates barcode numbers and appends check digits using a mod-10 sum, weighted alternately 3
' and 1 over a 14-digit field; 7-digit UPC-E input is expanded first. Callers set mlngInJAN and
' the label settings, call fncＪＡＮ_Chk, fncＪＡＮ_Chk_Add, fncJAN_Chk_Add_All or Fnc顧客ラベル処理, then read
' mlngOutJAN, mintMaker, mbln0204Label or mintErr_CD. mstrSOU_Value is the shared working field:
' each path fills it, then fncStandard_Chk or fncStandard_Chk_add sums it. fncＪＡＮ_Chk verifies the
' code, strips the check digit, regenerates it through fncＪＡＮ_Chk_Add, restores mlngInJAN and
' derives the maker code. Values below the threshold read from JanCheck_Keta.TXT skip checking.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class mClsＪＡＮ管理
    Public mlngInJAN As Long
    Public mintKYAKU_Label_CD As Integer
    Public mlngOutJAN As Long
    Public mintMaker As Integer
    Public mintErr_CD As Integer
    ''' <summary>
    ''' When False, Fnc顧客ラベル処理 copies mlngInJAN to mlngOutJAN without any checks and returns True.
    ''' </summary>
    Public mblnJAN_Check As Boolean = True
    ''' <summary>
    ''' A nonzero value in either label type sends fncＪＡＮ_Chk_Add to Fnc0204Label_Syori. There,
    ''' types 1 and 2 zero the last five digits of bodies led by 02 (mint02LabelType) or 04
    ''' (mint04LabelType).
    ''' </summary>
    Public mint02LabelType As Integer = 0   '初期値は2500円ラベルとする'
    Public mint04LabelType As Integer = 0   '初期値は1505円ラベルとする'
    ''' <summary>
    ''' Set by Fnc0204Label_Syori when digits were zeroed and cleared at the start of each
    ''' fncＪＡＮ_Chk_Add call. When True, fncＪＡＮ_Chk sets mintMaker to 0.
    ''' </summary>
    Public mbln0204Label As Boolean = False '0204ラベル処理済'

    ''' <summary>
    ''' One weight per position, left to right; the last position holds the check digit and gets
    ''' weight 1.
    ''' </summary>
    Private mstrJAN_Weight As String = "31313131313131"
    Private mintMOD_Value As Integer = 10
    ''' <summary>
    ''' 14-digit working field, zero-padded on the left; every check or digit calculation overwrites
    ''' it before summing.
    ''' </summary>
    Private mstrSOU_Value As String
    ''' <summary>
    ''' Only the existence of this file matters: when it is present, UPC-E input is zero-padded
    ''' instead of expanded.
    ''' </summary>
    Private mstrUPC_E As String = My.Application.Info.DirectoryPath & "\" & "INI\UPC_E_CANCEL.TXT"

#Region "[内部変数]"

    'JANチェック処理スルーの桁数
    Private Function GetNoCheck() As Long

        ' This default is used when the file is missing or its text cannot be converted to a Long,
        ' since any exception falls back to it.
        GetNoCheck = 100000
        Try
            ' The file is read again on every call, so a changed value applies to the next check.
            GetNoCheck = CLng(My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\" & "INI\JanCheck_Keta.TXT"))
        Catch ex As Exception
            GetNoCheck = 100000
        End Try

    End Function
    'JANのチェック
    Public Function fncＪＡＮ_Chk() As Boolean
        '入力されたデーター変換
        Dim lngNoCheck As Long

        lngNoCheck = GetNoCheck()

        ' Zero means nothing was read, and anything below the threshold is accepted as is. The
        ' 7-digit branch is tested only after the threshold, so a threshold above 1000000 takes
        ' smaller 7-digit values first.
        If mlngInJAN = 0 Then
            '読取なし
            fncＪＡＮ_Chk = False
        ElseIf mlngInJAN < lngNoCheck Then
            '読取なし
            fncＪＡＮ_Chk = True
        ElseIf mlngInJAN < 9999999 And mlngInJAN > 1000000 Then
            '再定義
            subUPC_E_ReDefine(Format(mlngInJAN, "0000000"))
            fncＪＡＮ_Chk = fncStandard_Chk()
            '標準Ａタイプ
        ElseIf mlngInJAN < 99999999999999 Then
            ' Example: 4901234567894 becomes 04901234567894, whose weighted sum is 130, a multiple
            ' of 10, so the check passes.
            mstrSOU_Value = Format(mlngInJAN, "00000000000000")
            fncＪＡＮ_Chk = fncStandard_Chk()
        Else
            ' Values of 99999999999999 and above are rejected without a checksum.
            fncＪＡＮ_Chk = False
        End If

        ' On success, the check digit is dropped and regenerated by fncＪＡＮ_Chk_Add, which fills
        ' mlngOutJAN. Below-threshold codes are passed through unchanged.
        If fncＪＡＮ_Chk Then
            '商品コードの確定
            If mlngInJAN < lngNoCheck Then
                'チェックなしのコードはそのまま
                fncＪＡＮ_Chk_Add()
            Else
                '商品コード14桁の変換
                mlngInJAN = Int(mlngInJAN / 10)
                fncＪＡＮ_Chk_Add()
                ' This restores the check-digit position as 0. If Fnc0204Label_Syori replaced
                ' mlngInJAN with its zeroed form, the restored value is that form times 10.
                mlngInJAN = mlngInJAN * 10
            End If
            If mbln0204Label = True Then
                mintMaker = 0
            Else
                'メーカー検出
                SubJAN_Maker()
            End If
        End If

    End Function

    'メーカーチェック'
    Private Sub SubJAN_Maker()
        ' Works on the full code including its check digit and keeps the digits after a 49, 45 or
        ' 456 prefix; other ranges leave 0. Example: 4901234567894 gives Int(/1000000) = 4901234,
        ' and Mod 4900000 gives 1234.
        mintMaker = 0
        If mlngInJAN > 49000000 And mlngInJAN <= 49999999 Then  '7444'
            ' 8-digit codes: 49123456 gives 491234, and Mod 490000 gives 1234.
            mintMaker = Int(mlngInJAN / 100) Mod 490000
        ElseIf mlngInJAN > 4900000000000 And mlngInJAN <= 4999999999999 Then    '2121'
            mintMaker = Int(mlngInJAN / 1000000) Mod 4900000
        ElseIf mlngInJAN > 4500000000000 And mlngInJAN <= 4559999999999 Then
            mintMaker = Int(mlngInJAN / 1000000) Mod 4500000
        ElseIf mlngInJAN > 4560000000000 And mlngInJAN <= 4599999999999 Then
            ' Example: 4560123456789 gives 456012345, and Mod 450000000 gives 6012345.
            mintMaker = Int(mlngInJAN / 10000) Mod 450000000
        ElseIf mlngInJAN > 10000000000 And mlngInJAN <= 99999999999 Then
            ' 11-digit values keep everything above their last six digits.
            mintMaker = Int(mlngInJAN / 1000000)
        End If
    End Sub
    'UPC-E 再定義'
    Private Sub subUPC_E_ReDefine(ByVal strData As String)
        ' strData holds seven digits: six data digits, then the check digit, which always lands in
        ' position 14.
        mstrSOU_Value = "00000000000000"
        If System.IO.File.Exists(mstrUPC_E) Then
            'キヤノン'
            Mid(mstrSOU_Value, 8, 1) = Mid(strData, 1, 1)
            Mid(mstrSOU_Value, 9, 1) = Mid(strData, 2, 1)
            Mid(mstrSOU_Value, 10, 1) = Mid(strData, 3, 1)
            Mid(mstrSOU_Value, 11, 1) = Mid(strData, 4, 1)
            Mid(mstrSOU_Value, 12, 1) = Mid(strData, 5, 1)
            Mid(mstrSOU_Value, 13, 1) = Mid(strData, 6, 1)
            Mid(mstrSOU_Value, 14, 1) = Mid(strData, 7, 1)
        ElseIf CInt(Mid(strData, 6, 1)) < 3 Then
            Mid(mstrSOU_Value, 4, 1) = Mid(strData, 1, 1)
            Mid(mstrSOU_Value, 5, 1) = Mid(strData, 2, 1)
            Mid(mstrSOU_Value, 6, 1) = Mid(strData, 6, 1)
            Mid(mstrSOU_Value, 11, 1) = Mid(strData, 3, 1)
            Mid(mstrSOU_Value, 12, 1) = Mid(strData, 4, 1)
            Mid(mstrSOU_Value, 13, 1) = Mid(strData, 5, 1)
            Mid(mstrSOU_Value, 14, 1) = Mid(strData, 7, 1)
        ElseIf CInt(Mid(strData, 6, 1)) = 3 Then
            Mid(mstrSOU_Value, 4, 1) = Mid(strData, 1, 1)
            Mid(mstrSOU_Value, 5, 1) = Mid(strData, 2, 1)
            Mid(mstrSOU_Value, 6, 1) = Mid(strData, 3, 1)
            Mid(mstrSOU_Value, 12, 1) = Mid(strData, 4, 1)
            Mid(mstrSOU_Value, 13, 1) = Mid(strData, 5, 1)
            Mid(mstrSOU_Value, 14, 1) = Mid(strData, 7, 1)
        ElseIf CInt(Mid(strData, 6, 1)) = 4 Then
            Mid(mstrSOU_Value, 4, 1) = Mid(strData, 1, 1)
            Mid(mstrSOU_Value, 5, 1) = Mid(strData, 2, 1)
            Mid(mstrSOU_Value, 6, 1) = Mid(strData, 3, 1)
            Mid(mstrSOU_Value, 7, 1) = Mid(strData, 4, 1)
            Mid(mstrSOU_Value, 13, 1) = Mid(strData, 5, 1)
            Mid(mstrSOU_Value, 14, 1) = Mid(strData, 7, 1)
        Else
            Mid(mstrSOU_Value, 4, 1) = Mid(strData, 1, 1)
            Mid(mstrSOU_Value, 5, 1) = Mid(strData, 2, 1)
            Mid(mstrSOU_Value, 6, 1) = Mid(strData, 3, 1)
            Mid(mstrSOU_Value, 7, 1) = Mid(strData, 4, 1)
            Mid(mstrSOU_Value, 8, 1) = Mid(strData, 5, 1)
            Mid(mstrSOU_Value, 13, 1) = Mid(strData, 6, 1)
            Mid(mstrSOU_Value, 14, 1) = Mid(strData, 7, 1)
        End If
    End Sub
    '標準ＣＨＫ'
    Private Function fncStandard_Chk() As Boolean
        Dim i As Integer
        Dim intCALC_RESULT As Integer

        For i = 1 To 14
            intCALC_RESULT = intCALC_RESULT + CInt(Mid(mstrSOU_Value, i, 1)) * CInt(Mid(mstrJAN_Weight, i, 1))
        Next

        ' The sum covers all 14 positions including the check digit, so a valid code totals a
        ' multiple of 10.
        If intCALC_RESULT Mod mintMOD_Value = 0 Then
            fncStandard_Chk = True
        Else
            fncStandard_Chk = False
        End If
    End Function

#End Region

#Region "[JANチェックデジット計算]"

    'JANチェック追加'
    Public Function fncＪＡＮ_Chk_Add() As Boolean
        Dim lngNoCheck As Long

        lngNoCheck = GetNoCheck()
        ' Cleared first so the flag reflects only this call.
        mbln0204Label = False

        ' Branches that return False leave mlngOutJAN holding its previous value.
        If mlngInJAN = 0 Then
            '読取なし
            fncＪＡＮ_Chk_Add = False
        ElseIf mlngInJAN < lngNoCheck Then
            '読取なし
            mlngOutJAN = mlngInJAN
            ' Below-threshold values are copied with no digit appended.
            fncＪＡＮ_Chk_Add = True
        ElseIf mlngInJAN < 999999 And mlngInJAN > 100000 Then
            '再定義
            subUPC_E_ReDefine(Format(mlngInJAN * 10, "0000000"))
            ' The 6-digit body is formatted as seven digits with a 0 check slot (123456 becomes
            ' 1234560) before expansion. The output is still the short body plus one digit.
            fncＪＡＮ_Chk_Add = fncStandard_Chk_add()
        ElseIf mlngInJAN < 99999999999999 Then
            '標準Ａタイプ
            If mint02LabelType = 0 And mint04LabelType = 0 Then
                ' Shifting left one digit leaves position 14 as 0, so the check slot adds nothing
                ' to the sum.
                mstrSOU_Value = Format(mlngInJAN * 10, "00000000000000")
                fncＪＡＮ_Chk_Add = fncStandard_Chk_add()
                mbln0204Label = False
            Else
                ' Any nonzero label type sends every body in this range through
                ' Fnc0204Label_Syori, which treats only the 02 and 04 prefixes specially.
                fncＪＡＮ_Chk_Add = Fnc0204Label_Syori()
            End If
        Else
            '該当なし'
            fncＪＡＮ_Chk_Add = False
        End If
    End Function

    '標準ＣＨＫ追加'
    Private Function fncStandard_Chk_add() As Boolean
        Dim i As Integer
        Dim intCALC_RESULT As Integer
        Dim intAnswer As Integer

        For i = 1 To 14
            intCALC_RESULT = intCALC_RESULT + CInt(Mid(mstrSOU_Value, i, 1)) * CInt(Mid(mstrJAN_Weight, i, 1))
        Next

        ' Example: a sum of 126 gives (10 - 6) Mod 10 = 4. A sum that is a multiple of 10 gives 0,
        ' not 10.
        intAnswer = (mintMOD_Value - intCALC_RESULT Mod mintMOD_Value) Mod mintMOD_Value
        'ANSWER'
        mlngOutJAN = (mlngInJAN * 10) + intAnswer

        ' Always returns True. The output is built from mlngInJAN rather than the expanded field,
        ' so UPC-E input keeps its short form.
        fncStandard_Chk_add = True
    End Function
    'JANチェック追加(ALL)'
    Public Function fncJAN_Chk_Add_All() As Boolean
        ' Skips the threshold, UPC-E and label handling. With 14 or more digits, the formatted
        ' text exceeds 14 characters and only its first 14 are summed.
        mstrSOU_Value = Format(mlngInJAN * 10, "00000000000000")
        fncJAN_Chk_Add_All = fncStandard_Chk_add()
    End Function
#End Region

    '0204ラベル処理'
    Private Function Fnc0204Label_Syori() As Boolean
        Dim int先頭２桁 As Integer
        Dim lng下５桁除去 As Long

        Fnc0204Label_Syori = True
        ' A 12-digit body led by 0 is numerically 11 digits, so this yields its first two digits:
        ' 21234567890 (body 021234567890) gives 2.
        int先頭２桁 = Int(mlngInJAN / 10 ^ 10)
        ' Example: 21234567890 becomes 21234500000.
        lng下５桁除去 = Int(mlngInJAN / 10 ^ 5) * (10 ^ 5)

        Select Case int先頭２桁
            Case 2
                ' A type outside 0 to 2 matches no case, so the function returns True without
                ' setting mlngOutJAN.
                Select Case mint02LabelType
                    Case 0    '2にてラベル指定あり時'
                        mstrSOU_Value = Format(mlngInJAN * 10, "00000000000000")
                        Fnc0204Label_Syori = fncStandard_Chk_add()
                        mbln0204Label = False
                    Case 1    '数量ラベル'
                        mstrSOU_Value = Format(lng下５桁除去 * 10, "00000000000000")
                        ' mlngInJAN is replaced, so callers and later steps see the zeroed code.
                        mlngInJAN = lng下５桁除去
                        Fnc0204Label_Syori = fncStandard_Chk_add()
                        mbln0204Label = True
                    Case 2    'OMNE重量ラベル'
                        mstrSOU_Value = Format(lng下５桁除去 * 10, "00000000000000")
                        mlngInJAN = lng下５桁除去
                        Fnc0204Label_Syori = fncStandard_Chk_add()
                        mbln0204Label = True
                End Select
            Case 4
                Select Case mint04LabelType
                    Case 0    '4にてラベル指定あり時'
                        mstrSOU_Value = Format(mlngInJAN * 10, "00000000000000")
                        Fnc0204Label_Syori = fncStandard_Chk_add()
                        mbln0204Label = False
                    Case 1    '数量ラベル'
                        mstrSOU_Value = Format(lng下５桁除去 * 10, "00000000000000")
                        mlngInJAN = lng下５桁除去
                        Fnc0204Label_Syori = fncStandard_Chk_add()
                        mbln0204Label = True
                    Case 2    'OMNE重量ラベル'
                        mstrSOU_Value = Format(lng下５桁除去 * 10, "00000000000000")
                        mlngInJAN = lng下５桁除去
                        Fnc0204Label_Syori = fncStandard_Chk_add()
                        mbln0204Label = True
                End Select
            Case Else
                ' Other prefixes get a normal check digit, and mbln0204Label stays False as set by
                ' fncＪＡＮ_Chk_Add.
                mstrSOU_Value = Format(mlngInJAN * 10, "00000000000000")
                Fnc0204Label_Syori = fncStandard_Chk_add()
        End Select

    End Function

    Public Function Fnc顧客ラベル処理() As Boolean
        '出力データ作成'
        Fnc顧客ラベル処理 = True
        If mblnJAN_Check = True Then  '権利者コードの検査を探査'

            ' Up to 10 digits pass straight through. 11- and 12-digit values fail with code 1, as
            ' does anything over 13 digits.
            If mlngInJAN < 9999999999 Then
                mlngOutJAN = mlngInJAN
            Else
                If mlngInJAN > 9999999999999 Or mlngInJAN < 1000000000000 Then
                    Fnc顧客ラベル処理 = False
                    mintErr_CD = 1
                Else
                    'ＪＡＮチェックデジット計算'
                    If fncＪＡＮ_Chk() = False Then
                        ' fncＪＡＮ_Chk also sets mlngOutJAN and may rewrite mlngInJAN. The later
                        ' suffix check and output use the rewritten value and overwrite
                        ' mlngOutJAN.
                        Fnc顧客ラベル処理 = False
                        mintErr_CD = 2
                    Else
                        'ラベル鑑札サフィックスチェック'
                        If FncLabel_CD_Chk() = False Then
                            Fnc顧客ラベル処理 = False
                            mintErr_CD = 3
                        Else

                            '権利者ＪＡＮ作成'
                            mlngOutJAN = CLng(Int(mlngInJAN / 10)) Mod 10000000000
                            If mlngOutJAN = 0 Then
                                Fnc顧客ラベル処理 = False
                                mintErr_CD = 4
                            End If
                        End If
                    End If
                End If
            End If
        Else
            mlngOutJAN = mlngInJAN
        End If
    End Function

    'ラベル鑑札サフィックスチェック処理
    Private Function FncLabel_CD_Chk() As Boolean

        Dim intLabel_CD As Integer

        ' The suffix is everything above the low eleven digits: 4901234567894 gives 49, which must
        ' equal mintKYAKU_Label_CD.
        FncLabel_CD_Chk = True

        'JANラベル鑑札サフィックスの作成
        intLabel_CD = Int(mlngInJAN / 10 ^ 11)

        'ラベルチェック
        If intLabel_CD <> mintKYAKU_Label_CD Then
            FncLabel_CD_Chk = False
        End If

    End Function

End Class
