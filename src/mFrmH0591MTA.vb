' Holds the state for a Windows Forms screen that takes in sales CSV data. It declares the
' controls for the read and NG file paths, an error on/off radio pair and labels, and Oracle
' connection, command, reader and transaction fields. It also keeps function-key flags, integer
' settings, and objects for an XML screen definition read through XmlSerializer. The constructor
' builds the controls before anything else uses them, and Dispose releases the component container
' before the base form.
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mFrmH0591MTA
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtNG_File As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRead_File As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbnERROn As System.Windows.Forms.RadioButton
    Friend WithEvents rbnERROff As System.Windows.Forms.RadioButton
    Friend WithEvents lblヘッド As System.Windows.Forms.Label
    Friend WithEvents lbl種別 As System.Windows.Forms.Label
    Friend WithEvents lblNG_CO As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label

#Region "共通変数の定義(DataBace関連の定義も含む)"
    'データベースオブジェクト変数
    Private mblnDBOpen As Boolean   'データベースオープン状況の定義
    Private mstrCommand As String   'オラクルコマンド実行用文字列

    'オラクルカーソルオブジェクト変数
    Private mcmdMate As New Oracle.DataAccess.Client.OracleCommand

    'データリーダー定義
    Private drdMate As Oracle.DataAccess.Client.OracleDataReader

    'データベースオブジェクト変数
    Public mcnnMate As New Oracle.DataAccess.Client.OracleConnection

    Public mtrnOracle As Oracle.DataAccess.Client.OracleTransaction

    '### Fキー制御関連
    'Fキー押下状況配列  Tureは押されています
    Dim Fkey(24) As Boolean 'Fkey配列の初期化

    '### 入力されたデータが正しいのかの判定  Tureは正しいです
    Dim mblnChk_Cancel As Boolean   'キャンセルキーの判定に使用します。

    '### エラーが発生しているのかを識別します
    Dim mblnERR_On As Boolean

    'FキーのボタンのOn Off機能で使用しています
    Dim mblnFButton_On As Boolean

    ''' <summary>
    ''' Both objects are created with each form instance and stand alone until they are replaced or
    ''' added to a container.
    ''' </summary>
    Dim mconCONTROL As New Control 'アクティブコントロール
    Dim mlbl処理区分 As New Label

    'デフォルトは全ての項目がfalse
    '            入力制御
    '           Not mint関数() → 入力欄には制限を設けない
    '           1,2,3……………→ 半角英数の桁数制限
    '           ‐1,‐2,‐3……→ 半角数字の桁数制限
#End Region

    Private mintBumon As Integer        '部門設定（0:部門データ表示する　1：部門データ表示しない）
    Private mintHasu As Integer        '端数計算（0:自由設定　1:切り捨て　2:四捨五入　3:切り上げ）
    Private mintZaikoUp As Integer        '在庫部数連動（0:しない　1:する）
    Private mintCrossMall As Integer        'クロスモール同時出品（0:しない　1:する）

#Region "Xmlファイル関連の定義"
    Public mXml画面定義 As New XmlData

    Public mstr画面定義_File As String = "\INI\H0591MTA_売上CSV取込.xml"       '売上CSV取込XMLファイル名

    Public mstrXml画面定義_File As String

    Public Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")

    ''' <summary>XmlSerializerオブジェクトを作成  シリアル化する型を指定する</summary>
    Public serializer As New XmlSerializer(GetType(XmlData))

#End Region


    ''' <summary>
    ''' The table stays Nothing until it is assigned.
    ''' </summary>
    Dim Urtzt101Rows As DataTable

    Public Sub New()
        'この呼び出しはデザイナーで必要です。
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container may be Nothing, and this check keeps Dispose from failing in
        ' that case.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base Dispose runs whether disposing is True or False, so the form's own cleanup is
        ' never skipped.
        MyBase.Dispose(disposing)
    End Sub

End Class
