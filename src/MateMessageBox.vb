' Shows the box without blocking, runs the given action on a pool thread through Task.Run, then
' closes the box after it finishes, or at once for Nothing.
Partial Public Class MateMessageBox
    Private _proc As Action

    Public Overloads Async Sub Show(proc As Action)
        BeginShow(proc)
        If Not _proc Is Nothing Then
            Await Task.Run(_proc)
        End If
        EndShow()
    End Sub

    '処理を預かり、待たずに表示する'
    Private Sub BeginShow(proc As Action)
        _proc = proc
        MyBase.Show()
    End Sub

    '処理の終了後に閉じる'
    Private Sub EndShow()
        Close()
    End Sub
End Class
