' 売上CSV取込の共通変数、起動処理（Sub Main）、正常バックアップファイル削除
Imports System.IO

Public Module ModH0591MTA_Main

    ''' <summary>
    ''' Program ID written with error-log entries, as SubOK_File_Delete does.
    ''' </summary>
    Public Const gstrPGMID As String = "H0591MTA"

#Region "共通クラス・マスタクラス"
    ''' <summary>
    ''' Shared objects are created once for the module. gFrm店舗選択 holds the store list and the
    ''' blnTSEL flags that FrmH0591MTA_設定 shows and writes back.
    ''' </summary>
    Public gobjCommDB As New cls共通処理.cls共通
    Public gobj共通TAX As New cls共通処理.cls共通TAX
    Public gobjTenpo As New clsTENPO.clsTENPO
    Public gobjBumon As New clsBUMON.clsBUMON
    Public gobjTanto As New clsTANTO.clsTANTO
    Public gobjSiire As New clsSIIRE.clsSIIRE
    Public gobjSystm As New clsSYSTM.clsSYSTM
    Public gobjMaker As New clsMAKER.clsMAKER
    Public gobjClass As New clsCLASS.clsCLASS
    Public gobjHinban As New clsHINBAN.clsHINBAN
    Public gobjSname As New clsSNAME.clsSNAME
    Public gobjSyohn As New clsSYOHN.clsSYOHN
    Public gobjTaxMF As New clsTAXMF.clsTAXMF
    Public gobjRegMF As New clsREGMF.clsREGMF
    Public gobjKMF As New clsKMF.clsKMF
    Public gobjMIXMT As New clsMIXMT.clsMIXMT
    Public gobjJan As New clsJAN.clsJAN
    Public gobjPassWord As New frmPassWord.mfrmPassWord
    Public gFrm店舗選択 As New frm店舗選択.mfrm店舗選択
    Public gobjURTZ As New clsURTZ.clsURTZ
    Public gobjURTZ配列 As New clsURTZ配列.clsURTZ配列
    Public gobjSyohn配列 As New clsSYOHN配列.clsSYOHN配列
    Public gobjBSyohn As New clsBSYOHN.clsBSYOHN
    Public gobjTANAKAN配列 As New clsTANAKAN配列.clsTANAKAN配列
#End Region

#Region "画面定義・取込データ"
    ''' <summary>
    ''' Declared without a size, so it holds Nothing until it is sized.
    ''' </summary>
    Public gudtURTZ() As Data
    ''' <summary>
    ''' Elements 0 to 203. subXml_to_項目Data fills fixed slots up to 203 and leaves the gaps empty,
    ''' and slot 202 drives SubOK_File_Delete. A new slot above 203 needs a larger array.
    ''' </summary>
    Public gudt項目Data(203) As 項目Data
    ''' <summary>
    ''' Elements 0 to 5, of which only 1 to 5 receive command fields.
    ''' </summary>
    Public gudtCommandData(5) As CommandData
    ''' <summary>
    ''' A single element, because the header conversion writes only index 0.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(0) As 帳票ヘッダー項目Data
    Public gintTenpo() As Integer
    Public gintTenpo_max As Integer

    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String
    Public gstrH0591MTATitle As String
    Public gstr種別 As String
    ''' <summary>
    ''' Both line flags come from part 2 of their definitions: the first from 種別 and the second from
    ''' ヘダー.
    ''' </summary>
    Public gint1LineFlag As Integer
    Public gint2LineFlag As Integer
    ''' <summary>
    ''' The highest column among field definitions whose flag is above zero, rebuilt on every
    ''' definition conversion.
    ''' </summary>
    Public gintMaxColumn As Integer
    Public gstrPrinterNm As String
    ''' <summary>
    ''' Set True when command element 1 is exactly 1, and nothing shown sets it back to False.
    ''' </summary>
    Public gblnAutoRun As Boolean
    Public gintPrintType As Integer
    Public gintERRType As Integer
#End Region

#Region "ファイル"
    Public Fs_READ As FileStream
    Public Fs_OK As FileStream
    Public Fs_NG As FileStream
    Public gblnRead_File_Lock As Boolean
    Public gblnOK_File_Lock As Boolean
    Public gblnNG_File_Lock As Boolean
    Public gstrReadFile As String
    Public gstrOKFile As String
    Public gstrNGFile As String
    Public gstrCSV_File_Name As String
#End Region

#Region "初期設定（system.xml）"
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer
    Public gintIni履歴実行 As Integer
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
#End Region

#Region "システム・パラメータ"
    Public gintLockDate As Integer
    Public gintLockFlg As Integer
    Public gblnEnableLockDate_SDate As Boolean
    Public gblnEnableLockDate_DDate As Boolean
    Public gintURDENGYO As Integer
    Public gintSyohnTenpoLock As Integer
    Public gintBSyohn_Zaiko As Integer
#End Region

#Region "件数・集計"
    Public gintRead_Max As Integer
    Public gintOK_Co As Integer
    Public gintOKNG_Co As Integer
    Public gintNG_Co As Integer
    Public gintWrite_Co As Integer
    Public gintTouroku_Co As Integer
    Public gintUrtzM_Co As Integer
    Public gintUrtzM_Max As Integer
    Public gintUrtzT_Co As Integer
    Public gintUrtzT_Max As Integer
    Public gintCrossMall_Max As Integer
    Public gintSEQ As Integer

    Public gdecKOSU As Decimal
    Public gdecURKEIS As Decimal
    Public gdecNEBK As Decimal
    Public gdecSTAX As Decimal
    Public gdecSTAX_ALL As Decimal
    Public gdecUTAX As Decimal
    Public gdecUTAX_ALL As Decimal
    Public gdecHTAX_ALL As Decimal

    Public gintBack_SDATE As Integer
    Public gintBack_TENPO As Integer
    Public gintBack_REGNO As Integer
    Public gintBack_KUBN As Integer
    Public gintBack_DENP As Integer
    Public glngBack_Kyaku As Long
    Public glngBack_Ccd As Long
    Public gintData_SDATE As Integer
    Public gintData_TENPO As Integer
    Public gintData_REGNO As Integer
    Public gintData_KUBN As Integer
    Public gintData_DENP As Integer
    Public glngData_Kyaku As Long
    Public glngData_Ccd As Long
#End Region

#Region "データテーブル"
    ''' <summary>
    ''' Tables are created empty. SubDataTable_set gives the ten tables from gdtbTenpo to gdtbMixMT
    ''' their key columns and rows. Adding the same column twice throws, so that setup can run only
    ''' once per table.
    ''' </summary>
    Public gdtbTenpo As New DataTable
    Public gdtbBumon As New DataTable
    Public gdtbMaker As New DataTable
    Public gdtbClass As New DataTable
    Public gdtbSiire As New DataTable
    Public gdtbHinban As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbSname As New DataTable
    Public gdtbRegMF As New DataTable
    Public gdtbMixMT As New DataTable
    Public gdtbTaxmf As New DataTable
    Public gdtbDenpErr As New DataTable
    Public gdtbGyoErr As New DataTable
    Public gdtbTenpoT As New DataTable
    Public gdtbZaikoS As New DataTable
    Public gdtbZaikoB As New DataTable
    Public gdtbCrossMall As New DataTable
#End Region

#Region "Fキー色"
    Public gcolBフリー As Color = Color.LightGray
    Public gcolFフリー As Color = Color.Black
    Public gcolB新規 As Color = Color.LightSkyBlue
    Public gcolF新規 As Color = Color.Black
    Public gcolB変更 As Color = Color.LightGreen
    Public gcolF変更 As Color = Color.Black
    Public gcolB削除 As Color = Color.LightSalmon
    Public gcolF削除 As Color = Color.Black
    Public gcolB印字 As Color = Color.LightYellow
    Public gcolF印字 As Color = Color.Black
#End Region

    Public Sub Main()
        ' Both calls must come before the first window is created, because
        ' SetCompatibleTextRenderingDefault throws once a window exists.
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' Blocks until the main form closes, which ends the program.
        Application.Run(New mFrmH0591MTA)
    End Sub

    ''' <summary>
    ''' 正常ファイル（定義202：フォルダ\名称_yyyyMMdd.csv）のうち、定義202のフラグの日数より古いものを削除する
    ''' </summary>
    Public Sub SubOK_File_Delete()
        ' All three settings come from slot 202, so subXml_to_項目Data must run first. Before that,
        ' the folder is Nothing and the days are 0, and the sub exits.
        Dim strFolder As String = gudt項目Data(202).strDummy
        Dim strName As String = gudt項目Data(202).strName
        Dim intDays As Integer = gudt項目Data(202).intFlag
        Dim dtmDate As Date

        ' Days of zero or less, an empty folder path or a missing folder end the sub without
        ' deleting anything.
        If intDays <= 0 OrElse String.IsNullOrEmpty(strFolder) OrElse Directory.Exists(strFolder) = False Then
            Exit Sub
        End If

        ' Only files named with the prefix and an underscore, then any text and .csv, are listed.
        ' Other files in the folder are untouched.
        For Each strFile As String In Directory.GetFiles(strFolder, strName & "_*.csv")
            ' The part after prefix_ must be exactly eight digits in yyyyMMdd form. For prefix OK,
            ' OK_backup.csv fails the parse and is skipped rather than deleted.
            Dim strDate As String = Path.GetFileNameWithoutExtension(strFile).Substring(strName.Length + 1)
            ' Nothing as the format provider means the current culture, and DateTimeStyles.None
            ' allows no extra spaces.
            If Date.TryParseExact(strDate, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dtmDate) Then
                ' Both sides fall at midnight and the comparison is strict. With 7 days, a file
                ' stamped exactly 7 days before today is kept, and one stamped 8 days before is
                ' deleted.
                If dtmDate < Today.AddDays(-intDays) Then
                    Try
                        File.Delete(strFile)
                        gobjCommDB.psbログ出力("正常ファイルを削除しました。" & strFile)
                    Catch ex As IOException
                        gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "正常ファイルを削除できませんでした。" & strFile, ex)
                    End Try
                End If
            End If
        Next
    End Sub

End Module
