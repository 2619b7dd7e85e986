' Runs when the form loads and prepares the shared state the rest of the form relies on. It first
' starts the common helper and gets a database connection, opening a new one or reusing one
' already open. It then hands that connection and helper to every shared lookup object and copies
' the XML start-up settings into globals. Next it reads the system row and several keyed rows
' through gobjSystm and gobjSname, which only works because those objects already received the
' connection. Flags read there decide whether the last table-setup routines run.
Option Explicit On

Imports Oracle.DataAccess.Client
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports

Partial Public Class mFrmH0591MTA
	Inherits System.Windows.Forms.Form

#Region " 共通変数宣言 "

#End Region

	Private Sub mFrmH0591MTA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

		'バージョン情報を取得
		gstrVER = "Ver " & Me.ProductVersion

		gstrAPL_PATH = Application.StartupPath
		' The helper needs the start-up path before pfc共通開始 runs, so this assignment must stay
		' ahead of that call.
		gobjCommDB.mstrPATH = gstrAPL_PATH
		'共通処理初期
		If gobjCommDB.pfc共通開始(Nothing) = False Then
			' End stops the whole application at once, so nothing below runs when start-up fails.
			MsgBox("プログラム開始できませんでした。強制終了いたします。")
			End
		End If

		' An already-open mcnnMate is pushed into the helper instead of opening a second one.
		' mblnDBOpen records True only when this form opened the connection itself.
		If mcnnMate.State = ConnectionState.Closed Then
			If gobjCommDB.pfcDBOpen = False Then
				MsgBox("データベースに接続できませんでした。強制終了いたします。")
				End
			End If
			mcnnMate = gobjCommDB.mcnnMate
			mblnDBOpen = True
		Else
			gobjCommDB.mcnnMate = mcnnMate
			mblnDBOpen = False
		End If

		' Every lookup object receives the same connection object, so all later queries share one
		' session.
		gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
		gobjBumon.mcnnMate = gobjCommDB.mcnnMate
		gobjTanto.mcnnMate = gobjCommDB.mcnnMate
		gobjSiire.mcnnMate = gobjCommDB.mcnnMate
		gobjSystm.mcnnMate = gobjCommDB.mcnnMate
		gobjMaker.mcnnMate = gobjCommDB.mcnnMate
		gobjClass.mcnnMate = gobjCommDB.mcnnMate
		gobjHinban.mcnnMate = gobjCommDB.mcnnMate
		gobjSname.mcnnMate = gobjCommDB.mcnnMate
		gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
		gobjTaxMF.mcnnMate = gobjCommDB.mcnnMate
		gobjRegMF.mcnnMate = gobjCommDB.mcnnMate
		gobjKMF.mcnnMate = gobjCommDB.mcnnMate
		gobjMIXMT.mcnnMate = gobjCommDB.mcnnMate


		gFrm店舗選択.mcnnMate = gobjCommDB.mcnnMate

		gobjURTZ.mcnnMate = gobjCommDB.mcnnMate
		gobjURTZ配列.mcnnMate = gobjCommDB.mcnnMate
		gobjSyohn配列.mcnnMate = gobjCommDB.mcnnMate
		gobjBSyohn.mcnnMate = gobjCommDB.mcnnMate
		gobjTANAKAN配列.mcnnMate = gobjCommDB.mcnnMate


		' The same helper instance is handed out as well, so settings and system date loaded into
		' it are visible to every object.
		gobjTenpo.mobjcommDB = gobjCommDB
		gobjBumon.mobjcommDB = gobjCommDB
		gobjTanto.mobjcommDB = gobjCommDB
		gobjSiire.mobjcommDB = gobjCommDB
		gobjSystm.mobjcommDB = gobjCommDB
		gobjMaker.mobjcommDB = gobjCommDB
		gobjClass.mobjcommDB = gobjCommDB
		gobjHinban.mobjcommDB = gobjCommDB
		gobjSname.mobjcommDB = gobjCommDB
		gobjSyohn.mobjcommDB = gobjCommDB
		gobjTaxMF.mobjcommDB = gobjCommDB
		gobjRegMF.mobjcommDB = gobjCommDB
		gobjKMF.mobjcommDB = gobjCommDB
		gobjMIXMT.mobjcommDB = gobjCommDB

		gFrm店舗選択.gobjcommDB = gobjCommDB

		gobjURTZ.mobjcommDB = gobjCommDB
		gobjURTZ配列.mobjcommDB = gobjCommDB
		gobjSyohn配列.mobjcommDB = gobjCommDB
		gobjBSyohn.mobjcommDB = gobjCommDB
		gobjTANAKAN配列.mobjcommDB = gobjCommDB

		' The start date and time come from the helper after pfcGetSysdate fills them, not from
		' the local clock.
		Call gobjCommDB.pfcGetSysdate()
		gintSTART_Date = gobjCommDB.mintSYSDATE
		gintSTART_Time = gobjCommDB.mintSYSDATE_Time

		' CInt, CLng and CBool throw if an XML value cannot be converted, so a malformed settings
		' file stops the load here.
		gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
		gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
		gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
		gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
		gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
		glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
		gintIni複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
		gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
		gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
		gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
		gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
		gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
		gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
		gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
		gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
		gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
		gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
		gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
		gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
		gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
		gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
		gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
		gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
		gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
		gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
		gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
		gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
		gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
		gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)
		gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)
		gintIni履歴実行 = CInt(gobjCommDB.Xml初期設定.Xml履歴実行)

		mintHasu = 0
		With gobjSystm

			' Clearing first keeps leftover fields from an earlier read out of the result when
			' only the company key is set.
			.subシステム_Clear_All()

			.mudtSYSTM(0).mintKAISYA = gintIni会社
			If .fncシステム_get = True Then
				gintLockDate = .mudtSYSTM(0).mintURILOCK
				mintHasu = .mudtSYSTM(0).mintHASU

				gintURDENGYO = .mudtSYSTM(0).mintURDENGYO
				' A stored 0 becomes 98, and any other value is lowered by 2, for example 30
				' becomes 28. If the row is not found, gintURDENGYO keeps its previous value.
				If gintURDENGYO = 0 Then
					gintURDENGYO = 98
				Else
					gintURDENGYO = gintURDENGYO - 2
				End If
			End If
		End With
		' These defaults stay in effect when the lookup below finds no row.
		gintSyohnTenpoLock = 0
		gintBSyohn_Zaiko = 0
		gobjSyohn.mintSyohnTenpoLock = 0
		With gobjSname
			.mudtSNAME(0).mintKAISYA = gintIni会社
			.mudtSNAME(0).mintMAIN = 999
			.mudtSNAME(0).mlngSUB = 40
			If .fncその他名_get() = True Then
				gobjSyohn.mintSyohnTenpoLock = .mudtSNAME(0).mdecVALUE1
				gintSyohnTenpoLock = .mudtSNAME(0).mdecVALUE1
				gintBSyohn_Zaiko = .mudtSNAME(0).mdecVALUE2
			End If
		End With

		mintZaikoUp = 0
		With gobjSname
			.mudtSNAME(0).mintKAISYA = gintIni会社
			.mudtSNAME(0).mintMAIN = 999
			.mudtSNAME(0).mlngSUB = 25
			If .fncその他名_get() = True Then
				mintZaikoUp = .mudtSNAME(0).mdecVALUE1
			End If
		End With

		With gobjSname
			.mudtSNAME(0).mintKAISYA = gintIni会社
			.mudtSNAME(0).mintMAIN = 999
			.mudtSNAME(0).mlngSUB = 179
			' Both flags start False and become True only when the row exists and the matching
			' value is nonzero.
			gblnEnableLockDate_SDate = False
			gblnEnableLockDate_DDate = False
			If .fncその他名_get() = True Then
				gblnEnableLockDate_SDate = .mudtSNAME(0).mdecVALUE1
				gblnEnableLockDate_DDate = .mudtSNAME(0).mdecVALUE2
			End If
		End With

		'gintLockDate
		Dim strDate As String
		Dim dtmDate As Date
		With gobjSname
			.mudtSNAME(0).mintKAISYA = gintIni会社
			.mudtSNAME(0).mintMAIN = 460
			.mudtSNAME(0).mlngSUB = 51
			gintLockFlg = 0
			If .fncその他名_get() = True Then
				gintLockFlg = .mudtSNAME(0).mdecVALUE1
				' The shift applies only when the flag is 0 and the lock date has at least eight
				' digits.
				If gintLockFlg = 0 _
							AndAlso gintLockDate.ToString.Length > 7 Then
					' Slashes are inserted after the year and the month, giving yyyy/MM/dd. The
					' implicit parse on the next line depends on the current culture. AddMonths
					' then moves the date back one month, clamping to that month's last day, and
					' the result is stored back as a yyyyMMdd integer.
					strDate = gintLockDate.ToString.Insert(4, "/").Insert(7, "/")
					dtmDate = strDate
					dtmDate = dtmDate.AddMonths(-1)
					gintLockDate = dtmDate.ToString("yyyyMMdd")
				End If
			End If
		End With

		mintCrossMall = 0
		With gobjSname
			.mudtSNAME(0).mintKAISYA = gintIni会社
			.mudtSNAME(0).mintMAIN = 999
			.mudtSNAME(0).mlngSUB = 451
			If .fncその他名_get() = True Then
				mintCrossMall = .mudtSNAME(0).mdecVALUE2
			End If
		End With

		' Each routine runs only when its flag is exactly 1. Any other value skips it.
		If mintZaikoUp = 1 Then
			Call subZAIKO_Table_Set() '在庫調整PGによる
			Call subTenpo_Tanaorosi_Get() '棚卸テーブル店番数セット
		End If

		If mintCrossMall = 1 Then
			Call subCrossMall_Table_Set()
		End If

	
	End Sub

End Class
