Imports Oracle.DataAccess.Client

Namespace clsCommDB

    ''' <summary>
    ''' 共通処理。設定ファイル(mstrPATH の INI\初期設定.xml)の読み書き、データベース接続、サーバー日時、エラーログ。
    ''' </summary>
    Public Class mclsCommDB
        ''' <summary>
        ''' This is the base folder for INI\初期設定.xml, and it must be set before pfc共通開始 runs.
        ''' </summary>
        Public mstrPATH As String
        Public mstrLOG_Path As String
        Public mstrMs_Log As String
        ''' <summary>
        ''' Holds the server date as yyyyMMdd and the time as HHmmss, e.g. 20240115093005 splits
        ''' into 20240115 and 93005, so the time loses its leading zero.
        ''' </summary>
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public Xml初期設定 As New mcls初期設定
        ''' <summary>
        ''' Opened by pfcDBOpen with the connection string from the settings, then queried by
        ''' pfcGetSysdate.
        ''' </summary>
        Public mcnnMate As New OracleConnection

        Private mstrIniFile As String
        ''' <summary>
        ''' One serializer serves both the read in pfc共通開始 and the write-back in psb共通終了.
        ''' </summary>
        Private mobjXml As New System.Xml.Serialization.XmlSerializer(GetType(mcls初期設定))

        '共通開始(設定ファイル読込)'
        Public Function pfc共通開始(ByVal objOwner As Object) As Boolean
            pfc共通開始 = False
            ' Kept so that psb共通終了 writes back to the same file; calling that method before this
            ' one leaves the path unset.
            mstrIniFile = mstrPATH & "\INI\初期設定.xml"
            Try
                Using srIni As New IO.StreamReader(mstrIniFile)
                    Xml初期設定 = mobjXml.Deserialize(srIni)
                End Using
            Catch ex As Exception
                ' Any read or parse failure returns False and leaves the previous settings and log
                ' location untouched.
                Exit Function
            End Try
            ' psbLOG出力 relies on these two values.
            mstrLOG_Path = Xml初期設定.XmlLOG_PATH
            mstrMs_Log = Xml初期設定.XmlLOG
            pfc共通開始 = True
        End Function

        '共通終了(設定ファイル書込)'
        Public Sub psb共通終了()
            ' Rewrites the whole file from Xml初期設定, so changes made in memory persist; errors are
            ' not caught here.
            Using swIni As New IO.StreamWriter(mstrIniFile)
                mobjXml.Serialize(swIni, Xml初期設定)
            End Using
        End Sub

        'データベース接続'
        Public Function pfcDBOpen() As Boolean
            pfcDBOpen = False
            Try
                ' Any failure, including a malformed connection string, only yields False, and the
                ' exception is not logged.
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                pfcDBOpen = True
            Catch ex As Exception
            End Try
        End Function

        'サーバー日時取得'
        Public Function pfcGetSysdate() As Boolean
            Dim strSYSDATE As String
            pfcGetSysdate = False
            Try
                ' Needs mcnnMate to be open already; the 14-character result is split by position
                ' below.
                strSYSDATE = New OracleCommand("SELECT TO_CHAR(SYSDATE, 'YYYYMMDDHH24MISS') FROM DUAL", mcnnMate).ExecuteScalar()
                mintSYSDATE = CInt(Mid(strSYSDATE, 1, 8))
                mintSYSDATE_Time = CInt(Mid(strSYSDATE, 9, 6))
                pfcGetSysdate = True
            Catch ex As Exception
                psbLOG出力("pfcGetSysdate " & ex.Message)
            End Try
        End Function

        'エラーログ出力(mstrLOG_Path\mstrMs_Log に一行追記)'
        Public Sub psbLOG出力(ByVal strMsg As String)
            ' Also creates any missing parent folders and leaves an existing folder as it is.
            IO.Directory.CreateDirectory(mstrLOG_Path)
            My.Computer.FileSystem.WriteAllText(mstrLOG_Path & "\" & mstrMs_Log, Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strMsg & vbCrLf, True)
        End Sub
    End Class

    ''' <summary>
    ''' 初期設定.xml の内容。値はファイルと同じく文字列で持ち、読む側で変換する。
    ''' </summary>
    Public Class mcls初期設定
        ''' <summary>
        ''' XmlSerializer maps each public field to an element of the same name, such as
        ''' &lt;Xml担当者&gt;.
        ''' </summary>
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
    End Class

End Namespace
