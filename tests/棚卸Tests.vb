Imports Xunit
Imports Oracle.DataAccess.Client

Public Class 棚卸Tests

    ''' <summary>
    ''' This is the test output folder, which must hold INI\初期設定.xml.
    ''' </summary>
    Private Shared ReadOnly mstrBin As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' All three parameters are bound whatever the statement uses; ExecuteScalar runs the DELETE or
    ''' INSERT, and its result is ignored.
    ''' </summary>
    Private Shared Sub subSQL(cnn As OracleConnection, strSQL As String, intKAISYA As Integer, Optional intCD As Integer = 0, Optional intTAN_DATE As Integer = 0)
        With New OracleCommand(strSQL, cnn)
            .Parameters.Add("KAISYA", intKAISYA)
            .Parameters.Add("CD", intCD)
            .Parameters.Add("TAN_DATE", intTAN_DATE)
            .ExecuteScalar()
        End With
    End Sub

    Private Shared Function fnc棚卸日(intCD As Integer, intDate As Integer) As Integer
        Dim obj棚卸 As New mCls棚卸日取得
        With obj棚卸
            .mintInKaisyaCd = 99
            .mintInCd = intCD
            .mintInTan_Date = intDate
            ' Arguments are evaluated left to right, so the call finishes before mintOutTan_Date
            ' is read. True must come exactly when a nonzero date was found.
            Assert.Equal(.fnc棚卸日取得(), .mintOutTan_Date <> 0)
            ' Allows a day either side of the local date, so a run that crosses midnight still
            ' passes.
            Assert.InRange(.gintSTART_Date, CInt(Format(Now.AddDays(-1), "yyyyMMdd")), CInt(Format(Now.AddDays(1), "yyyyMMdd")))
            fnc棚卸日 = .mintOutTan_Date
        End With
    End Function

    ' 二店舗・数日付の棚卸から、指定日以前の最新をその店舗について返す。なければ 0。設定ファイルは書き戻される。
    <Fact>
    Public Sub J13_最新棚卸日()
        Dim objCommDB As New clsCommDB.mclsCommDB With {.mstrPATH = mstrBin}
        Assert.True(objCommDB.pfc共通開始(Nothing))
        Assert.True(objCommDB.pfcDBOpen())
        ' Clearing company 99 first lets the test rerun without leftover rows.
        subSQL(objCommDB.mcnnMate, "DELETE FROM TANRI WHERE KAISYA = :KAISYA", 99)
        For Each intDate In {20240331, 20240930, 20250331}
            subSQL(objCommDB.mcnnMate, "INSERT INTO TANRI (KAISYA, CD, TAN_DATE) VALUES (:KAISYA, :CD, :TAN_DATE)", 99, 1, intDate)
        Next
        subSQL(objCommDB.mcnnMate, "INSERT INTO TANRI (KAISYA, CD, TAN_DATE) VALUES (:KAISYA, :CD, :TAN_DATE)", 99, 2, 20241231)
        objCommDB.mcnnMate.Close()

        ' fnc棚卸日取得 は Application.StartupPath(テストではテストホストのフォルダー)の INI を読む。
        Dim strIniDir As String = IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "INI")
        Dim strIni As String = IO.Path.Combine(strIniDir, "初期設定.xml")
        ' Remembered so that cleanup removes the folder only if this test created it.
        Dim blnNewDir As Boolean = Not IO.Directory.Exists(strIniDir)
        IO.Directory.CreateDirectory(strIniDir)
        ' The copy shortens Xml担当者 to 1, so finding 000001 afterwards shows that the run rewrote
        ' the file.
        IO.File.WriteAllText(strIni, IO.File.ReadAllText(IO.Path.Combine(mstrBin, "INI", "初期設定.xml")).Replace("<Xml担当者>000001<", "<Xml担当者>1<"))
        Try
            ' For store 1, 20250331 is later than the given date, so 20240930 is the latest. Store
            ' 2 matches its own date because the bound is inclusive, and store 1 has nothing
            ' before 20240330.
            Assert.Equal(20240930, fnc棚卸日(1, 20241231))
            Assert.Equal(20241231, fnc棚卸日(2, 20241231))
            Assert.Equal(0, fnc棚卸日(1, 20240330))
            Assert.Contains("<Xml担当者>000001</Xml担当者>", IO.File.ReadAllText(strIni))
        Finally
            If blnNewDir Then IO.Directory.Delete(strIniDir, True) Else IO.File.Delete(strIni)
        End Try
    End Sub

    ' 失敗の道: 設定ファイルなし、接続できない接続文字列、検索の失敗(ログに記録)。
    <Fact>
    Public Sub 共通処理_失敗()
        ' This random folder does not exist, so no settings file can be read.
        Dim strTemp As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Dim objCommDB As New clsCommDB.mclsCommDB With {.mstrPATH = strTemp}
        Assert.False(objCommDB.pfc共通開始(Nothing))

        ' Nothing listens on port 1, and Timeout=2 keeps the failure short.
        objCommDB.Xml初期設定.Xmlオラクル = "Host=localhost;Port=1;Database=mate;Username=mate;Password=mate;Timeout=2"
        Assert.False(objCommDB.pfcDBOpen())

        ' A connection that was never opened makes the query throw, which sends it down the
        ' logging path.
        Dim objTANRI As New clsTANRI.mclsTANRI With {.mcnnMate = New OracleConnection}
        With objTANRI
            ' psbLOG出力 creates this folder when it writes.
            .mobjcommDB.mstrLOG_Path = strTemp
            .mobjcommDB.mstrMs_Log = "cls共通.log"
            .mintTAN_DATE = 20241231
            Assert.False(.fncTANRI_棚卸日取得())
            Assert.Equal(0, .mintMAX_TAN_DATE)
        End With
        Assert.Contains("fncTANRI_棚卸日取得", IO.File.ReadAllText(IO.Path.Combine(strTemp, "cls共通.log")))
        IO.Directory.Delete(strTemp, True)
    End Sub

End Class
