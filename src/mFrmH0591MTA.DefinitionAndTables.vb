' Turns the comma-separated screen definition strings held in mXml画面定義 into the shared item,
' report-header and command tables, and builds keyed lookup DataTables from master data.
' subXml_to_項目Data splits each definition and passes the fields to a storage helper that writes
' them into a fixed slot of gudt項目Data. While storing, the helper raises gintMaxColumn to the
' largest column of any slot whose flag is above zero. The command string is spread into
' gudtCommandData, and a first command of "1" turns on gblnAutoRun. SubDataTable_set adds
' primary-key columns to each shared table and then has a shared object fill it for company
' gintIni会社.
Option Explicit On

Imports System.IO.File
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export
Imports GrapeCity.ActiveReports.SectionReportModel

Partial Public Class mFrmH0591MTA
	Inherits System.Windows.Forms.Form


	'**************************************************
	'　機能：コマンドパラメタをXMLへ変換後に項目定義．
	'　引数：
	'　戻値：
	'**************************************************

	'**************************************************
	'　機能：ＸＭＬから項目定義情報へ各種情報クラスに取り込む
	'　引数：
	'　戻値：
	'　備考：
	'**************************************************
	Public Sub subXml_to_項目Data()
		' Reused for every split; each definition is read from fixed field positions, so a string
		' with too few commas raises IndexOutOfRangeException.
		Dim strTmp() As String
		'項目定義桁数初期化
		gudt項目Data(0).intColam = 14

		'タイトルクラスの部分
		strTmp = Split(mXml画面定義.Xml名称, ",")
		' Only the second field is used, trimmed; the first field is ignored here.
		gstrH0591MTATitle = Trim(strTmp(1))

		'ヘッダー印字処理
		strTmp = Split(mXml画面定義.Xmlタイトル, ",")
		gHeaderTitle = Trim(strTmp(1))

		strTmp = Split(mXml画面定義.Xml種別, ",")
		' The third field must be numeric: CInt raises InvalidCastException on text, while padded
		' digits such as "0006" give 6.
		gint1LineFlag = CInt(strTmp(2))
		gstr種別 = Trim(strTmp(1))

		strTmp = Split(mXml画面定義.Xmlヘダー, ",")
		gint2LineFlag = CInt(strTmp(2))

		'Header1行目
		strTmp = Split(mXml画面定義.Xmlタイトル, ",")
		' Slot 0 is filled before the reset below, so the title row's column never counts toward
		' gintMaxColumn.
		Call sub各項目定義変換処理(strTmp, 0)

		' From here on the maximum is taken over the item slots filled below.
		gintMaxColumn = 0

		'各定義変換
		strTmp = Split(mXml画面定義.Xml処理日付, ",")
		' Slot numbers are fixed and not contiguous: 1, 6, 12, 46 to 52, 64 to 100 and 123 to 200
		' are not written by this method.
		Call sub各項目定義変換処理(strTmp, 2)
		strTmp = Split(mXml画面定義.Xml店舗, ",")
		Call sub各項目定義変換処理(strTmp, 3)
		strTmp = Split(mXml画面定義.Xmlレジ, ",")
		Call sub各項目定義変換処理(strTmp, 4)
		strTmp = Split(mXml画面定義.Xml区分, ",")
		Call sub各項目定義変換処理(strTmp, 5)
		strTmp = Split(mXml画面定義.Xml履歴, ",")
		Call sub各項目定義変換処理(strTmp, 7)
		strTmp = Split(mXml画面定義.Xmlカード, ",")
		Call sub各項目定義変換処理(strTmp, 8)
		strTmp = Split(mXml画面定義.Xml伝票日付, ",")
		Call sub各項目定義変換処理(strTmp, 9)
		strTmp = Split(mXml画面定義.Xml伝票番号, ",")
		Call sub各項目定義変換処理(strTmp, 10)
		strTmp = Split(mXml画面定義.Xml行番号, ",")
		Call sub各項目定義変換処理(strTmp, 11)
		strTmp = Split(mXml画面定義.Xml担当者, ",")
		Call sub各項目定義変換処理(strTmp, 13)
		strTmp = Split(mXml画面定義.Xml仕入先, ",")
		Call sub各項目定義変換処理(strTmp, 14)
		strTmp = Split(mXml画面定義.Xmlメーカー, ",")
		Call sub各項目定義変換処理(strTmp, 15)
		strTmp = Split(mXml画面定義.Xml部門, ",")
		Call sub各項目定義変換処理(strTmp, 16)
		strTmp = Split(mXml画面定義.Xml部門客数, ",")
		Call sub各項目定義変換処理(strTmp, 17)
		strTmp = Split(mXml画面定義.Xml商品, ",")
		Call sub各項目定義変換処理(strTmp, 18)
		strTmp = Split(mXml画面定義.Xmlミックス, ",")
		Call sub各項目定義変換処理(strTmp, 19)
		strTmp = Split(mXml画面定義.Xml委託, ",")
		Call sub各項目定義変換処理(strTmp, 20)
		strTmp = Split(mXml画面定義.Xml特売, ",")
		Call sub各項目定義変換処理(strTmp, 21)
		strTmp = Split(mXml画面定義.Xml税区分, ",")
		Call sub各項目定義変換処理(strTmp, 22)
		strTmp = Split(mXml画面定義.Xml数量, ",")
		Call sub各項目定義変換処理(strTmp, 23)
		strTmp = Split(mXml画面定義.Xml原価, ",")
		Call sub各項目定義変換処理(strTmp, 24)
		strTmp = Split(mXml画面定義.Xml原価S, ",")
		Call sub各項目定義変換処理(strTmp, 25)
		strTmp = Split(mXml画面定義.Xml売価, ",")
		Call sub各項目定義変換処理(strTmp, 26)
		strTmp = Split(mXml画面定義.Xml売価S, ",")
		Call sub各項目定義変換処理(strTmp, 27)
		strTmp = Split(mXml画面定義.Xml売上売価, ",")
		Call sub各項目定義変換処理(strTmp, 28)
		strTmp = Split(mXml画面定義.Xml売上売価S, ",")
		Call sub各項目定義変換処理(strTmp, 29)

		strTmp = Split(mXml画面定義.Xml原価合計, ",")
		Call sub各項目定義変換処理(strTmp, 30)
		strTmp = Split(mXml画面定義.Xml原価合計S, ",")
		Call sub各項目定義変換処理(strTmp, 31)
		strTmp = Split(mXml画面定義.Xml売価合計, ",")
		Call sub各項目定義変換処理(strTmp, 32)
		strTmp = Split(mXml画面定義.Xml売価合計S, ",")
		Call sub各項目定義変換処理(strTmp, 33)
		strTmp = Split(mXml画面定義.Xml売上売価合計, ",")
		Call sub各項目定義変換処理(strTmp, 34)
		strTmp = Split(mXml画面定義.Xml売上売価合計S, ",")
		Call sub各項目定義変換処理(strTmp, 35)

		strTmp = Split(mXml画面定義.Xml値引区分, ",")
		Call sub各項目定義変換処理(strTmp, 36)
		strTmp = Split(mXml画面定義.Xml値引, ",")
		Call sub各項目定義変換処理(strTmp, 37)
		strTmp = Split(mXml画面定義.Xml値引S, ",")
		Call sub各項目定義変換処理(strTmp, 38)
		strTmp = Split(mXml画面定義.Xml小計按分, ",")
		Call sub各項目定義変換処理(strTmp, 39)
		strTmp = Split(mXml画面定義.Xmlミックス按分, ",")
		Call sub各項目定義変換処理(strTmp, 40)
		strTmp = Split(mXml画面定義.Xml税金按分, ",")
		Call sub各項目定義変換処理(strTmp, 41)

		strTmp = Split(mXml画面定義.Xml客層, ",")
		Call sub各項目定義変換処理(strTmp, 42)
		strTmp = Split(mXml画面定義.Xml客層1, ",")
		Call sub各項目定義変換処理(strTmp, 43)
		strTmp = Split(mXml画面定義.Xml売上時刻, ",")
		Call sub各項目定義変換処理(strTmp, 44)
		strTmp = Split(mXml画面定義.Xml在庫更新, ",")
		Call sub各項目定義変換処理(strTmp, 45)

		strTmp = Split(mXml画面定義.Xml品番, ",")
		Call sub各項目定義変換処理(strTmp, 53)
		strTmp = Split(mXml画面定義.Xmlカラー, ",")
		Call sub各項目定義変換処理(strTmp, 54)
		strTmp = Split(mXml画面定義.Xmlサイズ, ",")
		Call sub各項目定義変換処理(strTmp, 55)
		strTmp = Split(mXml画面定義.Xml季節, ",")
		Call sub各項目定義変換処理(strTmp, 56)
		strTmp = Split(mXml画面定義.Xmlカラー名称, ",")
		Call sub各項目定義変換処理(strTmp, 57)
		strTmp = Split(mXml画面定義.Xmlサイズ名称, ",")
		Call sub各項目定義変換処理(strTmp, 58)

		strTmp = Split(mXml画面定義.XmlDummy, ",")
		Call sub各項目定義変換処理(strTmp, 59)

		' A blank tax definition is replaced by a default and written back into mXml画面定義, so later
		' readers see it too. Traced through the helper: flag 0, column 0, check 1, numeric 0,
		' zero 0, byte 2, null 0. Its flag of 0 keeps it out of gintMaxColumn, and the empty text
		' after the trailing comma is never read.
		If String.IsNullOrWhiteSpace(mXml画面定義.Xml売価税コード) = True Then
			mXml画面定義.Xml売価税コード = "Dummy,       売価税コード,0,0,1,0,0,2,0,"
		End If
		strTmp = Split(mXml画面定義.Xml売価税コード, ",")
		Call sub各項目定義変換処理(strTmp, 60)
		If String.IsNullOrWhiteSpace(mXml画面定義.Xml売価税率) = True Then
			mXml画面定義.Xml売価税率 = "Dummy,               売価税率,0,0,0,0,0,2,0,"
		End If
		strTmp = Split(mXml画面定義.Xml売価税率, ",")
		Call sub各項目定義変換処理(strTmp, 61)

		If String.IsNullOrWhiteSpace(mXml画面定義.Xml原価税コード) = True Then
			mXml画面定義.Xml原価税コード = "Dummy,       原価税コード,0,0,1,0,0,2,0,"
		End If
		strTmp = Split(mXml画面定義.Xml原価税コード, ",")
		Call sub各項目定義変換処理(strTmp, 62)

		If String.IsNullOrWhiteSpace(mXml画面定義.Xml原価税率) = True Then
			mXml画面定義.Xml原価税率 = "Dummy,               原価税率,0,0,0,0,0,2,0,"
		End If
		strTmp = Split(mXml画面定義.Xml原価税率, ",")
		Call sub各項目定義変換処理(strTmp, 63)

		strTmp = Split(mXml画面定義.Xml計1, ",")
		Call sub各項目定義変換処理(strTmp, 101)
		strTmp = Split(mXml画面定義.Xml計2, ",")
		Call sub各項目定義変換処理(strTmp, 102)

		strTmp = Split(mXml画面定義.Xml計3, ",")
		Call sub各項目定義変換処理(strTmp, 103)
		strTmp = Split(mXml画面定義.Xml計4, ",")
		Call sub各項目定義変換処理(strTmp, 104)
		strTmp = Split(mXml画面定義.Xml計5, ",")
		Call sub各項目定義変換処理(strTmp, 105)
		strTmp = Split(mXml画面定義.Xml計6, ",")
		Call sub各項目定義変換処理(strTmp, 106)
		strTmp = Split(mXml画面定義.Xml計7, ",")
		Call sub各項目定義変換処理(strTmp, 107)
		strTmp = Split(mXml画面定義.Xml計8, ",")
		Call sub各項目定義変換処理(strTmp, 108)
		strTmp = Split(mXml画面定義.Xml計9, ",")
		Call sub各項目定義変換処理(strTmp, 109)
		strTmp = Split(mXml画面定義.Xml計10, ",")
		Call sub各項目定義変換処理(strTmp, 110)

		strTmp = Split(mXml画面定義.Xml計11, ",")
		Call sub各項目定義変換処理(strTmp, 111)
		strTmp = Split(mXml画面定義.Xml計12, ",")
		Call sub各項目定義変換処理(strTmp, 112)
		strTmp = Split(mXml画面定義.Xml計13, ",")
		Call sub各項目定義変換処理(strTmp, 113)
		strTmp = Split(mXml画面定義.Xml計14, ",")
		Call sub各項目定義変換処理(strTmp, 114)
		strTmp = Split(mXml画面定義.Xml計15, ",")
		Call sub各項目定義変換処理(strTmp, 115)
		strTmp = Split(mXml画面定義.Xml計16, ",")
		Call sub各項目定義変換処理(strTmp, 116)
		strTmp = Split(mXml画面定義.Xml計17, ",")
		Call sub各項目定義変換処理(strTmp, 117)
		strTmp = Split(mXml画面定義.Xml計18, ",")
		Call sub各項目定義変換処理(strTmp, 118)
		strTmp = Split(mXml画面定義.Xml計19, ",")
		Call sub各項目定義変換処理(strTmp, 119)
		strTmp = Split(mXml画面定義.Xml計20, ",")
		Call sub各項目定義変換処理(strTmp, 120)

		' In VB, comparing a string with Nothing is true for both Nothing and "", but unlike the
		' tax checks a whitespace-only value is not caught. The default parses as flag 0, column
		' 0, check 0, numeric 1, zero 0, byte 6, null 1.
		If mXml画面定義.XmlCREDIT_No = Nothing Then
			mXml画面定義.XmlCREDIT_No = "Dummy,        クレジット会社,0000,000,00000,001,0000,0006,1,"
		End If
		strTmp = Split(mXml画面定義.XmlCREDIT_No, ",")
		Call sub各項目定義変換処理(strTmp, 121)
		If mXml画面定義.XmlCREDIT_KAI = Nothing Then
			mXml画面定義.XmlCREDIT_KAI = "Dummy,       クレジット回数,0000,000,00000,001,0000,0006,1,"
		End If
		strTmp = Split(mXml画面定義.XmlCREDIT_KAI, ",")
		Call sub各項目定義変換処理(strTmp, 122)

		strTmp = Split(mXml画面定義.Xml読込ファイル, ",")
		Call sub各項目定義変換処理(strTmp, 201)
		strTmp = Split(mXml画面定義.Xml正常ファイル, ",")
		Call sub各項目定義変換処理(strTmp, 202)
		strTmp = Split(mXml画面定義.Xmlエラーファイル, ",")
		Call sub各項目定義変換処理(strTmp, 203)

		' Needs at least 31 fields; field 0 is skipped and fields 1 to 30 become the header names.
		strTmp = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
		Call sub帳票ヘッダー項目定義変換処理(strTmp, 0)

		' Copied whole, without splitting or trimming.
		gstrPrinterNm = mXml画面定義.Xmlプリンター

		'コマンド
		strTmp = Split(mstrCommand, ",")
		' Up to five command fields go to gudtCommandData(1) to (5); extra fields are dropped, and
		' entries past the supplied count keep their previous values.
		Call subＣｏｍｍａｎｄ項目定義変換処理(strTmp)

		' Exact match, with no trim, so " 1" does not start an auto run.
		If gudtCommandData(1).mstrCommand = "1" Then
			gblnAutoRun = True
		End If

	End Sub

	'**************************************************
	'　機能：各項目定義情報格納処理
	'　引数：
	'　　strData()　：項目定義情報
	'　　intI　　：項目定義情報数
	'　戻値：
	'**************************************************
	Private Sub sub各項目定義変換処理(ByVal strData() As String, _
									  ByVal intI As Integer)

		' Needs at least nine fields. Fields 2 to 8 go through CInt, and the name in field 1 is
		' stored untrimmed, with its leading spaces.
		With gudt項目Data(intI)
			.strDummy = strData(0)
			.strName = strData(1)
			.intFlag = CInt(strData(2))
			.intColam = CInt(strData(3))
			.intCheck = CInt(strData(4))
			.intNumeric = CInt(strData(5))
			.intZero = CInt(strData(6))
			.intByte = CInt(strData(7))
			.intNull = CInt(strData(8))

			' Example: flag 1 and column 20 with a current maximum of 14 raise gintMaxColumn to
			' 20. A flag of 0 leaves it alone, whatever the column.
			If .intFlag > 0 Then
				If .intColam > gintMaxColumn Then
					gintMaxColumn = .intColam
				End If
			End If
		End With

	End Sub
	'**************************************************
	'　機能：コマンド定義情報格納処理
	'　引数：
	'　　strData()　：項目定義情報
	'　戻値：
	'**************************************************
	Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

		Dim K As Integer

		' Field K is stored in entry K+1, so entry 0 is never written.
		For K = 0 To strData.GetUpperBound(0)
			Select Case K
				Case 0
					gudtCommandData(1).mstrCommand = strData(0)
				Case 1
					gudtCommandData(2).mstrCommand = strData(1)
				Case 2
					gudtCommandData(3).mstrCommand = strData(2)
				Case 3
					gudtCommandData(4).mstrCommand = strData(3)
				Case 4
					gudtCommandData(5).mstrCommand = strData(4)
			End Select
		Next

	End Sub

	'**************************************************
	'　機能：帳票ヘッダーの見出し項目定義情報格納処理
	'　引数：
	'　　strData()　：項目定義情報
	'　　intI　　：項目定義情報数
	'　戻値：
	'**************************************************
	Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, _
									ByVal intI As Integer)

		' Each header definition fills one record; the caller passes 0.
		With gudt帳票ヘッダー項目Data(intI)
			.mstrHeaderNm1 = strData(1)
			.mstrHeaderNm2 = strData(2)
			.mstrHeaderNm3 = strData(3)
			.mstrHeaderNm4 = strData(4)
			.mstrHeaderNm5 = strData(5)
			.mstrHeaderNm6 = strData(6)
			.mstrHeaderNm7 = strData(7)
			.mstrHeaderNm8 = strData(8)
			.mstrHeaderNm9 = strData(9)
			.mstrHeaderNm10 = strData(10)
			.mstrHeaderNm11 = strData(11)
			.mstrHeaderNm12 = strData(12)
			.mstrHeaderNm13 = strData(13)
			.mstrHeaderNm14 = strData(14)
			.mstrHeaderNm15 = strData(15)
			.mstrHeaderNm16 = strData(16)
			.mstrHeaderNm17 = strData(17)
			.mstrHeaderNm18 = strData(18)
			.mstrHeaderNm19 = strData(19)
			.mstrHeaderNm20 = strData(20)
			.mstrHeaderNm21 = strData(21)
			.mstrHeaderNm22 = strData(22)
			.mstrHeaderNm23 = strData(23)
			.mstrHeaderNm24 = strData(24)
			.mstrHeaderNm25 = strData(25)
			.mstrHeaderNm26 = strData(26)
			.mstrHeaderNm27 = strData(27)
			.mstrHeaderNm28 = strData(28)
			.mstrHeaderNm29 = strData(29)
			.mstrHeaderNm30 = strData(30)

		End With

	End Sub
	''' <summary>
	''' Call once per set of tables: each step adds named key columns, and adding a column name a
	''' second time to the same DataTable raises DuplicateNameException.
	''' </summary>
	Private Sub SubDataTable_set()

		' Each loader below follows the same pattern: add the key columns, set PrimaryKey, set the
		' company code on a shared object, then pass the table to that object's fill method.
		Call SubDataTable_Tenpo()

		Call SubDataTable_bumon()

		Call SubDataTable_maker()

		Call SubDataTable_Class()

		Call SubDataTable_Siire()

		Call SubDataTable_Hinban()

		Call SubDataTable_Tanto()

		Call SubDataTable_Sname()

		Call SubDataTable_RegMF()

		Call SubDataTable_MixMT()

		Call LoadDataTableTaxmf()

		Call SubDataTable_Err_Chk()

	End Sub
	Private Sub SubDataTable_Tenpo()
		' The single-column key lets a store be looked up with Rows.Find on CD.
		Dim pkeys(0) As DataColumn

		'店コードをキーとする
		pkeys(0) = gdtbTenpo.Columns.Add("CD", Type.GetType("System.Int32"))

		'CDをインデックスとしてセットする
		gdtbTenpo.PrimaryKey = pkeys

		With gobjTenpo
			.mintKAISYA = gintIni会社
			' The company code is assigned first so that the fill call runs for gintIni会社.
			Call .fncSQL_DataTable_Index_Get(gdtbTenpo)
		End With

	End Sub

	Private Sub SubDataTable_bumon()
		Dim pkeys(0) As DataColumn

		' Same layout as the store table: an Int32 CD column as the only key.
		pkeys(0) = gdtbBumon.Columns.Add("CD", Type.GetType("System.Int32"))
		gdtbBumon.PrimaryKey = pkeys

		With gobjBumon
			.mintKaisya = gintIni会社
			Call .fncSQL_DataTable_Index_Get(gdtbBumon)
		End With

	End Sub
	Private Sub SubDataTable_maker()
		Dim pkeys(0) As DataColumn

		pkeys(0) = gdtbMaker.Columns.Add("CD", Type.GetType("System.Int32"))
		gdtbMaker.PrimaryKey = pkeys

		With gobjMaker
			.mintKaisya = gintIni会社
			Call .fncSQL_DataTable_Index_Get(gdtbMaker)
		End With

	End Sub

	Private Sub SubDataTable_Class()
		Dim pkeys(0) As DataColumn

		pkeys(0) = gdtbClass.Columns.Add("CD", Type.GetType("System.Int32"))
		gdtbClass.PrimaryKey = pkeys

		With gobjClass
			.mintKaisya = gintIni会社
			Call .fncSQL_DataTable_Index_Get(gdtbClass)
		End With


	End Sub
	Private Sub SubDataTable_Siire()
		Dim pkeys(0) As DataColumn

		pkeys(0) = gdtbSiire.Columns.Add("CD", Type.GetType("System.Int32"))
		gdtbSiire.PrimaryKey = pkeys

		With gobjSiire
			.mintKAISYA = gintIni会社
			Call .fncSQL_DataTable_Index_Get(gdtbSiire)
		End With

	End Sub

	Private Sub SubDataTable_Hinban()
		' Two-part key: a row is found by maker code plus a string item number, so Rows.Find needs
		' both values in that order.
		Dim pkeys(1) As DataColumn

		pkeys(0) = gdtbHinban.Columns.Add("MAKER", Type.GetType("System.Int32"))
		pkeys(1) = gdtbHinban.Columns.Add("HINBAN", Type.GetType("System.String"))
		gdtbHinban.PrimaryKey = pkeys

		With gobjHinban
			.mintKAISYA = gintIni会社
			Call .fncSQL_DataTable_Index_Get(gdtbHinban)
		End With

	End Sub
	Private Sub SubDataTable_Tanto()
		Dim pkeys(0) As DataColumn

		' Keyed on Int64, unlike the other CD keys, so lookups must pass a value convertible to
		' Long.
		pkeys(0) = gdtbTanto.Columns.Add("CD", Type.GetType("System.Int64"))
		gdtbTanto.PrimaryKey = pkeys

		With gobjTanto
			.mintKAISYA = gintIni会社
			Call .fncSQL_DataTable_Index_Get(gdtbTanto)
		End With

	End Sub

	Private Sub SubDataTable_Sname()
		Dim pkeys(1) As DataColumn

		' Two-part Int32 key; Rows.Find takes the Main value first, then the Sub value.
		pkeys(0) = gdtbSname.Columns.Add("Main", Type.GetType("System.Int32"))
		pkeys(1) = gdtbSname.Columns.Add("Sub", Type.GetType("System.Int32"))
		gdtbSname.PrimaryKey = pkeys

		With gobjSname
			.mintKaisya = gintIni会社
			Call .fncSQL_DataTable_Index_Get(gdtbSname)
		End With

	End Sub

	Private Sub SubDataTable_RegMF()
		Dim pkeys(1) As DataColumn

		' Keyed by store and register number together; this table is filled by
		' FncREGMF_DataTable_Get_2 rather than the index fill used by the others.
		pkeys(0) = gdtbRegMF.Columns.Add("TENPO", Type.GetType("System.Int32"))
		pkeys(1) = gdtbRegMF.Columns.Add("REGNO", Type.GetType("System.Int32"))
		gdtbRegMF.PrimaryKey = pkeys

		With gobjRegMF
			.mintKaisya = gintIni会社
			Call .FncREGMF_DataTable_Get_2(gdtbRegMF)
		End With

	End Sub

	Private Sub SubDataTable_MixMT()
		Dim pkeys(1) As DataColumn

		' Keyed per store, so the same CD may appear once for each TENPO value.
		pkeys(0) = gdtbMixMT.Columns.Add("TENPO", Type.GetType("System.Int32"))
		pkeys(1) = gdtbMixMT.Columns.Add("CD", Type.GetType("System.Int32"))
		gdtbMixMT.PrimaryKey = pkeys

		With gobjMIXMT
			.mintKAISYA = gintIni会社
			Call .fncSQL_DataTable_Index_Get(gdtbMixMT)
		End With


	End Sub

End Class
