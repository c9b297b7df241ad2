Imports Xunit
Imports System.Windows.Forms

Public Class 画面Tests

    ' 画面は STA のスレッドで動かす。
    Private Shared Sub subSTA(sub処理 As Action)
        ' WinForms dialogs and SendKeys need a single-threaded apartment. An exception on the
        ' worker thread is captured and rethrown after Join, so it fails the test.
        Dim objErr As Exception = Nothing
        Dim thd As New Threading.Thread(Sub()
                                            Try
                                                sub処理()
                                            Catch ex As Exception
                                                objErr = ex
                                            End Try
                                        End Sub)
        thd.SetApartmentState(Threading.ApartmentState.STA)
        thd.Start()
        ' Fails after 30 seconds instead of hanging when a dialog never closes.
        Assert.True(thd.Join(30000))
        If objErr IsNot Nothing Then Throw objErr
    End Sub

    Private Shared Function fncパスワード(strKeys As String) As Integer
        ' -1 survives only if the form fails before its value is read.
        Dim intPass As Integer = -1
        subSTA(Sub()
                   Dim frm As New mFrmPassWord
                   AddHandler frm.Shown, Sub()
                                             If strKeys <> "" Then SendKeys.SendWait(strKeys)
                                             ' BeginInvoke posts the click so that it runs after
                                             ' the Shown handler returns and the sent keys are in
                                             ' place.
                                             frm.BeginInvoke(New Action(Sub() DirectCast(frm.Controls("Button1"), Button).PerformClick()))
                                         End Sub
                   frm.ShowDialog()
                   intPass = frm.mintPassWord
               End Sub)
        fncパスワード = intPass
    End Function

    <Fact>
    Public Sub J14_パスワード入力()
        ' The 'a' is rejected and input stops at six digits, leaving 123456.
        Assert.Equal(123456, fncパスワード("12a34567"))
        ' No input yields 0.
        Assert.Equal(0, fncパスワード(""))
    End Sub

    <Fact>
    Public Sub J15_処理中の表示()
        Dim blnVisible As Boolean
        Dim blnDone As Boolean
        Dim box As MateMessageBox = Nothing
        subSTA(Sub()
                   Dim frm As New Form
                   AddHandler frm.Shown, Sub()
                                             box = New MateMessageBox
                                             AddHandler box.FormClosed, Sub() frm.Close()
                                             box.Show(Sub()
                                                          ' The half-second pause lets the check see the box
                                                          ' while the action is still running.
                                                          Threading.Thread.Sleep(500)
                                                          blnVisible = box.Visible
                                                          blnDone = True
                                                      End Sub)
                                         End Sub
                   Application.Run(frm)
               End Sub)
        Assert.True(blnVisible)
        Assert.True(blnDone)
        ' Once the action is done, the box is hidden, and its FormClosed handler has closed the
        ' host form, so Application.Run returned.
        Assert.False(box.Visible)
    End Sub

End Class
