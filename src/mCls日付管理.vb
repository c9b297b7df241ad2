''' <summary>
''' Derives business periods from a pair of yyyymmdd integers or a pair of yyyymm month periods:
''' closing-day months, fiscal years, elapsed days and age, weeks and week numbers, and the bounds
''' of fiscal quarters and halves. The caller fills the public setting and input fields, calls
''' Fnc日付範囲取得 or Fnc年月範囲取得, and reads the results from the other public fields. Fnc年範囲取得 turns a
''' fiscal-year range into a month-period range. The private subs overwrite the shared mdtmStartDate
''' and mdtmEndDate, and several read fields that an earlier sub wrote, so their call order matters.
''' </summary>
Public Class mCls日付管理

    ''' <summary>
    ''' Month number that opens the fiscal year: month periods whose month is below it count toward
    ''' the previous fiscal year.
    ''' </summary>
    Public mint期首 As Integer                          '１
    ''' <summary>
    ''' Day of month that closes a period; 0 and 99 both mean plain calendar months, and any other
    ''' value pushes later days into the next month.
    ''' </summary>
    Public mint締日 As Integer                          '１
    ''' <summary>
    ''' Compared with the VB Weekday result, where 1 is Sunday and 7 is Saturday under the default
    ''' first day of week.
    ''' </summary>
    Public mint週開始 As Integer

    ''' <summary>
    ''' Input range as yyyymmdd integers, e.g. 20240315.
    ''' </summary>
    Public mintStartDate As Integer                      '１
    Public mintEndDate As Integer                        '１
    Public mintStart年度 As Integer                        '１
    Public mintEnd年度 As Integer                        '１
    ''' <summary>
    ''' Month periods as yyyymm integers, e.g. 202404; set by Fnc日付範囲取得, or set by the caller before
    ''' Fnc年月範囲取得.
    ''' </summary>
    Public mintStart年月度 As Integer                    '１
    Public mintEnd年月度 As Integer                      '１
    Public mint通算日数 As Integer                       '１
    Public mint通算月数 As Integer                       '１
    Public mint年齢年 As Integer                       '１
    Public mint年齢月 As Integer                       '１
    Public mint年齢日 As Integer                       '１

    ''' <summary>
    ''' Week, quarter and half bounds are stored as yyyymmdd integers.
    ''' </summary>
    Public mintStart週日付 As Integer
    Public mintEnd週日付 As Integer
    Public mintStart週 As Integer
    Public mintEnd週 As Integer
    Public mintStart年日付 As Integer
    Public mintEnd年日付 As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer
    Public mintStart４半日付 As Integer
    Public mintEnd４半日付 As Integer
    Public mintStart２半日付 As Integer
    Public mintEnd２半日付 As Integer
    Dim mdtmStartDate As Date
    Dim mdtmEndDate As Date

    Public Function Fnc日付範囲取得() As Boolean


        ' Each failed check returns False before any sub runs, so every output field keeps its
        ' previous value.
        If mintStartDate <= mintEndDate Then
        Else
            Fnc日付範囲取得 = False
            Exit Function
        End If

        ' Format on the integer inserts the slashes, so 20240315 becomes "2024/03/15"; an
        ' impossible day such as 20240231 fails IsDate.
        If IsDate(Format(mintStartDate, "0000/00/00")) Then
        Else
            Fnc日付範囲取得 = False
            Exit Function
        End If

        If IsDate(Format(mintEndDate, "0000/00/00")) Then
        Else
            Fnc日付範囲取得 = False
            Exit Function
        End If

        ' Order matters: sub年度取得 reads the months set by sub年月度取得.
        Call sub年月度取得()
        Call sub年度取得()
        Call sub通算年齢取得()
        Call sub週取得()
        Fnc日付範囲取得 = True

    End Function


    Private Sub sub年月度取得()
        Dim strTargetY As String
        Dim strTargetM As String

        ' Both scratch dates are rebuilt from the raw inputs here because later subs shift or
        ' reuse them.
        mdtmStartDate = Format(mintStartDate, "0000/00/00")
        mdtmEndDate = Format(mintEndDate, "0000/00/00")

        '*************************************
        '*締日による月度取得
        '*************************************
        '日
        If mint締日 = 0 Or mint締日 = 99 Then
        Else
            '開始日
            If mintStartDate Mod 100 > mint締日 Then
                ' A day past the closing day belongs to the next month: with mint締日 = 20, 20240325
                ' becomes 2024/04/25 and gives 202404, and 20241225 rolls over to 202501.
                mdtmStartDate = mdtmStartDate.AddMonths(1)
            End If

            '終了日
            If mintEndDate Mod 100 > mint締日 Then
                mdtmEndDate = mdtmEndDate.AddMonths(1)
            End If
        End If


        '開始年月度取得
        strTargetY = mdtmStartDate.ToString("yyyy")
        strTargetM = mdtmStartDate.ToString("MM")
        ' Year and month are recombined as yyyymm, e.g. 2024 and 04 give 202404.
        mintStart年月度 = CInt(strTargetY) * 100 + CInt(strTargetM)

        '終了年月度取得
        strTargetY = mdtmEndDate.ToString("yyyy")
        strTargetM = mdtmEndDate.ToString("MM")
        mintEnd年月度 = CInt(strTargetY) * 100 + CInt(strTargetM)

    End Sub
    ''' <summary>
    ''' Also called from sub年日付取得, where the month periods come from the caller rather than from
    ''' sub年月度取得.
    ''' </summary>
    Private Sub sub年度取得()

        Dim int年 As Integer
        Dim int月 As Integer

        '開始年月度取得
        int年 = Int(mintStart年月度 / 100)
        ' Whatever mint締日 is, the same rule applies: with mint期首 = 4, 202403 gives fiscal year
        ' 2023 and 202404 gives 2024; with mint期首 = 1 the year never drops.
        int月 = mintStart年月度 Mod 100
        If mint締日 = 0 Or mint締日 = 99 Then
            If int月 < mint期首 Then
                int年 = int年 - 1
            End If
        Else
            If int月 < mint期首 Then
                int年 = int年 - 1
            End If
        End If
        mintStart年度 = int年

        '終了年月度取得
        int年 = Int(mintEnd年月度 / 100)
        int月 = mintEnd年月度 Mod 100
        If mint締日 = 0 Or mint締日 = 99 Then
            If int月 < mint期首 Then
                int年 = int年 - 1
            End If
        Else
            If int月 < mint期首 Then
                int年 = int年 - 1
            End If
        End If

        mintEnd年度 = int年


    End Sub
    Private Sub sub通算年齢取得()

        Dim datStart As Date

        ' Reloaded from the raw inputs because sub年月度取得 may have moved these dates forward a
        ' month.
        mdtmStartDate = Format(mintStartDate, "0000/00/00")
        mdtmEndDate = Format(mintEndDate, "0000/00/00")
        datStart = mdtmStartDate

        ' The count includes both ends, so 20240101 to 20240131 gives 31.
        mint通算日数 = DateDiff(DateInterval.Day, mdtmStartDate, mdtmEndDate) + 1

        ' When the end day has reached the start day the last month is complete: 20230115 to
        ' 20240320 gives 14 months, 1 year, 2 months and 5 days.
        If mdtmEndDate.Day >= mdtmStartDate.Day Then
            mint通算月数 = DateDiff(DateInterval.Month, mdtmStartDate, mdtmEndDate)
            mint年齢年 = Int(mint通算月数 / 12)
            mint年齢月 = mint通算月数 Mod 12
            mint年齢日 = mdtmEndDate.Day - mdtmStartDate.Day
        Else
            ' DateDiff counts month boundaries, so one is taken off for the unfinished last month:
            ' 20230115 to 20240310 gives 13 months, then 2024/02/15 to 2024/03/10 gives 24 days.
            mint通算月数 = DateDiff(DateInterval.Month, mdtmStartDate, mdtmEndDate) - 1
            mint年齢年 = Int(mint通算月数 / 12)
            mint年齢月 = mint通算月数 Mod 12
            datStart = datStart.AddYears(mint年齢年)
            datStart = datStart.AddMonths(mint年齢月)
            mint年齢日 = DateDiff(DateInterval.Day, datStart, mdtmEndDate)
        End If


    End Sub

    Private Sub sub週取得()
        Dim datTarget As Date
        Dim datBase As Date
        Dim intTargetWeek As Integer
        Dim int基準週 As Integer
        Dim int日数 As Integer
        Dim int日付 As Integer

        ' Weekday that ends a week, i.e. the day before mint週開始, with Sunday (1) wrapping to
        ' Saturday (7).
        int基準週 = mint週開始 - 1
        If int基準週 = 0 Then int基準週 = 7

        mdtmStartDate = Format(mintStartDate, "0000/00/00")
        mdtmEndDate = Format(mintEndDate, "0000/00/00")

        '*******************************************
        '開始日の週開始日取得
        '*******************************************
        For int日数 = 0 To -(7) Step -1
            ' Steps back at most seven days to the week start; with mint週開始 = 2, Wednesday
            ' 2024/03/13 gives 20240311, and a mint週開始 outside 1 to 7 never matches and leaves the
            ' field unchanged.
            datTarget = mdtmStartDate.AddDays(int日数)
            intTargetWeek = Weekday(datTarget)
            If intTargetWeek = mint週開始 Then
                mintStart週日付 = Replace(Format(datTarget, "yyyy/MM/dd"), "/", "")
                Exit For
            End If
        Next

        '*******************************************
        '終了日の週終了日取得
        '*******************************************
        For int日数 = 0 To 7
            ' Steps forward to the week's last day; with mint週開始 = 2, 2024/03/13 gives Sunday
            ' 20240317.
            datTarget = mdtmEndDate.AddDays(int日数)
            intTargetWeek = Weekday(datTarget)
            If intTargetWeek = int基準週 Then
                mintEnd週日付 = Replace(Format(datTarget, "yyyy/MM/dd"), "/", "")
                Exit For
            End If
        Next

        '*******************************************
        '開始週取得
        '*******************************************
        int日付 = Int(mintStartDate / 10000) * 10000 + 0101
        ' The literal 0101 is 101, so this yields January 1 of the start date's year, e.g.
        ' 20240101.
        datBase = Format(int日付, "0000/00/00")

        ' Week 1 begins on the week-start day on or before January 1, which can be in December.
        If Weekday(datBase) <> mint週開始 Then
            For int日数 = 0 To -(7) Step -1
                datTarget = datBase.AddDays(int日数)
                intTargetWeek = Weekday(datTarget)
                If intTargetWeek = mint週開始 Then
                    datBase = datTarget
                    Exit For
                End If
            Next
        End If

        ' Whole weeks since the week-1 start, plus one: with mint週開始 = 2, 2024/01/01 is a Monday,
        ' 2024/03/13 is 72 days later, and Int(72 / 7) + 1 gives week 11.
        int日数 = DateDiff(DateInterval.Day, datBase, mdtmStartDate)
        mintStart週 = Int(int日数 / 7) + 1
        '*******************************************
        '終了週取得
        '*******************************************
        int日付 = Int(mintEndDate / 10000) * 10000 + 0101
        ' The end week is counted from January 1 of the end date's own year, so start and end
        ' weeks can come from different years.
        datBase = Format(int日付, "0000/00/00")

        If Weekday(datBase) <> mint週開始 Then
            For int日数 = 0 To -(7) Step -1
                datTarget = datBase.AddDays(int日数)
                intTargetWeek = Weekday(datTarget)
                If intTargetWeek = mint週開始 Then
                    datBase = datTarget
                    Exit For
                End If
            Next
        End If

        int日数 = DateDiff(DateInterval.Day, datBase, mdtmEndDate)
        mintEnd週 = Int(int日数 / 7) + 1
    End Sub

    ''' <summary>
    ''' Requires mintStart年月度 and mintEnd年月度 to be set beforehand; returns False for a reversed
    ''' range or a month that is not a real date.
    ''' </summary>
    Public Function Fnc年月範囲取得() As Boolean

        If mintStart年月度 <= mintEnd年月度 Then
        Else
            Fnc年月範囲取得 = False
            Exit Function
        End If

        ' Appending day 01 turns yyyymm into a date, e.g. 202404 into 20240401.
        If IsDate(Format(mintStart年月度 * 100 + 1, "0000/00/00")) Then
        Else
            Fnc年月範囲取得 = False
            Exit Function
        End If

        mdtmStartDate = Format(mintStart年月度 * 100 + 1, "0000/00/00")

        If IsDate(Format(mintEnd年月度 * 100 + 1, "0000/00/00")) Then
        Else
            Fnc年月範囲取得 = False
            Exit Function
        End If

        mdtmEndDate = Format(mintEnd年月度 * 100 + 1, "0000/00/00")

        ' The quarter and half subs read the fiscal-year and month bounds written by the first
        ' two, so these calls must stay in this order.
        Call sub年日付取得()
        Call sub月日付取得()
        Call sub４半日付取得()
        Call sub２半日付取得()

        Fnc年月範囲取得 = True

    End Function

    Private Sub sub年日付取得()

        Dim int年度 As Integer
        Dim int月 As Integer
        Dim int日 As Integer
        Dim datWork As Date

        ' Fiscal years are derived again from the month periods so the year bounds match the
        ' caller's range.
        Call sub年度取得()

        '************************************
        '開始日付
        '************************************
        int年度 = mintStart年度
        ' With mint期首 = 4 and mint締日 = 20, fiscal year 2024 starts 20240321; with mint期首 = 1 the
        ' previous month wraps to December 2023, giving 20231221.
        If mint締日 = 0 Or mint締日 = 99 Then
            int月 = mint期首
            int日 = 1
        Else
            int月 = mint期首 - 1
            If int月 = 0 Then
                int月 = 12
                int年度 = int年度 - 1
            End If
            int日 = mint締日 + 1
        End If

        mintStart年日付 = int年度 * 10000 + int月 * 100 + int日

        '************************************
        '終了日付
        '************************************
        int年度 = mintEnd年度 + 1
        ' The year ends in the month before mint期首 of the following year: with mint期首 = 4 and
        ' fiscal year 2024, that is March 2025.
        int月 = mint期首 - 1
        If int月 = 0 Then
            int月 = 12
            int年度 = int年度 - 1
        End If

        ' mint締日 = 1 takes the month's last day, like 0 and 99, so mint期首 = 4 gives 20250331,
        ' while mint締日 = 20 gives 20250320.
        If mint締日 = 0 Or mint締日 = 1 Or mint締日 = 99 Then
            datWork = Format(int年度 * 10000 + int月 * 100 + 1, "0000/00/00")
            int日 = Date.DaysInMonth(datWork.Year, datWork.Month)
        Else
            int日 = mint締日
        End If

        mintEnd年日付 = int年度 * 10000 + int月 * 100 + int日

    End Sub
    Private Sub sub月日付取得()

        Dim int年 As Integer
        Dim int月 As Integer
        Dim int日 As Integer
        Dim datWork As Date

        '************************************
        '開始日付
        '************************************
        int年 = Int(mintStart年月度 / 100)
        int月 = mintStart年月度 Mod 100
        ' With mint締日 = 20, month period 202404 runs from 20240321 to 20240420; with 0 or 99 it
        ' runs from 20240401 to 20240430.
        If mint締日 = 0 Or mint締日 = 99 Then
            int日 = 1
        Else
            int月 = int月 - 1
            If int月 = 0 Then
                int月 = 12
                int年 = int年 - 1
            End If
            int日 = mint締日 + 1
        End If

        mintStart月日付 = int年 * 10000 + int月 * 100 + int日

        '************************************
        '終了日付
        '************************************
        int年 = Int(mintEnd年月度 / 100)
        int月 = mintEnd年月度 Mod 100

        If mint締日 = 0 Or mint締日 = 1 Or mint締日 = 99 Then
            datWork = Format(int年 * 10000 + int月 * 100 + 1, "0000/00/00")
            int日 = Date.DaysInMonth(datWork.Year, datWork.Month)
        Else
            int日 = mint締日
        End If

        mintEnd月日付 = int年 * 10000 + int月 * 100 + int日

    End Sub
    Private Sub sub４半日付取得()

        Dim arrdat(5) As Date
        Dim int月 As Integer

        ' Candidate quarter starts are the fiscal-year start plus 0, 3, 6, 9 and 12 months; the
        ' latest one not after the month start wins, e.g. 20240401 and 20240801 give 20240701.
        arrdat(0) = Format(mintStart月日付, "0000/00/00")
        arrdat(1) = Format(mintStart年日付, "0000/00/00")
        arrdat(2) = arrdat(1).AddMonths(3)
        arrdat(3) = arrdat(1).AddMonths(6)
        arrdat(4) = arrdat(1).AddMonths(9)
        arrdat(5) = arrdat(1).AddMonths(12)
        For int月 = 5 To 1 Step -1
            If arrdat(int月) <= arrdat(0) Then
                mintStart４半日付 = Replace(Format(arrdat(int月), "yyyy/MM/dd"), "/", "")
                Exit For
            End If
        Next

        arrdat(0) = Format(mintEnd月日付, "0000/00/00")
        arrdat(5) = Format(mintEnd年日付, "0000/00/00")

        If mint締日 = 0 Or mint締日 = 99 Then
            ' Month-end dates come from the day before the 1st of the next month, so February year
            ' ends still give real month ends: 2025/02/28 yields 2024/11/30 here, where
            ' AddMonths(-3) would give 2024/11/28.
            arrdat(4) = Date.Parse(arrdat(5).AddMonths(-2).ToString("yyyy/MM") & "/01").AddDays(-1)
            arrdat(3) = Date.Parse(arrdat(5).AddMonths(-5).ToString("yyyy/MM") & "/01").AddDays(-1)
            arrdat(2) = Date.Parse(arrdat(5).AddMonths(-8).ToString("yyyy/MM") & "/01").AddDays(-1)
            arrdat(1) = Date.Parse(arrdat(5).AddMonths(-11).ToString("yyyy/MM") & "/01").AddDays(-1)
        Else
            ' A fixed closing day keeps the same day number, so year end 20250320 gives 20241220,
            ' 20240920, 20240620 and 20240320.
            arrdat(4) = arrdat(5).AddMonths(-3)
            arrdat(3) = arrdat(5).AddMonths(-6)
            arrdat(2) = arrdat(5).AddMonths(-9)
            arrdat(1) = arrdat(5).AddMonths(-12)
        End If

        For int月 = 1 To 5
            ' The first quarter end on or after the month's end date is taken.
            If arrdat(int月) >= arrdat(0) Then
                mintEnd４半日付 = Replace(Format(arrdat(int月), "yyyy/MM/dd"), "/", "")
                Exit For
            End If
        Next

    End Sub

    Private Sub sub２半日付取得()

        Dim arrdat(3) As Date
        Dim int月 As Integer

        ' Same selection as the quarter sub, using six-month steps from the fiscal-year start.
        arrdat(0) = Format(mintStart月日付, "0000/00/00")
        arrdat(1) = Format(mintStart年日付, "0000/00/00")
        arrdat(2) = arrdat(1).AddMonths(6)
        arrdat(3) = arrdat(1).AddMonths(12)
        For int月 = 3 To 1 Step -1
            If arrdat(int月) <= arrdat(0) Then
                mintStart２半日付 = Replace(Format(arrdat(int月), "yyyy/MM/dd"), "/", "")
                Exit For
            End If
        Next

        arrdat(0) = Format(mintEnd月日付, "0000/00/00")
        arrdat(3) = Format(mintEnd年日付, "0000/00/00")

        If mint締日 = 0 Or mint締日 = 99 Then
            ' Month ends are built the same way as in the quarter sub: year end 20250331 gives
            ' 20240930 and 20240331.
            arrdat(2) = Date.Parse(arrdat(3).AddMonths(-5).ToString("yyyy/MM") & "/01").AddDays(-1)
            arrdat(1) = Date.Parse(arrdat(3).AddMonths(-11).ToString("yyyy/MM") & "/01").AddDays(-1)
        Else
            arrdat(2) = arrdat(3).AddMonths(-6)
            arrdat(1) = arrdat(3).AddMonths(-12)
        End If

        For int月 = 1 To 3
            If arrdat(int月) >= arrdat(0) Then
                mintEnd２半日付 = Replace(Format(arrdat(int月), "yyyy/MM/dd"), "/", "")
                Exit For
            End If
        Next

    End Sub

    Public Function Fnc年範囲取得() As Boolean

        ' With mint期首 = 4 and fiscal years 2024 to 2024 this gives 202404 to 202503; with mint期首 =
        ' 1 it gives 202401 to 202412.
        mintStart年月度 = (mintStart年度 * 100) + mint期首
        If mint期首 = 1 Then
            mintEnd年月度 = (mintEnd年度 * 100) + 12
        Else
            mintEnd年月度 = ((mintEnd年度 + 1) * 100) + mint期首 - 1
        End If

        ' Always returns True; the year fields are not checked.
        Fnc年範囲取得 = True

    End Function
End Class
