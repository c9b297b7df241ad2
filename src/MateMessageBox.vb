Partial Public Class MateMessageBox
    ''' <summary>
    ''' Async Sub cannot be awaited; control returns to the caller at the Await.
    ''' </summary>
    Public Overloads Async Sub Show(proc As Action)
        c(proc)
        If Not _proc Is Nothing Then
            Await Task.Run(_proc)
        End If
        d()
    End Sub
End Class
