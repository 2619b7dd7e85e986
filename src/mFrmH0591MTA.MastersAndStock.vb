' Validates codes and fills slip lines from master data, then totals and posts stock changes for
' the form's loaded slip lines (gudtURTZ). Most code checks use keyed DataTables held in
' ModH0591MTA_Main or on the form, so those tables need their primary keys set before Rows.Find is
' called. Line values come from the department or product master through the shared objects
' gobjBumon, gobjSyohn and gobjTaxMF, and only for fields whose gudt項目Data flag is 0. Stock
' posting needs this order: subZAIKO_Table_Set builds the schemas, then subTenpo_Tanaorosi_Get
' loads each store's last stocktake date. After that, subZAIKO_Table_Data_Set sums qualifying
' lines, and FncSyohn_在庫_Up_Go and FncBSyohn_在庫_Up_Go hand the totals to their updater objects.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb


Partial Public Class mFrmH0591MTA
    Inherits System.Windows.Forms.Form

#Region "宣言"

#End Region
    ''' <summary>
    ''' Gives gdtbTaxmf a single Integer key column "CD", so FncTaxmf_Check can look up a tax code
    ''' with one plain value. The fill is then delegated to gobjTaxMF for the configured company.
    ''' Adding a column whose name already exists raises an exception, so this must run only once
    ''' for each table instance.
    ''' </summary>
    Private Sub LoadDataTableTaxmf()

        'テーブルスキーマのコピー
        Dim workColumns(0) As DataColumn

        ' The key is declared before the fill call, so the rows that arrive are indexed by CD as
        ' soon as they land.
        workColumns(0) = gdtbTaxmf.Columns.Add("CD", GetType(Integer))

        '主キーの作成
        gdtbTaxmf.PrimaryKey = workColumns

        ' gobjTaxMF is shared across the form, so its company must be set again right before each
        ' call that depends on it.
        With gobjTaxMF
            .mintKAISYA = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbTaxmf)
        End With

    End Sub


    ''' <summary>
    ''' Builds the two error-tracking tables. gdtbDenpErr holds one row per distinct SDATE, TENPO,
    ''' REGNO, KUBN and DENP combination. gdtbGyoErr adds GYO, so it holds one row per line within
    ''' that key. Because the keys are primary keys, adding a second row with the same values raises
    ''' a ConstraintException.
    ''' </summary>
    Private Sub SubDataTable_Err_Chk()

        'テーブルスキーマのコピー
        Dim workColumns1(4) As DataColumn : '作業用配列
        Dim workColumns2(5) As DataColumn : '作業用配列

        ' The array order of these columns is the key order, so any Rows.Find on this table must
        ' pass its values in SDATE, TENPO, REGNO, KUBN, DENP order.
        workColumns1(0) = ModH0591MTA_Main.gdtbDenpErr.Columns.Add("SDATE", GetType(Integer))
        workColumns1(1) = ModH0591MTA_Main.gdtbDenpErr.Columns.Add("TENPO", GetType(Integer))
        workColumns1(2) = ModH0591MTA_Main.gdtbDenpErr.Columns.Add("REGNO", GetType(Integer))
        workColumns1(3) = ModH0591MTA_Main.gdtbDenpErr.Columns.Add("KUBN", GetType(Integer))
        workColumns1(4) = ModH0591MTA_Main.gdtbDenpErr.Columns.Add("DENP", GetType(Integer))
        '主キーの作成
        ModH0591MTA_Main.gdtbDenpErr.PrimaryKey = workColumns1

        ' This key is the gdtbDenpErr key with GYO appended as the sixth key value.
        workColumns2(0) = ModH0591MTA_Main.gdtbGyoErr.Columns.Add("SDATE", GetType(Integer))
        workColumns2(1) = ModH0591MTA_Main.gdtbGyoErr.Columns.Add("TENPO", GetType(Integer))
        workColumns2(2) = ModH0591MTA_Main.gdtbGyoErr.Columns.Add("REGNO", GetType(Integer))
        workColumns2(3) = ModH0591MTA_Main.gdtbGyoErr.Columns.Add("KUBN", GetType(Integer))
        workColumns2(4) = ModH0591MTA_Main.gdtbGyoErr.Columns.Add("DENP", GetType(Integer))
        workColumns2(5) = ModH0591MTA_Main.gdtbGyoErr.Columns.Add("GYO", GetType(Integer))
        '主キーの作成
        ModH0591MTA_Main.gdtbGyoErr.PrimaryKey = workColumns2

    End Sub

    ''' <summary>
    ''' 店舗コード存在チェック
    ''' </summary>
    ''' <param name="intCD">店舗CD</param>
    ''' <returns>True = OK  False = ERR</returns>
    ''' <remarks></remarks>
    ''' 
    Private Function FncTenpo_Check(ByVal intCD As Integer) As Boolean

        ' Starts as OK, so a code of 0 counts as not entered and passes without a lookup. A
        ' non-zero code passes only if gdtbTenpo has a row with that key. For example, 0 gives
        ' True, and 15 gives False when no store 15 row exists.
        FncTenpo_Check = True

        Dim FindKey(0) As Object : '検索キー値
        Dim workRow As DataRow

        If intCD <> 0 Then
            FindKey(0) = intCD
            ' Rows.Find needs gdtbTenpo to have a primary key, or it raises
            ' MissingPrimaryKeyException. The key must be set wherever the table is built.
            workRow = ModH0591MTA_Main.gdtbTenpo.Rows.Find(FindKey)
            If workRow Is Nothing Then
                '該当なしの場合エラー
                FncTenpo_Check = False
            End If
        End If

    End Function

    ''' <summary>
    ''' 部門コード存在チェック
    ''' </summary>
    ''' <param name="intCD">部門CD</param>
    ''' <returns>True = OK  False = ERR</returns>
    ''' <remarks></remarks>
    ''' 
    Private Function FncBumon_Check(ByVal intCD As Integer) As Boolean

        ' Same rule as the store check, applied to gdtbBumon: 0 passes, and any other value must
        ' be a key in that table.
        FncBumon_Check = True

        Dim FindKey(0) As Object : '検索キー値
        Dim workRow As DataRow

        If intCD <> 0 Then
            FindKey(0) = intCD
            workRow = ModH0591MTA_Main.gdtbBumon.Rows.Find(FindKey)
            If workRow Is Nothing Then
                '該当なしの場合エラー
                FncBumon_Check = False
            End If
        End If

    End Function

    ''' <summary>
    ''' メーカーコード存在チェック
    ''' </summary>
    ''' <param name="intCD">メーカーCD</param>
    ''' <returns>True = OK  False = ERR</returns>
    ''' <remarks></remarks>
    ''' 
    Private Function FncMaker_Check(ByVal intCD As Integer) As Boolean

        ' Maker codes follow the same zero-passes rule, looked up against gdtbMaker.
        FncMaker_Check = True

        Dim FindKey(0) As Object : '検索キー値
        Dim workRow As DataRow

        If intCD <> 0 Then
            FindKey(0) = intCD
            workRow = ModH0591MTA_Main.gdtbMaker.Rows.Find(FindKey)
            If workRow Is Nothing Then
                '該当なしの場合エラー
                FncMaker_Check = False
            End If
        End If

    End Function

    ''' <summary>
    ''' クラスコード存在チェック
    ''' </summary>
    ''' <returns>True = OK  False = ERR</returns>
    ''' <remarks></remarks>
    ''' 
    Private Function FncClass_Check(ByVal intCD As Integer) As Boolean

        ' Class codes follow the same zero-passes rule, looked up against gdtbClass.
        FncClass_Check = True

        Dim FindKey(0) As Object : '検索キー値
        Dim workRow As DataRow

        If intCD <> 0 Then
            FindKey(0) = intCD
            workRow = ModH0591MTA_Main.gdtbClass.Rows.Find(FindKey)
            If workRow Is Nothing Then
                '該当なしの場合エラー
                FncClass_Check = False
            End If
        End If

    End Function

    ''' <summary>
    ''' 仕入先コード存在チェック
    ''' </summary>
    ''' <param name="intCD">仕入先CD</param>
    ''' <returns>True = OK  False = ERR</returns>
    ''' <remarks></remarks>
    ''' 
    Private Function FncSiire_Check(ByVal intCD As Integer) As Boolean

        ' Supplier codes follow the same zero-passes rule, looked up against gdtbSiire.
        FncSiire_Check = True

        Dim FindKey(0) As Object : '検索キー値
        Dim workRow As DataRow

        If intCD <> 0 Then
            FindKey(0) = intCD
            workRow = ModH0591MTA_Main.gdtbSiire.Rows.Find(FindKey)
            If workRow Is Nothing Then
                '該当なしの場合エラー
                FncSiire_Check = False
            End If
        End If

    End Function

    ''' <summary>
    ''' 商品品番存在チェック
    ''' </summary>
    ''' <param name="intMaker">商品品番メーカーCD</param>    
    ''' <param name="strHinban">商品品番</param>    
    ''' <returns>True = OK  False = ERR</returns>
    ''' <remarks></remarks>
    ''' 
    Private Function FncHinban_Check(ByVal intMaker As Integer,
                                     ByVal strHinban As String) As Boolean

        ' Only a blank or all-space item code skips the lookup, and it does so for any maker. A
        ' maker of 0 with a non-blank code is still searched, unlike the single-code checks above.
        FncHinban_Check = True

        Dim FindKey(1) As Object : '検索キー値
        Dim workRow As DataRow

        '品番は比較に際し、先頭と最後の半角スペースをカットする。
        If Trim(strHinban) = "" Then
            '無条件にTrueを返す
        Else
            ' gdtbHinban must have a two-column key of maker then item code. The code is trimmed
            ' first, so " AB12 " is looked up as "AB12".
            FindKey(0) = intMaker
            FindKey(1) = Trim(strHinban)
            workRow = ModH0591MTA_Main.gdtbHinban.Rows.Find(FindKey)
            If workRow Is Nothing Then
                '該当なしの場合エラー
                FncHinban_Check = False
            End If
        End If

    End Function

    ''' <summary>
    ''' 担当者コード存在チェック
    ''' </summary>
    ''' <param name="lngCD">担当者CD</param>
    ''' <returns>True = OK  False = ERR</returns>
    ''' <remarks></remarks>
    ''' 
    Private Function FncTanto_Check(ByVal lngCD As Long) As Boolean

        ' The staff code is a Long here. It is compared with 0 and passed to Find as a Long
        ' against gdtbTanto's key.
        FncTanto_Check = True

        Dim FindKey(0) As Object : '検索キー値
        Dim workRow As DataRow

        If lngCD <> 0 Then
            FindKey(0) = lngCD
            workRow = ModH0591MTA_Main.gdtbTanto.Rows.Find(FindKey)
            If workRow Is Nothing Then
                '該当なしの場合エラー
                FncTanto_Check = False
            End If
        End If

    End Function

    ''' <summary>
    ''' 仕入先名コード存在チェック
    ''' </summary>
    ''' <param name="intMain">仕入先CD</param>
    ''' <param name="intSub">仕入先Sub</param>
    ''' <returns>True = OK  False = ERR</returns>
    ''' <remarks></remarks>
    ''' 
    Private Function FncSName_Check(ByVal intMain As Integer,
                                    ByVal intSub As Integer) As Boolean

        ' Only the sub code decides whether a lookup happens. If intSub is 0 the check passes
        ' whatever intMain holds. If intSub is non-zero, the pair is searched even when intMain is
        ' 0.
        FncSName_Check = True

        Dim FindKey(1) As Object : '検索キー値
        Dim workRow As DataRow

        ' Example: (main 5, sub 0) gives True without a lookup. (main 5, sub 2) gives True only if
        ' gdtbSname has the key pair 5, 2.
        If intSub <> 0 Then
            FindKey(0) = intMain
            FindKey(1) = intSub
            workRow = ModH0591MTA_Main.gdtbSname.Rows.Find(FindKey)
            If workRow Is Nothing Then
                '該当なしの場合エラー
                FncSName_Check = False
            End If
        End If

    End Function

    ''' <summary>
    ''' レジ設定マスタ存在チェック
    ''' </summary>
    ''' <param name="intTenpo">店舗CD</param>
    ''' <param name="intRegNo">レジNO</param>
    ''' <returns>True = OK  False = ERR</returns>
    ''' <remarks></remarks>
    ''' 
    Private Function FncRegMF_Check(ByVal intTenpo As Integer,
                                    ByVal intRegNo As Integer) As Boolean

        ' Unlike the code checks, this has no zero shortcut. Both values are always searched, so
        ' store 0 with register 0 passes only if that exact pair is a row in gdtbRegMF.
        FncRegMF_Check = True

        Dim FindKey(1) As Object : '検索キー値
        Dim workRow As DataRow

        ' The key values go in store then register order, which must match the column order of
        ' gdtbRegMF's primary key.
        FindKey(0) = intTenpo
        FindKey(1) = intRegNo
        workRow = ModH0591MTA_Main.gdtbRegMF.Rows.Find(FindKey)
        If workRow Is Nothing Then
            '該当なしの場合エラー
            FncRegMF_Check = False
        End If
    End Function
    ''' <summary>
    ''' 諸口店グルマスタ存在チェック
    ''' </summary>
    ''' <param name="intTenpo">店舗CD</param>
    ''' <param name="intCD">CD</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncMixMT_Check(ByVal intTenpo As Integer,
                                ByVal intCD As Integer) As Boolean

        ' This also has no zero shortcut: the store and code pair must exist in gdtbMixMT for the
        ' result to stay True.
        FncMixMT_Check = True

        Dim FindKey(1) As Object : '検索キー値
        Dim workRow As DataRow

        FindKey(0) = intTenpo
        FindKey(1) = intCD
        workRow = ModH0591MTA_Main.gdtbMixMT.Rows.Find(FindKey)

        If workRow Is Nothing Then
            '該当なしの場合エラー
            FncMixMT_Check = False
        End If

    End Function
    ''' <summary>
    ''' 税率マスタ存在チェック
    ''' </summary>
    ''' <param name="intCD">税率CD</param>
    ''' <returns>True = OK  False = ERR</returns>
    ''' <remarks></remarks>
    ''' 
    Private Function FncTaxmf_Check(ByVal intCD As Integer) As Boolean

        ' Tax code 0 counts as not entered and passes without touching gdtbTaxmf.
        If intCD = 0 Then
            Return True
        End If

        ' A single value is passed to Find rather than an array. This works only because
        ' LoadDataTableTaxmf gave gdtbTaxmf a one-column key.
        Dim workRow As DataRow = gdtbTaxmf.Rows.Find(intCD)
        If workRow Is Nothing Then
            '該当なしの場合エラー
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 得意先マスタ存在チェック
    ''' </summary>
    ''' <param name="lngKYAKU">得意先</param>
    ''' <returns>True = OK  False = ERR</returns>
    Private Function FncKMF_Check(ByVal lngKYAKU As Long) As Boolean
        'DB検索を行います。
        FncKMF_Check = True

        ' This check queries through gobjKMF rather than an in-memory table. The shared object's
        ' company and code are set just before the call, and the initial True is always replaced
        ' by the call's result.
        With gobjKMF
            .mintKaisya = gintIni会社
            .mlngCd = lngKYAKU
            FncKMF_Check = .fncKmf_Check
        End With

    End Function
    ''' <summary>
    ''' 得意先マスタ存在チェック
    ''' </summary>
    ''' <param name="lngCCD">顧客CD</param>
    ''' <returns></returns>
    Private Function FncCCD_Check(ByVal lngCCD As Long) As Boolean
        'DB検索を行います。
        FncCCD_Check = True

        ' Uses the same shared gobjKMF and the same company and code setup as FncKMF_Check, but
        ' returns the result of fncKmf_Check2 instead.
        With gobjKMF
            .mintKaisya = gintIni会社
            .mlngCd = lngCCD
            FncCCD_Check = .fncKmf_Check2
        End With

    End Function

    ''' <summary>
    ''' Looks up the department of line intline in the department master. The buffer is cleared
    ''' first, and the company and code are written into slot 0, which fnc部門_get reads. If the
    ''' department is not found, the line is left unchanged.
    ''' </summary>
    Private Sub subBUMON_Data_GET(ByVal intline As Integer)

        Dim intBUMON = gudtURTZ(intline).mintBUMON

        With gobjBumon

            Call .sub部門_Clear_All()

            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = intBUMON
            ' Inside this branch, a line whose tax class is 9 takes the department's URITAX. Lines
            ' without a JAN also have their tax fields refilled from the department, one flag at a
            ' time.
            If .fnc部門_get = True Then

                '03/23 ADD START
                If gudtURTZ(intline).mintTAXKUBN = 9 Then
                    ' This replacement happens whether or not the line has a JAN, and before the
                    ' JAN-less block below, which may overwrite the same field again.
                    gudtURTZ(intline).mintTAXKUBN = .mudtBUMON(0).mintURITAX
                End If
                '03/23 ADD E N D

                'UPD START H30 MTA-004
                If gudtURTZ(intline).mlngJAN = 0 Then
                    ' gudt項目Data flags 22 and 60 to 63 guard the tax class, tax no, tax rate, tax
                    ' no D and tax rate D in that order. A flag of 0 means the department's value
                    ' is taken.
                    If gudt項目Data(22).intFlag = 0 Then
                        gudtURTZ(intline).mintTAXKUBN = .mudtBUMON(0).mintURITAX
                    End If
                    If gudt項目Data(60).intFlag = 0 Then
                        '****    2019/10/03  Upd Start  *******
                        gudtURTZ(intline).mintTAXNO = .mudtBUMON(0).EffectiveTaxNo1
                        '****    2019/10/03  Upd Start  *******
                    End If
                    ' The rate lookup uses the line's mintTAXNO at this point. If flag 60 was 0,
                    ' that is the department's tax no just copied in; otherwise it is the line's
                    ' own value. If GetTaxInfo finds nothing, the old rate stays.
                    If gudt項目Data(61).intFlag = 0 Then
                        Dim taxInfo As clsTAXMF.TaxInfo = gobjTaxMF.GetTaxInfo(gudtURTZ(intline).mintTAXNO, gudtURTZ(intline).mintSDATE)
                        If taxInfo IsNot Nothing Then
                            gudtURTZ(intline).mdecTAXRATE = taxInfo.RITU
                        End If
                    End If
                    If gudt項目Data(62).intFlag = 0 Then
                        gudtURTZ(intline).mintTAXNO_D = .mudtBUMON(0).EffectiveTaxNoD
                    End If
                    ' Same as the rate step above, but keyed by mintTAXNO_D, which flag 62 may
                    ' have just refreshed, and by the line's SDATE.
                    If gudt項目Data(63).intFlag = 0 Then
                        Dim taxInfo As clsTAXMF.TaxInfo = gobjTaxMF.GetTaxInfo(gudtURTZ(intline).mintTAXNO_D, gudtURTZ(intline).mintSDATE)
                        If taxInfo IsNot Nothing Then
                            gudtURTZ(intline).mdecTAXRATE_D = taxInfo.RITU
                        End If
                    End If
                End If
                'UPD END H30 MTA-004

            End If


        End With

    End Sub

    ''' <summary>
    ''' Looks up the product for the line's store and JAN. If no store-specific row exists, it tries
    ''' again with store 0. If both lookups fail, the line is left unchanged.
    ''' </summary>
    Private Sub subSyohn_Data_GET(ByVal intLine As Integer)

        Dim intTENPO As Integer = gudtURTZ(intLine).mintTENPO
        Dim lngJAN As Long = gudtURTZ(intLine).mlngJAN

        With gobjSyohn

            Call .sub商品_Clear_All()

            .mudtSYOHN(0).mintKAISYA = gintIni会社
            .mudtSYOHN(0).mintTENPO = intTENPO
            .mudtSYOHN(0).mlngCD = lngJAN
            ' The same gobjSyohn buffer is reused for the retry. Only the store in slot 0 is
            ' changed to 0, and company and JAN stay as set.
            If .fnc商品_get = False Then
                '商品マスタが取得出来な場合、共通商品マスタを取得する
                .mudtSYOHN(0).mintTENPO = 0
                ' Both successful paths call subSyohn_Data_Set, which reads
                ' gobjSyohn.mudtSYOHN(0). It must therefore run only right after a successful
                ' fnc商品_get has filled that slot.
                If .fnc商品_get = False Then
                    Exit Sub
                Else
                    subSyohn_Data_Set(intLine)
                End If
            Else
                subSyohn_Data_Set(intLine)
            End If

        End With

    End Sub

    ''' <summary>
    ''' Copies product master values from gobjSyohn slot 0 into line intline, field by field. A
    ''' field is copied only where its gudt項目Data flag is 0. Indexes 13 to 16, 20 and 53 to 58 cover
    ''' staff, supplier, maker, department, ITAK and the item code, colour and size fields. Indexes
    ''' 22 and 60 to 63 cover tax.
    ''' </summary>
    Private Sub subSyohn_Data_Set(ByVal intline As Integer)

        Dim taxInfo As clsTAXMF.TaxInfo

        With gudtURTZ(intline)

            '担当者
            If gudt項目Data(13).intFlag = 0 Then
                ' A non-zero flag keeps the value already on the line, so the master never
                ' overwrites a field that is flagged.
                .mlngTANTO = gobjSyohn.mudtSYOHN(0).mlngTANTO
            End If

            If gudt項目Data(14).intFlag = 0 Then
                .mintSIIRE = gobjSyohn.mudtSYOHN(0).mintSIIRE
            End If

            If gudt項目Data(15).intFlag = 0 Then
                .mintMAKER = gobjSyohn.mudtSYOHN(0).mintMAKER
            End If

            If gudt項目Data(16).intFlag = 0 Then
                .mintBUMON = gobjSyohn.mudtSYOHN(0).mintBUMON
            End If

            If gudt項目Data(20).intFlag = 0 Then
                .mintITAK = gobjSyohn.mudtSYOHN(0).mintITAK
            End If

            If gudt項目Data(53).intFlag = 0 Then
                .mstrHINBAN = gobjSyohn.mudtSYOHN(0).mstrHINBAN
            End If

            If gudt項目Data(54).intFlag = 0 Then
                .mintCOLONO = gobjSyohn.mudtSYOHN(0).mintCOLONO
            End If

            If gudt項目Data(55).intFlag = 0 Then
                .mintSIZENO = gobjSyohn.mudtSYOHN(0).mintSIZENO
            End If

            If gudt項目Data(56).intFlag = 0 Then
                .mintKISETU = gobjSyohn.mudtSYOHN(0).mintKISETU
            End If

            If gudt項目Data(57).intFlag = 0 Then
                .mstrCOLOR = gobjSyohn.mudtSYOHN(0).mstrCOLOR
            End If

            If gudt項目Data(58).intFlag = 0 Then
                .mstrSSIZE = gobjSyohn.mudtSYOHN(0).mstrSSIZE
            End If

            ' The tax class comes from the product's EffectiveUriTax, not from the department. A 9
            ' set here is not replaced, because the 9-to-department rule lives only in
            ' subBUMON_Data_GET.
            If gudt項目Data(22).intFlag = 0 Then
                .mintTAXKUBN = gobjSyohn.mudtSYOHN(0).EffectiveUriTax
            End If

            If gudt項目Data(60).intFlag = 0 Then
                '****    2019/10/03  Upd Start  *******
                .mintTAXNO = gobjSyohn.mudtSYOHN(0).EffectiveTaxNo1
                '****    2019/10/03  Upd Start  *******
            End If

            ' This must stay after the tax-no step. The rate is looked up with the tax no just
            ' set, or with the line's own tax no when flag 60 is non-zero, at the line's SDATE.
            If gudt項目Data(61).intFlag = 0 Then
                taxInfo = gobjTaxMF.GetTaxInfo(.mintTAXNO, .mintSDATE)
                If (taxInfo IsNot Nothing) Then
                    .mdecTAXRATE = taxInfo.RITU
                End If
            End If

            If gudt項目Data(62).intFlag = 0 Then
                '****    2019/10/03  Upd Start  *******
                .mintTAXNO_D = gobjSyohn.mudtSYOHN(0).EffectiveTaxNoD
                '****    2019/10/03  Upd Start  *******
            End If

            If gudt項目Data(63).intFlag = 0 Then
                taxInfo = gobjTaxMF.GetTaxInfo(.mintTAXNO_D, .mintSDATE)
                If (taxInfo IsNot Nothing) Then
                    .mdecTAXRATE_D = taxInfo.RITU
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' A date of 0 counts as not entered and passes. Any other value is treated as a yyyymmdd
    ''' integer.
    ''' </summary>
    Private Function FncDate_Check(ByVal intdate As Integer) As Boolean

        FncDate_Check = True

        If intdate = 0 Then
            '入力無
            Exit Function
        End If

        ' The integer is laid out as digits with slashes and handed to IsDate. A value whose month
        ' part is 13, or whose day is past the end of its month, fails.
        If IsDate(Format(intdate, "0000/00/00")) = False Then
            FncDate_Check = False
        End If

    End Function

    ''' <summary>
    ''' Returns the tax-converted amount for decSou, using the tax no of department intBUMON. The
    ''' department also supplies SIRTAX when inttaxkubn is 9. blnTAX picks the direction passed to
    ''' FncTaxSyori, and mintHasu is passed through as the rounding type.
    ''' </summary>
    Private Function FncTAX_Comp(ByVal decSou As Decimal,
                                 ByVal blnTAX As Boolean,
                                 ByVal intBUMON As Integer,
                                 ByVal inttaxkubn As Integer,
                                 ByVal intDATE As Integer) As Decimal

        FncTAX_Comp = 0

        ' The digit setting is written to the shared gobj共通TAX before any conversion call, so
        ' FncTaxSyori's subTAXIN and subTAXOut run with it.
        gobj共通TAX.mintInKeta = 2 : '指定小数点

        Dim intTAXNO As Integer

        With gobjBumon
            Call .sub部門_Clear_All()

            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = intBUMON
            ' Both the tax no and the class-9 substitution depend on this lookup. Note the class
            ' comes from SIRTAX here, while subBUMON_Data_GET uses URITAX.
            If .fnc部門_get = True Then
                intTAXNO = .mudtBUMON(0).mintTAXNO
                If inttaxkubn = 9 Then inttaxkubn = .mudtBUMON(0).mintSIRTAX
            Else
                ' If the department is missing, the code falls back to tax no 1 and class 0, so
                ' the amount is still converted instead of returned as is.
                intTAXNO = 1
                inttaxkubn = 0
            End If

        End With

        Dim decData As Decimal
        If blnTAX = True Then
            decData = FncTaxSyori(intDATE, intTAXNO, inttaxkubn, mintHasu, True, decSou)
        Else
            decData = FncTaxSyori(intDATE, intTAXNO, inttaxkubn, mintHasu, False, decSou)
        End If

        FncTAX_Comp = decData

    End Function

    ''' <summary>
    ''' Returns decSouData unchanged when intTaxKubn is 2, or when tax master intTaxNo cannot be
    ''' found. Otherwise it converts the amount through gobj共通TAX in the direction given by blnIN.
    ''' </summary>
    Private Function FncTaxSyori(ByVal intDate As Integer, ByVal intTaxNo As Integer,
                                 ByVal intTaxKubn As Integer, ByVal intHasu As Integer,
                                 ByVal blnIN As Boolean, ByVal decSouData As Decimal) As Decimal
        Dim decData As Decimal
        decData = decSouData

        ' Example: class 2 with 1000 returns 1000. Any other class goes on to the tax master
        ' lookup.
        If intTaxKubn <> 2 Then
            '処理を行う
            Dim decTAXR As Decimal
            With gobjTaxMF
                .mintKAISYA = gintIni会社
                .mintCD = intTaxNo

                ' The shared gobjTaxMF's company and code are set immediately before this check.
                ' The rate fields read below come from that lookup.
                If .fncTAXMF_Check = True Then

                    ' RITU1 applies when ZDATE is 0, meaning no switch date, or when the switch
                    ' date is later than intDate. RITU2 applies from the switch date onward. The
                    ' comparison works only because both values are yyyymmdd integers.
                    If .mintZDATE = 0 Or .mintZDATE > intDate Then
                        decTAXR = .mdecRITU1
                    Else
                        decTAXR = .mdecRITU2
                    End If

                    ' When blnIN is True, the amount goes into mdecTAXOutData, subTAXIN runs, and
                    ' the result is read from mdecTAXInData. When it is False, the reverse fields
                    ' and subTAXOut are used.
                    If blnIN = True Then
                        With gobj共通TAX
                            .mdecTAXOutData = decSouData
                            .mintInType = intHasu
                            .mintTAX = decTAXR
                            .subTAXIN()
                        End With
                        decData = gobj共通TAX.mdecTAXInData
                    Else
                        With gobj共通TAX
                            .mdecTAXInData = decSouData
                            .mintInType = intHasu
                            .mintTAX = decTAXR
                            .subTAXOut()
                        End With
                        decData = gobj共通TAX.mdecTAXOutData
                    End If

                End If

            End With

        End If

        FncTaxSyori = decData

    End Function

    ''' <summary>
    ''' 在庫テーブル関係初期設定処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subZAIKO_Table_Set()

        ' Sets up the stocktake-date table and the stock total tables. Clear removes rows only, so
        ' adding the same columns a second time would raise a duplicate-name exception.
        Dim workColumns(0) As DataColumn : 'データテーブル
        Dim workColumns_s(1) As DataColumn

        '棚卸テーブル基本定義
        gdtbTenpoT.Clear()
        gdtbZaikoS.Clear()
        gdtbZaikoB.Clear()

        ' gdtbTenpoT is keyed by store, with TDATE defaulting to 0. subTenpo_Tanaorosi_Get loads
        ' into it, and FncDta_date_Check looks stores up in it.
        workColumns(0) = gdtbTenpoT.Columns.Add("TENPO", GetType(Integer)) : 'キー項目
        gdtbTenpoT.Columns("TENPO").DefaultValue = 0
        'キーの設定
        gdtbTenpoT.PrimaryKey = workColumns
        gdtbTenpoT.Columns.Add("TDATE", GetType(Integer)).DefaultValue = 0


        workColumns_s(0) = gdtbZaikoS.Columns.Add("TENPO", GetType(Integer))
        gdtbZaikoS.Columns("TENPO").DefaultValue = 0
        workColumns_s(1) = gdtbZaikoS.Columns.Add("JAN", GetType(Long))
        gdtbZaikoS.Columns("JAN").DefaultValue = 0
        ' The key is the store and JAN pair, so subZAIKO_Table_Data_Set keeps one running total
        ' row per pair.
        gdtbZaikoS.PrimaryKey = workColumns_s

        'TENPO,JAN個数、売上(粗利、消費税無し）
        gdtbZaikoS.Columns.Add("ZKOSU", GetType(Decimal)).DefaultValue = 0
        gdtbZaikoS.Columns.Add("ZDKEI", GetType(Decimal)).DefaultValue = 0
        gdtbZaikoS.Columns.Add("ZUKEI", GetType(Decimal)).DefaultValue = 0

        ' Clone copies the columns, defaults and primary key but no rows, and this assignment
        ' replaces the gdtbZaikoB reference. Both tables therefore share the same schema.
        gdtbZaikoB = gdtbZaikoS.Clone

    End Sub

    ''' <summary>
    ''' 棚卸情報(ALL)取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subTenpo_Tanaorosi_Get()

        ' Builds one row per store (A.CD), holding its latest TAN_DATE that is on or before
        ' today's yyyymmdd date, for the configured company. The aliases TENPO and TDATE match
        ' gdtbTenpoT's columns.
        Dim strSQL As String = ""
        strSQL = " SELECT "
        strSQL += "  Coalesce(A.CD           , 0) AS TENPO"
        strSQL += " ,Coalesce(MAX(A.TAN_DATE), 0) AS TDATE "
        strSQL += " FROM TANRI A "
        strSQL += " WHERE "
        strSQL += "       A.KAISYA     = " & gintIni会社
        ' Today's date is sent as an 8-digit integer, so the query's comparison relies on TAN_DATE
        ' holding yyyymmdd integers.
        strSQL += "   AND A.TAN_DATE  <= " & CInt(Format(Now, "yyyyMMdd"))
        strSQL += " GROUP BY A.CD "

        Try

            With mcmdMate
                .CommandText = strSQL
                .Connection = mcnnMate
            End With

            drdMate = mcmdMate.ExecuteReader
            gdtbTenpoT.Clear()


            ' OverwriteChanges replaces any row whose TENPO key already exists with the loaded
            ' values. The key from subZAIKO_Table_Set keeps one row per store.
            gdtbTenpoT.Load(drdMate, LoadOption.OverwriteChanges)

        Catch ex As Exception

            Call gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)

        End Try

        ' The reader is closed after the Try, whether or not the load succeeded.
        If drdMate.IsClosed = False Then
            drdMate.Close()
        End If

    End Sub

    ''' <summary>
    ''' 棚卸日付チェック
    ''' </summary>
    ''' <param name="intTenpo">店舗CD</param>
    ''' <param name="intDate">伝票日付</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncDta_date_Check(ByVal intTenpo As Integer,
                                       ByVal intDate As Integer) As Boolean
        ' A slip counts toward stock only if its date is not after today, its store has a row in
        ' gdtbTenpoT, and its date is later than that store's last stocktake. A store with no row
        ' therefore has every slip excluded.
        FncDta_date_Check = True

        Dim sysDate As Integer = CInt(Format(Now, "yyyyMMdd"))

        Dim FindKey(0) As Object : '検索キー値
        Dim workRow As DataRow

        ' Today is read again on each call as a yyyymmdd integer, so a slip dated tomorrow returns
        ' False.
        If sysDate < intDate Then
            '未来日付の伝票データは在庫計上しない
            FncDta_date_Check = False
        Else
            FindKey(0) = intTenpo
            workRow = gdtbTenpoT.Rows.Find(FindKey)
            If workRow Is Nothing Then
                '該当なしの場合エラー
                FncDta_date_Check = False
            Else
                ' A slip dated the same day as the store's last stocktake is excluded, and a slip
                ' dated the next day is counted.
                If intDate <= CInt(workRow("TDATE")) Then
                    '伝票日付と同じか、小さい場合は、在庫計上しない
                    FncDta_date_Check = False
                End If

            End If
        End If

    End Function

    Private Sub subZAIKO_Table_Data_Set()

        Dim intLine As Integer : '行No
        Dim intMax As Integer  : 'データ MAX行 
        Dim intPlus As Integer : '符号        1=プラス、-1=マイナス
        Dim intTENPO As Integer : '店舗CD
        Dim workRowS As DataRow : '在庫墓地用
        Dim workRowB As DataRow : '在庫墓地用
        Dim keyValueS(1) As Object : '在庫墓地用主キー
        Dim keyValueB(1) As Object : '在庫墓地用主キー

        ' The row count is read from the label text, so the label must show the number of lines
        ' loaded into gudtURTZ.
        intMax = CInt(lblRead_Co.Text)

        'テーブルクリア
        gdtbZaikoS.Clear()
        gdtbZaikoB.Clear()


        ' subTenpo_Tanaorosi_Get must have run before this loop, because the date check finds no
        ' stocktake row otherwise and every line would be skipped.
        For intLine = 1 To intMax

            With gudtURTZ(intLine)

                'エラー、JANなし、棚卸し日付以前、未来の伝票は在庫更新を行わない
                If .mintERR < 9 AndAlso
                    .mlngJAN <> 0 AndAlso
                    FncDta_date_Check(.mintTENPO, .mintSDATE) = True Then
                    '在庫データの作成
                    '在庫個数計上ルール
                    'IF  区分＝２ and 個数　>  0
                    '      　個数　×　 １
                    'ELSE
                    '      　個数　×　 -１
                    'END  IF
                    If .mintKUBN = 2 And .mdecKOSU > 0 Then
                        ' Example: class 2 with quantity 3 gives +3, and class 2 with quantity -3
                        ' also gives +3, since -1 × -3 = 3. Class 1 with quantity 3 gives -3, and
                        ' with quantity -2 gives +2.
                        intPlus = 1
                    Else
                        intPlus = -1
                    End If

                    '試験営業所対応
                    If gintSyohnTenpoLock = 1 Then
                        ' When gintSyohnTenpoLock is 1, every store is totalled under store 0 in
                        ' gdtbZaikoS, so lines from different stores with the same JAN merge into
                        ' one row.
                        intTENPO = 0
                    Else
                        intTENPO = .mintTENPO
                    End If


                    keyValueS(0) = intTENPO
                    keyValueS(1) = .mlngJAN

                    workRowS = gdtbZaikoS.Rows.Find(keyValueS)
                    If workRowS Is Nothing Then
                        '新規設定(SUP)
                        workRowS = gdtbZaikoS.NewRow
                        workRowS("TENPO") = intTENPO
                        workRowS("JAN") = .mlngJAN
                        workRowS("ZKOSU") = .mdecKOSU * intPlus
                        workRowS("ZDKEI") = .mdecDKEI * intPlus
                        workRowS("ZUKEI") = .mdecUKEI * intPlus

                        gdtbZaikoS.Rows.Add(workRowS)
                    Else
                        workRowS("ZKOSU") = CDec(workRowS("ZKOSU")) + (.mdecKOSU * intPlus)
                        workRowS("ZDKEI") = CDec(workRowS("ZDKEI")) + (.mdecDKEI * intPlus)
                        workRowS("ZUKEI") = CDec(workRowS("ZUKEI")) + (.mdecUKEI * intPlus)

                    End If

                    '全保存モードの場合
                    If gintBSyohn_Zaiko = 1 Then


                        ' gdtbZaikoB always uses the line's real store, even when gdtbZaikoS has
                        ' merged stores under store 0.
                        keyValueB(0) = .mintTENPO
                        keyValueB(1) = .mlngJAN

                        workRowB = gdtbZaikoB.Rows.Find(keyValueB)
                        If workRowB Is Nothing Then
                            '新規設定(SUP)
                            workRowB = gdtbZaikoB.NewRow
                            workRowB("TENPO") = .mintTENPO
                            workRowB("JAN") = .mlngJAN
                            workRowB("ZKOSU") = .mdecKOSU * intPlus
                            workRowB("ZDKEI") = .mdecDKEI * intPlus
                            workRowB("ZUKEI") = .mdecUKEI * intPlus

                            gdtbZaikoB.Rows.Add(workRowB)
                        Else
                            workRowB("ZKOSU") = CDec(workRowB("ZKOSU")) + (.mdecKOSU * intPlus)
                            workRowB("ZDKEI") = CDec(workRowB("ZDKEI")) + (.mdecDKEI * intPlus)
                            workRowB("ZUKEI") = CDec(workRowB("ZUKEI")) + (.mdecUKEI * intPlus)

                        End If

                    End If


                End If

            End With

        Next


    End Sub

    ''' <summary>
    ''' 在庫データのアップデート
    ''' </summary>
    ''' <returns>True=OK False=異常終了</returns>
    ''' <remarks></remarks>
    Private Function FncSyohn_在庫_Up_Go() As Boolean
        ' Does nothing and returns True when gdtbZaikoS has no rows. Otherwise it resizes
        ' gobjSyohn配列 to the row count, copies every row into index 0 to count-1 of its parallel
        ' arrays, and returns the updater's result.
        FncSyohn_在庫_Up_Go = True

        Dim intLine As Integer
        Dim workRow As DataRow
        Dim intMAX As Integer = gdtbZaikoS.Rows.Count

        ' The arrays are resized before any index is written, so each row index i lands at array
        ' index i.
        If intMAX <> 0 Then
            With gobjSyohn配列
                Call .SubSyohn配列_ReDim(intMAX)

                For intLine = 0 To intMAX - 1
                    workRow = gdtbZaikoS.Rows(intLine)

                    .mintKAISYA(intLine) = gintIni会社
                    .mintTENPO(intLine) = workRow("TENPO")
                    .mlngCD(intLine) = workRow("JAN")
                    .mdecZKOSU(intLine) = workRow("ZKOSU")
                    .mdecZDKEI(intLine) = workRow("ZDKEI")
                    .mdecZUKEI(intLine) = workRow("ZUKEI")
                    ' Now is read separately for each field and each row, so every row gets
                    ' today's date, the current date and the current time at the moment it is
                    ' copied.
                    .mintHENDATE(intLine) = CInt(Format(Now, "yyyyMMdd"))
                    .mintKOSDATE(intLine) = CInt(Format(Now, "yyyyMMdd"))
                    .mintKOSTIME(intLine) = CInt(Format(Now, "HHmmss"))
                    .mintTNMTNO(intLine) = gintIni端末
                    .mstrPGMID(intLine) = gstrPGMID


                Next intLine

                .gintMax = intMAX

                ' gintMax is set before the update so the updater sees how many entries are
                ' filled.
                FncSyohn_在庫_Up_Go = .FncSyohn_在庫_UpDate配列()
            End With
        End If


    End Function

    ''' <summary>
    ''' 在庫データのアップデート
    ''' </summary>
    ''' <returns>True=OK False=異常終了</returns>
    ''' <remarks></remarks>
    Private Function FncBSyohn_在庫_Up_Go() As Boolean
        ' Does the same for gdtbZaikoB with gobjBSyohn's H-prefixed arrays. It returns True when
        ' there are no rows, and the updater's result otherwise.
        FncBSyohn_在庫_Up_Go = True

        Dim intLine As Integer
        Dim workRow As DataRow
        Dim intMAX As Integer = gdtbZaikoB.Rows.Count

        If intMAX <> 0 Then
            With gobjBSyohn
                Call .SubBSyohn配列_ReDim(intMAX)

                For intLine = 0 To intMAX - 1
                    workRow = gdtbZaikoB.Rows(intLine)

                    .mintHKAISYA(intLine) = gintIni会社
                    .mintHTENPO(intLine) = workRow("TENPO")
                    .mlngHCD(intLine) = workRow("JAN")
                    .mdecHZKOSU(intLine) = workRow("ZKOSU")
                    .mdecHZDKEI(intLine) = workRow("ZDKEI")
                    .mdecHZUKEI(intLine) = workRow("ZUKEI")
                    .mintHHENDATE(intLine) = CInt(Format(Now, "yyyyMMdd"))
                    .mintHKOSDATE(intLine) = CInt(Format(Now, "yyyyMMdd"))
                    .mintHKOSTIME(intLine) = CInt(Format(Now, "HHmmss"))
                    .mintHTNMTNO(intLine) = gintIni端末
                    .mstrHPGMID(intLine) = gstrPGMID

                Next intLine

                .gintMax = intMAX

                ' gdtbZaikoB is filled only when gintBSyohn_Zaiko is 1, so in other modes this
                ' normally has no rows and returns True.
                FncBSyohn_在庫_Up_Go = .FncBSyohn_在庫_UpDate配列()
            End With
        End If


    End Function
#Region "テキストボックスが取得したフォーカス"

    ''' <summary>
    ''' テキストボックスが取得したフォーカス
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub subTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        '全て選択
        DirectCast(sender, TextBox).SelectAll()
    End Sub


#End Region

End Class
