' Keeps one shared Settings object holding user and extension IDs and keys, two flags, a software
' number, a site address and a trial length, and stores it in a single file as either XML or
' binary. Callers reach the object through Instance, which creates a default object on first use.
' The Load methods replace Instance with what they read, and the Save methods write whatever
' Instance currently holds. Both formats use the same path from GetSettingPath, so a file must be
' read back with the Load method that matches the format it was saved in. Binary loading goes
' through a nested binder that rejects every type name except Settings.
Imports System
Imports System.Xml.Serialization
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

<Serializable()> _
Public Class Settings

#Region "メンバ"
    ''' <summary>
    ''' These initializers supply the values for a fresh object and for XML loading, because
    ''' XmlSerializer runs New and then sets only the elements present in the file; any property
    ''' missing from the XML keeps the value given here.
    ''' </summary>
    Private _UserID As String = ""                                  ' ユーザーID
    Private _UserKey As String = ""                                 ' ユーザーキー
    Private _ExpandedID As String = ""                              ' 拡張機能を使用するためのID
    Private _ExpandedKey As String = ""                             ' 拡張機能を使用するためのキー
    Private _ExpandedFlag As Boolean = False                        ' 拡張機能を使用できる場合、True
    ''' <summary>
    ''' A default object, used when no file has been loaded, starts with this flag on and
    ''' ExpandedFlag off.
    ''' </summary>
    Private _SharewareFlag As Boolean = True                        ' シェアウェアとして振る舞う場合、True
    Private _SoftwareID As Integer = 24                             ' 本ソフトウェアのID
    Private _URL As String = "http://www.sample-software.example/"  ' サイトアドレス

    Private _TrialTime As Integer = 30          ' 試用する日数

#End Region

#Region "プロパティ"
    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' ユーザーID
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Property UserID() As String
        Get
            Return _UserID
        End Get
        Set(ByVal value As String)
            ' Nothing is accepted here; XmlSerializer omits a null string element, so after a save
            ' and reload the value comes back as the empty-string default.
            _UserID = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' ユーザーキー
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Property UserKey() As String
        Get
            Return _UserKey
        End Get
        Set(ByVal value As String)
            _UserKey = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 拡張機能を使用するためのID
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Property ExpandedID() As String
        Get
            Return _ExpandedID
        End Get
        Set(ByVal value As String)
            _ExpandedID = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 拡張機能を使用するためのキー
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Property ExpandedKey() As String
        Get
            Return _ExpandedKey
        End Get
        Set(ByVal value As String)
            _ExpandedKey = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 拡張機能を使用できる場合、True
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Property ExpandedFlag() As Boolean
        Get
            Return _ExpandedFlag
        End Get
        Set(ByVal value As Boolean)
            _ExpandedFlag = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' シェアウェアとして動作する場合、True
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Property SharewareFlag() As Boolean
        Get
            Return _SharewareFlag
        End Get
        Set(ByVal value As Boolean)
            _SharewareFlag = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 本ソフトウェアのID
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Property SoftwareID() As Integer
        Get
            Return _SoftwareID
        End Get
        Set(ByVal value As Integer)
            _SoftwareID = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' サイトアドレス
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Property URL() As String
        Get
            Return _URL
        End Get
        Set(ByVal value As String)
            _URL = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 試用する日数
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Property TrialTime() As Integer
        Get
            Return _TrialTime
        End Get
        Set(ByVal value As Integer)
            _TrialTime = value
        End Set
    End Property

#End Region

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' デフォルトコンストラクタ
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Sub New()
    End Sub

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' The singleton instance
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    <NonSerialized()> _
    Private Shared _instance As Settings

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Get the singleton instance
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    <XmlIgnore()> _
    Public Shared Property Instance() As Settings
        Get
            ' Creates the object on first read, so callers never get Nothing even when no Load
            ' method has run.
            If _instance Is Nothing Then
                _instance = New Settings
            End If
            Return _instance
        End Get
        Set(ByVal value As Settings)
            ' Assigning Nothing is allowed; the next read of Instance then builds a new default
            ' object.
            _instance = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' XMLファイルから設定情報を読み込む
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Shared Sub LoadFromXmlFile()
        ' 設定ファイルのパス取得
        Dim strSettingPath As String = GetSettingPath()

        ' ファイル 読み取り
        Dim fs As New FileStream(strSettingPath, FileMode.Open, FileAccess.Read)

        ' XmlSerializer writes and reads only public read/write properties, so the private fields
        ' travel through their properties, and the shared Instance is excluded.
        Dim xs As New XmlSerializer(GetType(Settings))
        ' デシリアライズ
        Dim obj As Object = xs.Deserialize(fs)
        ' The stream is closed before Instance is replaced; if Deserialize throws, Instance keeps
        ' its previous object. FileMode.Open means a missing file raises an exception instead of
        ' producing defaults.
        fs.Close()

        ' The serializer was built for Settings, so the cast matches the type it returns.
        Instance = DirectCast(obj, Settings)
    End Sub

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' XMLファイルに設定を書き込む
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Shared Sub SaveToXmlFile()
        ' 設定ファイルのパス取得
        Dim strSettingPath As String = GetSettingPath()

        ' ファイル 書き込み
        Dim fs As New FileStream(strSettingPath, FileMode.Create, FileAccess.Write)

        ' FileMode.Create above truncates an existing file, so the old contents are gone before
        ' the new XML is written.
        Dim xs As New XmlSerializer(GetType(Settings))
        ' シリアル化及び保存
        xs.Serialize(fs, Instance)
        ' The file only holds complete data once Serialize returns; an exception inside Serialize
        ' leaves a partial file behind.
        fs.Close()
    End Sub

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' バイナリファイルから設定情報を読み込む
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Shared Sub LoadFromBinaryFile()
        ' 設定ファイルのパス取得
        Dim strSettingPath As String = GetSettingPath()

        ' ファイル 読み取り
        Dim fs As New FileStream(strSettingPath, FileMode.Open, FileAccess.Read)

        ' BinaryFormatter stores the private fields directly and, on reading, does not run New or
        ' the field initializers, so every value comes from the file.
        Dim f As New BinaryFormatter
        ' 読み込める型を設定クラスに限定する
        f.Binder = New SettingsBinder
        ' デシリアライズ
        Dim obj As Object = f.Deserialize(fs)
        ' As with XML loading, Instance changes only after Deserialize has succeeded.
        fs.Close()

        ' The binder only lets Settings through, so the object returned here has that type.
        Instance = DirectCast(obj, Settings)
    End Sub

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' バイナリファイルに設定情報を書き込む
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Public Shared Sub SaveToBinaryFile()
        ' 設定ファイルのパス取得
        Dim strSettingPath As String = GetSettingPath()

        ' ファイル 書き込み
        Dim fs As New FileStream(strSettingPath, FileMode.Create, FileAccess.Write)

        ' No binder is set when saving because it only takes part in reading type names back.
        Dim f As New BinaryFormatter
        ' シリアル化及び保存
        f.Serialize(fs, Instance)
        ' The binary output overwrites the same path the XML methods use.
        fs.Close()
    End Sub

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 設定ファイルのパスを取得
    ''' </summary>
    ''' <returns>設定ファイルのパス</returns>
    ''' -----------------------------------------------------------------------------------------------
    Public Shared Function GetSettingPath() As String
        ' 環境依存文字（'\'、'/'）があった場合に
        ' 環境に応じた文字に変換できるようにPath.Combineを使用する
        Dim strSettingPath As String = Path.Combine(strDataPath, _
             Application.ProductName & ".config")

        ' For example, a data path of C:\Data and a product name of App give C:\Data\App.config.
        Return strSettingPath
    End Function

    ''' -----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' デシリアライズできる型を設定クラスのみに限定する
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------
    Private NotInheritable Class SettingsBinder
        Inherits SerializationBinder

        ''' <summary>
        ''' BinaryFormatter calls this for type names read from the stream and creates only the Type
        ''' returned; the assembly name is ignored, and only the full type name is compared.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' An exact, case-sensitive match on the full name is needed; any other name reaches
            ' the Throw below and stops the load.
            If typeName = GetType(Settings).FullName Then
                Return GetType(Settings)
            End If
            ' The exception ends Deserialize in LoadFromBinaryFile before Instance is replaced.
            Throw New SerializationException("許可されていない型です: " & typeName)
        End Function
    End Class

End Class
