''' <summary>
''' Edits the odds and Excel folders as a modal dialog that Confing_Open and the main window open.
''' Load shows the current OdzPath and xlsPath, and the browse buttons replace a box's text only
''' when a folder is chosen. OK passes both boxes through chkPath, stores them in the globals and
''' appSettings, and writes the settings file at once through Confing_Close. Cancel leaves the
''' globals and the file as they were.
''' </summary>
Public Class frmSet

    Private Sub frmSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = OdzPath
        TextBox2.Text = xlsPath
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        ' An emptied box or "\" is saved as the program folder rather than left blank.
        OdzPath = chkPath(TextBox1.Text)
        xlsPath = chkPath(TextBox2.Text)

        appSettings.dirJra = OdzPath
        appSettings.dirXLS = xlsPath

        Confing_Close()

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TextBox1.Text = Folder_Select(TextBox1.Text, "オッズファイル保存先を選択してください。")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TextBox2.Text = Folder_Select(TextBox2.Text, "Excelファイル保存先を選択してください。")
    End Sub

    ''' <summary>
    ''' The chosen folder with a trailing backslash, or the current text when the browser is
    ''' cancelled.
    ''' </summary>
    Private Function Folder_Select(ByVal Folder As String, ByVal Setumei As String) As String
        Dim fd As New System.Windows.Forms.FolderBrowserDialog
        fd.ShowNewFolderButton = True
        fd.Description = Setumei
        If IO.Directory.Exists(Folder) Then fd.SelectedPath = Folder
        If fd.ShowDialog() = DialogResult.OK Then Folder = chkPath(fd.SelectedPath)
        fd.Dispose()
        Return Folder
    End Function

End Class
