''' <summary>
''' Asks for a numeric password. Shown clears and focuses TxtPass, and Button1 closes the form. On
''' closing, the text, or "0" when empty, is cut to seven characters so it fits an Integer and
''' stored in mintPassWord.
''' </summary>
Public Class mFrmPassWord

    Public mintPassWord As Integer

    Private Sub mFrmPassWord_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        mintPassWord = 0

        If TxtPass.Text = Nothing Then
            TxtPass.Text = "0"
        End If

        mintPassWord = CInt(Mid(TxtPass.Text, 1, 7))

    End Sub

    Private Sub FrmPassWord_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        TxtPass.Text = ""

        TxtPass.Focus()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Close()
    End Sub

End Class
