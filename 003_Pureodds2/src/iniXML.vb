' Keeps string settings as child elements of a root element named "SetConfing" in one XML file.
' The constructor either loads the file or starts a document holding only a Shift-JIS declaration.
' GetProfileString reads a child's text or falls back to a default. WriteProfileString creates the
' root and the child when they are missing and saves the whole document on every call. Until the
' first write, a new document has no root, so every read returns its default.
Imports System.Xml

Public Class iniXML

    'IniXmlクラス
    '２階層まで対応

    'XMLオブジェクト用変数
    Dim XmlDoc As XmlDocument
    'ファイル名保持用
    Dim XmlFileName As String

    'コンストラクタ
    '使用するXmlファイルを指定する
    '指定されたXmlファイルが無ければ規定タグを用いて作成する
    Public Sub New(ByVal strXmlFilePath As String)
        Try
            'ファイル名を保持
            XmlFileName = strXmlFilePath

            'XMLオブジェクト作成
            XmlDoc = New XmlDocument
            ' With no resolver, external resources such as DTDs are not fetched while the file
            ' loads.
            XmlDoc.XmlResolver = Nothing

            '既存のXmlファイルがなければ新規作成
            '規定のルートタグで作成する
            If System.IO.File.Exists(strXmlFilePath) = False Then
                'Xml宣言
                Dim XmlDec As XmlDeclaration = XmlDoc.CreateXmlDeclaration("1.0", "Shift-JIS", Nothing)
                ' No root element is added here; WriteProfileString creates it on the first write.
                XmlDoc.AppendChild(XmlDec)
            Else
                'Xmlファイル読み込み
                XmlDoc.Load(strXmlFilePath)
            End If

        Catch ex As System.Exception
            '例外を上位へスロー
            Throw ex
        End Try
    End Sub
    '機能　：指定したタグの値を取得する
    '戻り値：指定したタグから取得した文字列
    '備考  ：strKeyName  : 取得するタグ名（ルート配下）
    '      ：strDefault  : 指定されたタグが存在しない場合のデフォルト値
    '      ：例外が発生した場合は上位にスローする
    Public Function GetProfileString(ByVal strKeyName As String, ByVal strDefault As String) As String

        Dim strRet As String
        strRet = strDefault

        ' An empty key skips the lookup and returns the default.
        Try
            'キーがブランクなら抜ける
            If strKeyName = "" Then Exit Try
            'ルートタグを取得
            Dim Root As XmlElement = XmlDoc.SelectSingleNode("SetConfing")
            ' The key is used as an XPath expression relative to the root, so only a direct child
            ' element with that name matches. A key that is not valid XPath throws, and the
            ' exception is passed up.
            If Root Is Nothing = False Then
                '指定のタグ配下にあるノードを取得
                Dim e1 As XmlElement = Root.SelectSingleNode(strKeyName)
                '配下にあるノードからデータを取得
                If e1 Is Nothing = False Then strRet = e1.InnerText
            End If

        Catch ex As System.Exception
            '例外は上位へスロー
            Throw ex
        End Try

        ' The default comes back when the key is empty, the root is missing or the child element
        ' is missing.
        Return strRet
    End Function


    '機能　: タグの値を書く
    '戻り値: 成否（True:成功、False:失敗)
    '備考  : strKeyName  : 取得するタグ名（ルート配下）
    '      : strSet      : 設定したい文字列
    '      ：上の階層をタグの値として保持する
    '      ：例外が発生した場合は上位にスローする
    Public Function WriteProfileString(ByVal strKeyName As String, ByVal strSet As String) As Boolean

        ' An empty key returns False without touching the document or the file.
        Dim fRet As Boolean = False
        Try
            'キーがブランクなら抜ける
            If strKeyName = "" Then Exit Try
            'ルートタグの取得、存在しなければ作成
            Dim Root As XmlElement = XmlDoc.SelectSingleNode("SetConfing")
            If Root Is Nothing Then
                Root = XmlDoc.CreateElement("SetConfing")
                XmlDoc.AppendChild(Root)
            End If
            'ノードの取得、存在しなければ作成
            Dim e1 As XmlElement = Root.SelectSingleNode(strKeyName)
            ' A new element gets a single text node. For an existing element, setting InnerText
            ' replaces all of its content.
            If e1 Is Nothing Then
                e1 = XmlDoc.CreateElement(strKeyName)
                Dim Tex1 As XmlText = XmlDoc.CreateTextNode(strSet)
                e1.AppendChild(Tex1)
                Root.AppendChild(e1)
            Else
                e1.InnerText = strSet
            End If

            'ファイル書き込み
            XmlDoc.Save(XmlFileName)

            ' True is set only after Save has written the file.
            fRet = True

        Catch ex As System.Exception
            '想定しない例外が発生したら、
            '処理をやめてFalseを返す
            fRet = False
        End Try

        ' Any exception, such as a key that is not a valid element name or a failed save, becomes
        ' False. Changes already made in memory remain and are written by the next successful
        ' save.
        Return fRet
    End Function
End Class
