''' <summary>
''' TabControl の表示・非表示を管理する
''' </summary>
Public Class TabPageManager
    ''' <summary>
    ''' タブページ情報
    ''' </summary>
    Private Class TabPageInfo
        ''' <summary>
        ''' 元のタブページ
        ''' </summary>
        Public TabPage As TabPage
        ''' <summary>
        ''' 表示する時は True
        ''' </summary>
        Public Visible As Boolean
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="page">タブページ</param>
        ''' <param name="v">表示する時は True</param>
        Public Sub New(ByVal page As TabPage, ByVal v As Boolean)
            TabPage = page
            Visible = v
        End Sub
    End Class

    ''' <summary>
    ''' タブページ情報リスト
    ''' </summary>
    Dim _tabPageInfos As TabPageInfo() = Nothing
    ''' <summary>
    ''' 対象のタブコントロール
    ''' </summary>
    Dim _tabControl As TabControl = Nothing

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="crl">TabControl</param>
    Public Sub New(ByVal crl As TabControl)
        ' The list is a snapshot taken here. Index numbers passed later refer to this original
        ' order, and pages added to the control afterwards are not tracked.
        _tabControl = crl
        '' オリジナルのタブページリストを設定する
        ReDim _tabPageInfos(_tabControl.TabPages.Count - 1)
        For i = 0 To _tabControl.TabPages.Count - 1
            _tabPageInfos(i) = New TabPageInfo(_tabControl.TabPages(i), True)
        Next
    End Sub

    ''' <summary>
    ''' タブの表示・非表示を切り替える
    ''' </summary>
    ''' <param name="index">TabPageInfo リストのインデックス番号</param>
    ''' <param name="v">表示するとき True</param>
    Public Sub ChangeTabPageVisible(ByVal index As Integer, ByVal v As Boolean)
        ' Returning early skips the clear and rebuild when nothing changes. An index outside the
        ' snapshot throws.
        If _tabPageInfos(index).Visible = v Then
            '' 指定するタブページがすでに v の状態なら変更する必要なし
            Exit Sub
        End If
        '' 表示・非表示を設定
        _tabPageInfos(index).Visible = v
        ' Layout is suspended so the rebuilt pages are laid out once, at ResumeLayout.
        _tabControl.SuspendLayout()
        '' タブページをいったん全消去
        _tabControl.TabPages.Clear()
        '' 新しいタブページリストを作成
        For i = 0 To _tabPageInfos.Length - 1
            ' Pages removed by Clear are still held in the snapshot, so re-adding them keeps their
            ' original order.
            If _tabPageInfos(i).Visible Then
                _tabControl.TabPages.Add(_tabPageInfos(i).TabPage)
            End If
        Next
        _tabControl.ResumeLayout()
    End Sub


End Class
