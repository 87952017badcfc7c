' Drives the frmIE browser form. One helper reports whether that form is open. The other two wait
' up to one minute for its WebBrowser to finish loading, stop early when StopMode is set, and fail
' when the page text contains the browser's cannot-display message.
Option Compare Text

Module ログイン
    Public Function FormViewer() As Boolean
        Dim Pp As Boolean = False
        For Each F As Form In My.Application.OpenForms
            If F.Name = "frmIE" Then
                Pp = True
            End If
        Next
        Return Pp
    End Function

    Public Function HtmPost(ByVal URL As String, ByVal POST As String) As Boolean
        Dim flg As String = ""
        Dim Enc As System.Text.Encoding
        Dim Hed As String, poD As Byte()
        Dim kid As Boolean
        Dim dT As DateTime

        flg = ""
        Hed = "Content-Type: application/x-www-form-urlencoded" & vbCrLf

        ' The form body is sent as EUC-JP bytes, and the header declares it URL-encoded.
        Enc = System.Text.Encoding.GetEncoding("euc-jp")
        poD = Enc.GetBytes(POST)

        kid = False
        ' "00:01" parses as hours and minutes, so the wait limit is one minute.
        dT = System.DateTime.Now + TimeSpan.Parse("00:01")
        With frmIE.WebBrowser1
            .Navigate(URL, flg, poD, Hed)
            Do While Now < dT
                DoEvents()
                If StopMode Then
                    Exit Do
                End If
                ' Success requires the control to be both not busy and in the Complete state.
                If Not .IsBusy And .ReadyState = WebBrowserReadyState.Complete Then kid = True : Exit Do
            Loop
            ' After a timeout or a stop the page may have no document yet, so its body is not read.
            If Not kid Then Return False
            Dim BODY As String = UCase(.Document.Body.OuterText)
            If InStr(BODY, "ページを表示できません") Then
                Return False
            End If

        End With
        Return kid
    End Function

    Public Function HtmPage() As Boolean
        Dim kid As Boolean = False
        Dim dT As DateTime
        ' This only waits on a navigation started elsewhere, and checks ReadyState alone, not
        ' IsBusy.
        dT = System.DateTime.Now + TimeSpan.Parse("00:01")
        With frmIE.WebBrowser1
            Do While Now < dT
                DoEvents()
                If StopMode Then
                    Exit Do
                End If
                If .ReadyState = WebBrowserReadyState.Complete Then
                    kid = True
                    Exit Do
                End If
            Loop

            If Not kid Then Return False
            Dim BODY As String = UCase(.Document.Body.OuterText)
            If InStr(BODY, "ページを表示できません") Then
                Return False
            End If
        End With
        Return kid
    End Function
End Module
