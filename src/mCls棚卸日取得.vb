' Looks up an inventory date through mclsTANRI for a company code, a code and a date supplied in
' the public input fields. fnc棚卸日取得 starts mclsCommDB, opens or reuses a database connection,
' hands that connection and the log settings to the mclsTANRI object, and copies the XML settings
' into the public fields. It then runs fncTANRI_棚卸日取得, stores mintMAX_TAN_DATE or 0 in
' mintOutTan_Date, writes three settings back, ends mclsCommDB and closes the connection.
Imports Oracle.DataAccess.Client
Public Class mCls棚卸日取得

    Public gstrName As String = "Mate_VB cls共通処理"
    Public gstrVER As String = "Ver 評価版 "
    Public gstrPGMID As String = "cls共通処理"
    ''' <summary>
    ''' Both helpers are created with the instance and reused by every call.
    ''' </summary>
    Public mobjCommDB As New clsCommDB.mclsCommDB
    Public gobjTanri As New clsTANRI.mclsTANRI

    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gintPrintType As Integer

    Public gDBTable As New DataTable
    ''' <summary>
    ''' If the caller opens this connection before the call, it is used instead of opening a new
    ''' one.
    ''' </summary>
    Public mcnnMate As New OracleConnection

    ''' <summary>
    ''' Inputs that must be set before fnc棚卸日取得; mintOutTan_Date is its output.
    ''' </summary>
    Public mintInKaisyaCd As Integer
    Public mintInCd As Integer
    Public mintInTan_Date As Integer
    Public mintOutTan_Date As Integer

    Public Function fnc棚卸日取得() As Boolean

        fnc棚卸日取得 = False
        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath

        mobjCommDB.mstrPATH = gstrAPL_PATH
        ' A failed start or connection shows a message box and returns False before the lookup
        ' runs.
        If mobjCommDB.pfc共通開始(Nothing) Then
        Else
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            Exit Function
        End If

        If mcnnMate.State = ConnectionState.Closed Then
            If mobjCommDB.pfcDBOpen() Then
            Else
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                Exit Function
            End If
        Else
            mobjCommDB.mcnnMate = mcnnMate
        End If

        ' mclsTANRI gets the same connection, both directly and through its own mclsCommDB, plus
        ' the log settings, so its queries run on this session.
        gobjTanri.mcnnMate = mobjCommDB.mcnnMate
        gobjTanri.mobjcommDB.mcnnMate = mobjCommDB.mcnnMate
        gobjTanri.mobjcommDB.mstrLOG_Path = mobjCommDB.mstrLOG_Path
        gobjTanri.mobjcommDB.mstrMs_Log = mobjCommDB.mstrMs_Log

        mobjCommDB.pfcGetSysdate()
        gintSTART_Date = mobjCommDB.mintSYSDATE
        gintSTART_Time = mobjCommDB.mintSYSDATE_Time

        gintIni会社 = mobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = mobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = mobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = mobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = mobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = mobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = mobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = mobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = mobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = mobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = mobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = mobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = mobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = mobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = mobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = mobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = mobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = mobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = mobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = mobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = mobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = mobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = mobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = mobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = mobjCommDB.Xml初期設定.Xml検索

        Dim blnOK As Boolean = False

        gobjTanri.mintKAISYA = mintInKaisyaCd
        gobjTanri.mintCD = mintInCd
        gobjTanri.mintTAN_DATE = mintInTan_Date

        blnOK = gobjTanri.fncTANRI_棚卸日取得

        ' A failed lookup yields 0 as the date, and the function's result carries the failure.
        If blnOK Then
            mintOutTan_Date = gobjTanri.mintMAX_TAN_DATE
        Else
            mintOutTan_Date = 0
        End If

        ' Settings go back as strings before psb共通終了: glngIni担当者 = 42 becomes "000042".
        mobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "000000")
        mobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        mobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        mobjCommDB.psb共通終了()
        mobjCommDB.mcnnMate.Close()

        fnc棚卸日取得 = blnOK
    End Function

End Class
