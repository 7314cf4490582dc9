''' <summary>
''' On load, shows a new UID's uid and useruid values in two text boxes.
''' </summary>
Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim id As New UID
        txtUID.Text = id.uid
        txtUserUID.Text = id.useruid
    End Sub
End Class
