' Converts between Japanese era years and Gregorian years using a five-row era table that is
' re-parsed on every call. Set mstrGengo and mintYY and call Fnc和暦_To_西暦 to get mintYYYY. Or set
' mintYYYYMMDD and call Fnc西暦_To_和暦 to fill mstrGengo, mStr元号 and mintYY. Each returns False when
' no era matches.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class mcls和暦西暦
    Public mstrGengo As String
    Public mStr元号 As String
    Public mintYYYYMMDD As Integer
    Public mintYY As Integer
    Public mintYYYY As Integer
    Public mintMM As Integer
    Public mintDD As Integer

    'mintMaxには整数を代入すると加工処理で面倒なので、明治天皇即位から数えます。'
    'メリットとしては将来の拡張性が高まります。'
    Public mintMax As Integer = 5
    ''' <summary>
    ''' The arrays are sized from mintMax at construction (indexes 0 to mintMax, with 0 unused), so
    ''' changing mintMax later does not resize them.
    ''' </summary>
    Public WarekiSeireki(mintMax) As String

    Public mGenData(mintMax) As gData

    Public Structure gData
        Dim strGengo As String
        Dim str元号 As String
        Dim intYYYYMMDD As Integer
        Dim intSAYYYY As Integer
    End Structure

    Public Sub Fix_Data_Set()
        ' Each row holds the era letter, name, start date as YYYYMMDD, and the offset added to an
        ' era year.
        WarekiSeireki(1) = "M,明治,00000000,1867"
        WarekiSeireki(2) = "T,大正,19120730,1911"
        WarekiSeireki(3) = "S,昭和,19261225,1925"
        WarekiSeireki(4) = "H,平成,19890108,1988"
        WarekiSeireki(5) = "R,令和,20190501,2018"

        Dim i As Integer
        Dim dataSplit() As String

        For i = 1 To mintMax
            dataSplit = Split(WarekiSeireki(i), ",")
            mGenData(i).strGengo = dataSplit(0)
            mGenData(i).str元号 = dataSplit(1)
            mGenData(i).intYYYYMMDD = CInt(dataSplit(2))
            mGenData(i).intSAYYYY = CInt(dataSplit(3))
        Next
    End Sub

    '和暦を西暦に'
    Public Function Fnc和暦_To_西暦() As Boolean

        Dim i As Integer

        Fnc和暦_To_西暦 = False
        Fix_Data_Set()
        For i = 1 To mintMax
            If mGenData(i).strGengo = mstrGengo Then
                ' Example: H with year 31 gives 31 + 1988 = 2019. The year is not checked against
                ' the era's span.
                mintYYYY = mintYY + mGenData(i).intSAYYYY
                Fnc和暦_To_西暦 = True
                Exit For
            End If
        Next

    End Function

    '西暦を和暦に'
    Public Function Fnc西暦_To_和暦() As Boolean
        Dim i As Integer

        Fnc西暦_To_和暦 = False
        Fix_Data_Set()
        ' Scans newest era first, so the first start date not after the input wins: 20190430 skips
        ' R (20190501) and matches H, giving 2019 - 1988 = 31.
        For i = mintMax To 1 Step -1
            If mGenData(i).intYYYYMMDD <= mintYYYYMMDD Then
                mstrGengo = mGenData(i).strGengo
                mStr元号 = mGenData(i).str元号
                mintYY = CInt(Int(mintYYYYMMDD / 10000)) - mGenData(i).intSAYYYY
                Fnc西暦_To_和暦 = True
                Exit For
            End If

        Next i

    End Function
End Class
