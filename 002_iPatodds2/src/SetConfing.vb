' Holds the application's settings as one shared instance and stores it in a single file next to
' the executable, either as XML or in binary form. Callers read and change values through Instance
' and then call a save method. A load method replaces Instance with a newly deserialized object.
' Both formats use the same path, so a file must be loaded with the format that last saved it, or
' deserialization throws.
Option Compare Text

Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' BinaryFormatter needs Serializable. XmlSerializer uses the public read/write properties instead.
''' </summary>
<System.Serializable()> _
Public Class SetConfing
    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor. Property initializers run during
    ''' construction, so settings missing from an XML file keep their default values after loading.
    ''' </summary>
    Public Sub New()

    End Sub

    'メイン=チェックボタンのFlagたち
    Private _Siki(7) As Boolean

    ''' <summary>
    ''' The getter always returns a fixed notice and the setter discards any input. The empty setter
    ''' lets XmlSerializer write the notice into the file, while an edited value is ignored when the
    ''' file is loaded.
    ''' </summary>
    Public Property app_Info As String
        Get
            Return "編集禁止このファイルをいじると動作しなくなります。"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Public Property app_uninst As String
        Get
            Return "ファイルを削除すればアンインストールされ個人情報は消去されます"
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    'odzのPan4の設定
    Public Property OdzStart As Integer
    Public Property OdzTime As Integer
    Public Property OdzSave As Boolean
    Public Property OdzToday As Boolean
    Public Property OldFile As Boolean      '2014.06.05追加
    Public Property WebBrowser As Boolean   '2014.06.09追加
    Public Property WindowState As Boolean  '2014-12-27 IE最大化or最小化
    ''' <summary>
    ''' Strings default to empty rather than Nothing, so a fresh instance can be read without null
    ''' checks.
    ''' </summary>
    Public Property dirOdz As String = ""
    Public Property dirOld As String = ""
    Public Property dirBet As String = ""
    Public Property dirLog As String = ""   '2014-07-06 dir3分追加
    Public Property dirXls As String = ""   '2015-04-07 dir3分追加
    Public Property dirJra As String = ""

    '閾
    Public Property PatNumber As Integer = 0
    Public Property Pat1_inetID As String = ""
    Public Property Pat1_kanyu As String = ""
    Public Property Pat1_ansyou As String = ""
    Public Property Pat1_ARS As String = ""
    Public Property Pat1_bank As String = ""
    Public Property PatCombo1 As Integer = 0
    Public Property Pat2_inetID As String = ""
    Public Property Pat2_kanyu As String = ""
    Public Property Pat2_ansyou As String = ""
    Public Property Pat2_ARS As String = ""
    Public Property Pat2_bank As String = ""
    Public Property PatCombo2 As Integer = 0
    Public Property Pat3_inetID As String = ""
    Public Property Pat3_kanyu As String = ""
    Public Property Pat3_ansyou As String = ""
    Public Property Pat3_ARS As String = ""
    Public Property Pat3_bank As String = ""
    Public Property PatCombo3 As Integer = 0
    Public Property BetTime As Integer = 0
    Public Property User As String = ""
    Public Property LoginID As String = ""
    Public Property Money As Integer
    '式別
    Public Property sikiTan As Boolean = False
    Public Property sikiWak As Boolean = False
    Public Property sikiUma As Boolean = False
    Public Property sikiWide As Boolean = False
    Public Property sikiTan2 As Boolean = False
    Public Property sikiFuk3 As Boolean = False
    Public Property sikiTan3 As Boolean = False
    Public Property sikiDen As Boolean = False
    Public Property sikiSei As Boolean = False
    Public Property sikiPay As Boolean = False
    'フォームの座標
    Public Property frmMain As Point '2017-04-17 追加
    Public Property frmOdds As Point
    Public Property Location As Point
    Public Property frmWeb As Point '2014-12-27 追加
    'メインフォーム
    Public Property frmMainHeight As Integer '2014-12-27 追加
    Public Property frmMainLocation As Point ''2014-12-27 追加
    '電卓位置
    Public Property frmDenWidth As Integer '2014-12-27 追加
    Public Property frmDenLocation As Point '2014-12-27 追加
    'note位置
    Public Property frmNoteHeight As Integer '2014-12-27 追加
    Public Property frmNoteLocation As Point '2014-12-27 追加
    '配当のフォームの
    Public Property frmPayLocation As Point '2017-08-12 追加
    Public Property frmPayHeight As Integer
    Public Property frmPayWidth As Integer
End Class

Partial Public Class SetConfing
    <System.NonSerialized()> _
    Private Shared _instance As SetConfing
    <System.Xml.Serialization.XmlIgnore()> _
    Public Shared Property Instance() As SetConfing
        Get
            ' Because of lazy creation, Instance is never Nothing when read, even if no file was
            ' loaded; in that case it holds the defaults.
            If (_instance Is Nothing) Then
                _instance = New SetConfing()
            End If
            Return _instance
        End Get
        Set(ByVal value As SetConfing)
            _instance = value
        End Set
    End Property


    Public Shared Sub LoadFromXmlFile()
        Dim path As String = GetSettingPath()
        Dim xs As New XmlSerializer(GetType(SetConfing))
        Dim obj As Object
        ' FileMode.Open throws if the file does not exist. Instance is replaced only after a
        ' successful deserialize, so on any failure the previous object stays in place.
        Using fs As New FileStream(path, FileMode.Open, FileAccess.Read)
            obj = xs.Deserialize(fs)
        End Using
        Instance = DirectCast(obj, SetConfing)
    End Sub
    Public Shared Sub SaveToXmlFile()
        Dim path As String = GetSettingPath()
        ' FileMode.Create truncates an existing file, so the previous settings are replaced
        ' entirely.
        Dim fs As New FileStream(path, FileMode.Create, FileAccess.Write)
        Dim xs As New XmlSerializer(GetType(SetConfing))
        xs.Serialize(fs, Instance)
        fs.Close()
    End Sub
    Public Shared Sub LoadFromBinaryFile()
        Dim path As String = GetSettingPath()
        Dim fs As New FileStream(path, FileMode.Open, FileAccess.Read)
        Dim bf As New BinaryFormatter()
        ' The binder limits which types the stream may name during deserialization.
        bf.Binder = New SettingBinder()
        Dim obj = bf.Deserialize(fs)
        fs.Close()
        Instance = DirectCast(obj, SetConfing)
    End Sub
    Public Shared Sub SaveToBinaryFile()
        Dim path As String = GetSettingPath()
        Dim fs As New FileStream(path, FileMode.Create, FileAccess.Write)
        Dim bf As New BinaryFormatter()
        bf.Serialize(fs, Instance)
        fs.Close()
    End Sub

    '設定ファイルに含まれる型だけを読み込む
    Private Class SettingBinder
        Inherits SerializationBinder
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' The type is resolved from the type and assembly names stored in the stream. A name
            ' that cannot be found gives Nothing, which fails every check below and reaches the
            ' throw.
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName)
            ' Only the settings class, Point and Boolean arrays are accepted. Any other type named
            ' in the file raises a SerializationException.
            If t Is GetType(SetConfing) OrElse t Is GetType(Point) OrElse t Is GetType(Boolean()) Then
                Return t
            End If
            Throw New SerializationException("許可されていない型です: " & typeName)
        End Function
    End Class

    Private Shared Function GetSettingPath_OLD() As String
        Dim p As String = ""
        Return p
    End Function

    Private Shared Function GetSettingPath() As String
        Dim base = My.Application.Info.DirectoryPath
        ' The file sits in the application directory and is named after App設定.SoftName. For a
        ' SoftName of "Tool", the path is "<dir>\Tool.ini.config".
        Return base + "\" + App設定.SoftName + ".ini.config"
    End Function

End Class
