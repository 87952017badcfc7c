''' <summary>
''' A settings form whose only load-time work is to set its caption.
''' </summary>
Public Class frmSET
    Private Sub frmSET_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "初期設定"

    End Sub
End Class
