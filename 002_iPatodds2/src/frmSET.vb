' Provides the settings dialog for folder paths, three sets of account fields with a bank choice
' each, and an unlock check. The load handler copies values from the shared globals `appSettings`,
' `inf` and the path variables into controls and fills the control arrays that later handlers
' index. The OK handler writes those controls back, picks one account set into `PatNum` by
' `appSettings.PatNumber`, and then calls `Confing_Close`. `Button6` compares two text boxes and a
' prompted reply against several stored tables and, on a match, records a login ID through
' `Set_Close`. With `Option Compare Text`, every string `=` here ignores case.
Option Compare Text
Option Explicit Off
Imports System.IO

Public Class frmSET
    ''' <summary>
    ''' Class-level `i` is shared by the load loops and `Button5_Click`.
    ''' </summary>
    Dim i, j, k As Integer
    ''' <summary>
    ''' Reused three times in `frmSET_Load`: first for tab captions, then for the five field
    ''' captions, then for the bank list.
    ''' </summary>
    Dim Lbl() As String = {"フォルダ", "ＩＰＡＴ", "ユーザー", "オプション"}

    ''' <summary>
    ''' Declared with five slots, but the load handler replaces these with four-element arrays, one
    ''' per text field of a set.
    ''' </summary>
    Dim PatTxt1(4) As TextBox
    Dim PatTxt2(4) As TextBox
    Dim PatTxt3(4) As TextBox
    ''' <summary>
    ''' Replaced in the load handler by five-element arrays; the fifth box in each set holds the
    ''' bank combo rather than a text box.
    ''' </summary>
    Dim PatBox1(4) As GroupBox
    Dim PatBox2(4) As GroupBox
    Dim PatBox3(4) As GroupBox

    Dim vtabPageManager As TabPageManager

    ''' <summary>
    ''' `DoEvents` lets pending messages run before the form disposes itself and requests a
    ''' collection.
    ''' </summary>
    Private Sub frmSet_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        DoEvents()
        Dispose()
        GC.Collect()
    End Sub
    Private Sub frmSET_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Me.Text = "初期設定"
        Button5.Visible = False


        GroupBox1.Text = "オッズファイル保存先"
        GroupBox2.Text = "旧開催情報ファイル保存先"
        GroupBox3.Text = "ＬＯＧファイル保存先"
        GroupBox4.Text = "JRA-PATファイル保存先"
        CheckBox1.Text = "旧開催情報ファイル自動出力"

        CheckBox1.Checked = appSettings.OldFile

        ' The label shows message 6 by default and is replaced by the expiry text only once
        ' `PsCheck` is set.
        Label1.Text = TextMessage(6)
        If PsCheck Then
            Label1.Text = "使用期限 " & Pat_Year_Date()
        End If

        ' `Lbl` has four captions, so a tab control with more than four pages would index past its
        ' end.
        For i = 0 To TabControl1.TabCount - 1
            TabControl1.TabPages(i).Text = Lbl(i)
            TabControl1.TabPages(i).BackColor = Color.WhiteSmoke
        Next

        vtabPageManager = New TabPageManager(TabControl1)
        ' Hides page 1 through the manager, so the account-fields page is not shown to the user.
        vtabPageManager.ChangeTabPageVisible(1, False)

        TextBox1.Text = OdzPath
        TextBox2.Text = OldPath

        TextBox3.Text = LogPath
        TextBox4.Text = PatPath

        Lbl = {"INET-ID", "加入者番号", "暗証番号", "P-ARS番号", "銀行名"}

        PatTxt1 = {TextBox5, TextBox6, TextBox7, TextBox8}
        PatTxt2 = {TextBox9, TextBox10, TextBox11, TextBox12}
        PatTxt3 = {TextBox13, TextBox14, TextBox15, TextBox16}

        PatBox1 = {GroupBox5, GroupBox6, GroupBox7, GroupBox8, GroupBox17}
        PatBox2 = {GroupBox9, GroupBox10, GroupBox11, GroupBox12, GroupBox18}
        PatBox3 = {GroupBox13, GroupBox14, GroupBox15, GroupBox16, GroupBox19}

        ' Index 4 is the bank group, which has a caption but no text box, so the text copy skips
        ' it.
        For i = 0 To 4

            PatBox1(i).Text = Lbl(i)
            PatBox2(i).Text = Lbl(i)
            PatBox3(i).Text = Lbl(i)

            If i <> 4 Then
                PatTxt1(i).Text = inf.PatNo1(i)
                PatTxt2(i).Text = inf.PatNo2(i)
                PatTxt3(i).Text = inf.PatNo3(i)
            End If
        Next

        ' Field 2 of each set is masked; `Button5` toggles this.
        PatTxt1(2).UseSystemPasswordChar = True
        PatTxt2(2).UseSystemPasswordChar = True
        PatTxt3(2).UseSystemPasswordChar = True

        ' Entry 0 is a placeholder heading. The saved `PatCombo` values must lie in −1..16, or
        ' setting `SelectedIndex` throws.
        Lbl = {"投票口座", "ジャパンネット銀行", "楽天銀行", "SMBCダイレクト", "住信SBI", "みずほ銀行",
            "三菱東京UFJ銀行", "三井住友銀行", "りそな銀行", "埼玉りそな銀行", "東邦銀行",
            "第四銀行", "広島銀行", "福岡銀行", "北洋銀行", "近畿大阪銀行", "その他銀行"}

        ComboBox1.Items.AddRange(Lbl)
        ComboBox2.Items.AddRange(Lbl)
        ComboBox3.Items.AddRange(Lbl)

        ComboBox1.SelectedIndex = appSettings.PatCombo1
        ComboBox2.SelectedIndex = appSettings.PatCombo2
        ComboBox3.SelectedIndex = appSettings.PatCombo3


        ' The log and PAT path groups are hidden, and OK saves only `TextBox1` and `TextBox2`, so
        ' those two paths are loaded but never written back here.
        GroupBox3.Visible = False
        GroupBox4.Visible = False

    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        OdzPath = chkPath(TextBox1.Text)
        OldPath = chkPath(TextBox2.Text)

        appSettings.dirOdz = OdzPath
        appSettings.dirOld = OldPath


        ' Settings get the `ID_Change` form of each field, while `inf` below keeps the trimmed raw
        ' text.
        appSettings.Pat1_inetID = ID_Change(PatTxt1(0).Text)
        appSettings.Pat1_kanyu = ID_Change(PatTxt1(1).Text)
        appSettings.Pat1_ansyou = ID_Change(PatTxt1(2).Text)
        appSettings.Pat1_ARS = ID_Change(PatTxt1(3).Text)
        appSettings.PatCombo1 = ComboBox1.SelectedIndex

        appSettings.Pat2_inetID = ID_Change(PatTxt2(0).Text)
        appSettings.Pat2_kanyu = ID_Change(PatTxt2(1).Text)
        appSettings.Pat2_ansyou = ID_Change(PatTxt2(2).Text)
        appSettings.Pat2_ARS = ID_Change(PatTxt2(3).Text)
        appSettings.PatCombo2 = ComboBox2.SelectedIndex

        appSettings.Pat3_inetID = ID_Change(PatTxt3(0).Text)
        appSettings.Pat3_kanyu = ID_Change(PatTxt3(1).Text)
        appSettings.Pat3_ansyou = ID_Change(PatTxt3(2).Text)
        appSettings.Pat3_ARS = ID_Change(PatTxt3(3).Text)
        appSettings.PatCombo3 = ComboBox3.SelectedIndex


        ' The odds folder is created only when missing.
        If Not Directory.Exists(OdzPath) Then MakePathAux(OdzPath)

        For i As Integer = 0 To 3
            inf.PatNo1(i) = PatTxt1(i).Text.Trim
            inf.PatNo2(i) = PatTxt2(i).Text.Trim
            inf.PatNo3(i) = PatTxt3(i).Text.Trim

            ' Any `PatNumber` other than 1 or 2 selects set 3; for example, 0 gives set 3.
            Select Case appSettings.PatNumber
                Case 1
                    PatNum(i) = inf.PatNo1(i)
                Case 2
                    PatNum(i) = inf.PatNo2(i)
                Case Else
                    PatNum(i) = inf.PatNo3(i)
            End Select
            inf.PatNum(i) = PatNum(i)
        Next

        ' Runs after every setting above is assigned, so whatever it does sees the final values.
        Confing_Close()

        Me.Close()

    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub TabControl1_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabControl1.Selecting
        ' Page 3 can never be selected, because every attempt to switch to it is cancelled.
        If e.TabPageIndex = 3 Then
            e.Cancel = True
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim fd As New System.Windows.Forms.FolderBrowserDialog

        '上部に表示される説明テキストを指定する
        fd.ShowNewFolderButton = True
        fd.Description = "レースファイル保存先を選択してください。"
        ' The browser starts at the current text only if that folder exists; the chosen path goes
        ' through `chkPath` before display.
        If Directory.Exists(TextBox1.Text) Then fd.SelectedPath = TextBox1.Text

        'ダイアログを表示する
        If fd.ShowDialog() = DialogResult.OK Then
            '選択されたフォルダを表示する
            TextBox1.Text = chkPath(fd.SelectedPath)
        End If
        fd.Dispose()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim fd As New System.Windows.Forms.FolderBrowserDialog

        '上部に表示される説明テキストを指定する
        fd.ShowNewFolderButton = True
        ' `Button2`, `Button3` and `Button4` repeat `Button1`, each bound to its own text box with
        ' the same description.
        fd.Description = "レースファイル保存先を選択してください。"
        If Directory.Exists(TextBox2.Text) Then fd.SelectedPath = TextBox2.Text
        'ダイアログを表示する
        If fd.ShowDialog() = DialogResult.OK Then
            '選択されたフォルダを表示する
            TextBox2.Text = chkPath(fd.SelectedPath)
        End If
        fd.Dispose()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fd As New System.Windows.Forms.FolderBrowserDialog

        '上部に表示される説明テキストを指定する
        fd.ShowNewFolderButton = True
        fd.Description = "レースファイル保存先を選択してください。"
        If Directory.Exists(TextBox3.Text) Then fd.SelectedPath = TextBox3.Text

        'ダイアログを表示する
        If fd.ShowDialog() = DialogResult.OK Then
            '選択されたフォルダを表示する
            TextBox3.Text = chkPath(fd.SelectedPath)
        End If
        fd.Dispose()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim fd As New System.Windows.Forms.FolderBrowserDialog

        '上部に表示される説明テキストを指定する
        fd.ShowNewFolderButton = True
        fd.Description = "レースファイル保存先を選択してください。"
        If Directory.Exists(TextBox4.Text) Then fd.SelectedPath = TextBox4.Text

        'ダイアログを表示する
        If fd.ShowDialog() = DialogResult.OK Then
            '選択されたフォルダを表示する
            TextBox4.Text = chkPath(fd.SelectedPath)
        End If
        fd.Dispose()

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The new state is the opposite of set 1's: if set 1 is masked, `bb` stays `False` and all
        ' three are unmasked. All three sets follow set 1's state.
        Dim bb As Boolean = False

        If PatTxt1(2).UseSystemPasswordChar = False Then bb = True

        PatTxt1(2).UseSystemPasswordChar = bb
        PatTxt2(2).UseSystemPasswordChar = bb
        PatTxt3(2).UseSystemPasswordChar = bb

        i = 0
    End Sub
    Private Sub UserMessage(ByVal Index As Integer)
        ' Indices other than 0–2 show nothing.
        Select Case Index
            Case 0
                MsgBox(TextMessage(3), MsgBoxStyle.Critical)
            Case 1
                MsgBox(TextMessage(4), MsgBoxStyle.Critical)
            Case 2
                MsgBox(vbLeft(TextMessage(3), 2) & vbRight(TextMessage(3), 4), MsgBoxStyle.Information)
        End Select

    End Sub

    Private Function InputPat() As String
        Dim ss As String
        ' Builds the prompt from character codes, converted to full-width with `vbWide`.
        ss = StrConv(String.Concat(Chr(202), Chr(223), Chr(189), Chr(220), "-", Chr(196), Chr(222), "(3)"), vbWide)
        Return ss
    End Function
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        Dim bb As Boolean = False
        Dim ss As String = ""


        ' Tries up to four tables in turn, each gated by `Pat_Year_Check` at index 0, 1, 2 or 4
        ' returning 0. `TextBox17` must equal element 0, `TextBox18` must equal elements 1 and 2
        ' joined, and the prompted reply must equal element 3. Each table whose text check passes
        ' shows its own prompt until one matches.
        If Pat_Year_Check(0) = 0 Then
            If Pat_Number_2021(0) = TextBox17.Text And (Pat_Number_2021(1) & Pat_Number_2021(2)) = TextBox18.Text Then
                If Pat_Number_2021(3) = InputBox(InputPat, SoftName, "", -1, -1) Then
                    bb = True
                    ' The login ID reorders the elements as 2, 0, 1. For elements "A", "B", "C",
                    ' `TextBox18` must be "BC" and the ID is "CAB".
                    ss = Pat_Number_2021(2) & Pat_Number_2021(0) & Pat_Number_2021(1)
                End If
            End If
        End If

        If Not bb Then
            If Pat_Year_Check(1) = 0 Then
                If Pat_Number_2020(0) = TextBox17.Text And (Pat_Number_2020(1) & Pat_Number_2020(2)) = TextBox18.Text Then
                    If Pat_Number_2020(3) = InputBox(InputPat, SoftName, "", -1, -1) Then
                        bb = True
                        ss = Pat_Number_2020(2) & Pat_Number_2020(0) & Pat_Number_2020(1)
                    End If
                End If
            End If
        End If

        If Not bb Then
            If Pat_Year_Check(2) = 0 Then
                If Pat_Number_2022(0) = TextBox17.Text And (Pat_Number_2022(1) & Pat_Number_2022(2)) = TextBox18.Text Then
                    If Pat_Number_2022(3) = InputBox(InputPat, SoftName, "", -1, -1) Then
                        bb = True
                        ss = Pat_Number_2022(2) & Pat_Number_2022(0) & Pat_Number_2022(1)
                    End If
                End If
            End If
        End If

        If Not bb Then
            If Pat_Year_Check(4) = 0 Then
                If Pat_Number(0) = TextBox17.Text And (Pat_Number(1) & Pat_Number(2)) = TextBox18.Text Then
                    If Pat_Number(3) = InputBox(InputPat, SoftName, "", -1, -1) Then
                        bb = True
                        ss = Pat_Number(2) & Pat_Number(0) & Pat_Number(1)
                    End If
                End If
            End If
        End If

        ' On success the form closes through `Set_Close`, so the OK handler's saving does not run.
        If bb Then
            PsCheck = True
            TextBox17.Text = ""
            TextBox18.Text = ""
            inf.LoginID = ss
            appSettings.LoginID = ss
            frmMain.Text = SoftName & " ver " & SoftVersion
            Set_Close()
            Me.Close()
        End If

        ' Tests `PsCheck`, not `bb`. If `PsCheck` was already `True`, a failed attempt shows no
        ' message and keeps the stored `LoginID`.
        If PsCheck = False Then
            appSettings.LoginID = ""
            UserMessage(1)
        End If

    End Sub
    ''' <summary>
    ''' Copies the odds path and `TextBox3`–`TextBox6` into setting fields and into `inf.PatNum`
    ''' slots 0–3. It then creates the odds folder unconditionally and calls `Confing_Close`.
    ''' </summary>
    Private Sub Set_Close()
        With Me
            appSettings.dirOdz = chkPath(.TextBox1.Text)

            ' Only this field is upper-cased before `ID_Change`.
            appSettings.Pat1_inetID = ID_Change(UCase(.TextBox3.Text))
            appSettings.Pat1_kanyu = ID_Change(.TextBox4.Text)
            appSettings.Pat2_ansyou = ID_Change(.TextBox5.Text)
            appSettings.Pat2_ARS = ID_Change(.TextBox6.Text)

            inf.PatNum(0) = .TextBox3.Text
            inf.PatNum(1) = .TextBox4.Text
            inf.PatNum(2) = .TextBox5.Text
            inf.PatNum(3) = .TextBox6.Text

        End With

        OdzPath = appSettings.dirOdz
        MakePathAux(OdzPath)

        Confing_Close()
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' Written as soon as the box changes, so the choice stays even if the dialog is cancelled.
        appSettings.OldFile = CheckBox1.Checked
    End Sub
End Class
