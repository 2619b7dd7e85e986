' Moves one CSV field into the import record gudtURTZ(intLine), choosing the target field by the
' item number intXml and storing the trimmed text. When the item's check flag in gudt項目Data is 1,
' it also validates the value through lookup helpers such as FncDate_Check, FncTenpo_Check,
' FncSName_Check and the gobjKMF, gobjJan and gobjSyohn objects. A failed check sets the record's
' mintERR to 9 or to gintERRType and appends "," plus the item title and a tag to mstrErr, so
' errors from several fields pile up on one record. Several checks read fields stored by earlier
' calls for the same line, so the store, quantity, unit prices, discount category and import
' category must be fed in before the items that depend on them.
Partial Public Class mFrmH0591MTA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' intLine picks the record in gudtURTZ, intXml is the item number that picks the field, and
    ''' strData is the raw field text. Trimmed text is assigned straight to each record field, so
    ''' numeric fields rely on Visual Basic's implicit string conversion.
    ''' </summary>
    Private Function FncCSV_Data_Set(ByVal intLine As Integer, ByVal intXml As Integer, ByVal strData As String) As Boolean
        ' The result is set to True here and never changed, so callers learn about bad data only
        ' through the record's mintERR and mstrErr.
        FncCSV_Data_Set = True

        Dim intCheck As Integer
        Dim strTitle As String = ""
        ' intCheck stays 0 and strTitle stays empty for items that get no setup below, so no check
        ' flag can turn on lookups for them.
        intCheck = 0

        ' Only items 121 and 122 and items below 90 read a title and check flag. For example,
        ' intXml 101 keeps intCheck 0 and an empty title.
        If intXml = 121 Or intXml = 122 Then
            '121と122はないか、項目が空白だった場合
            strTitle = Trim(gudt項目Data(intXml).strName)
            intCheck = gudt項目Data(intXml).intCheck
        ElseIf intXml < 90 Then
            strTitle = Trim(gudt項目Data(intXml).strName)
            intCheck = gudt項目Data(intXml).intCheck
        End If

        ' Every case below writes into this one record, so values stored by earlier calls for the
        ' same line stay visible to later items.
        With gudtURTZ(intLine)
            Select Case intXml

                Case 2
                    .mintSDATE = Trim(strData)      '伝票日付
                    '伝票日付チェック
                    If intCheck = 1 Then
                        ' A date check that fails uses the fixed level 9, not the configurable
                        ' gintERRType used by most other items.
                        If FncDate_Check(.mintSDATE) = False Then
                            .mintERR = 9
                            .mstrErr = .mstrErr & "," & strTitle & "(DATE)"
                        End If
                    End If
                    'データの欠落があった場合　移動.mintDDATE=元データ.mintDATE
                    If .mintERR = 0 Then
                        ' When item 9 is not flagged in gudt項目Data, the second date (mintDDATE)
                        ' takes the slip date. A later item 9 call would overwrite it.
                        If gudt項目Data(9).intFlag = 0 Then  '実行日付
                            .mintDDATE = .mintSDATE
                        End If
                    End If

                Case 3
                    .mintTENPO = Trim(strData)     '店舗
                    '店舗チェック
                    If intCheck = 1 Then
                        ' Store failures also use the fixed level 9. The code in brackets goes
                        ' into mstrErr so the message shows which store failed.
                        If FncTenpo_Check(.mintTENPO) = False Then
                            '店舗エラーの場合、エラーフラグを立てエラー内容を蓄積する
                            .mintERR = 9
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintTENPO & ")"
                        End If
                    End If
                Case 4
                    .mintREGNO = Trim(strData)  'レジ
                    'レジチェック
                    If intCheck = 1 Then
                        ' The register is validated against the store already in mintTENPO, so
                        ' item 3 must come before item 4 or the check sees a stale or zero store.
                        If FncRegMF_Check(.mintTENPO, .mintREGNO) = False Then
                            'レジエラーの場合エラーフラグを立て内容を蓄積
                            .mintERR = 9
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintREGNO & ")"
                        End If
                    End If

                Case 5
                    .mintKUBN = Trim(strData)  '取込区分
                    ' Checked whatever the check flag says. Only 1 and 2 pass, and any other value
                    ' gives level 9 with the "(C)" tag.
                    If .mintKUBN <> 1 And .mintKUBN <> 2 Then
                        .mintERR = 9
                        .mstrErr = .mstrErr & "," & strTitle & "(C)"
                    End If

                Case 7
                    .mlngKYAKU = Trim(strData)  '顧客コード
                    If intCheck = 1 Then
                        If FncKMF_Check(.mlngKYAKU) = False Then
                            ' Customer and later lookups report at gintERRType, so the severity of
                            ' these failures follows that global setting.
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mlngKYAKU & ")"
                        End If
                    End If
                Case 8
                    .mlngCCD = Trim(strData)    '顧客CCD
                    If intCheck = 1 Then
                        If FncCCD_Check(.mlngCCD) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mlngCCD & ")"
                        End If
                    End If
                    ' This runs only when the record has no error so far, which includes a failed
                    ' CCD check just above.
                    If .mintERR = 0 Then
                        ' When item 7 is not flagged, the customer code is derived from the CCD
                        ' instead of being read from the file.
                        If gudt項目Data(7).intFlag = 0 Then
                            ' Inside this nested With the dot means gobjKMF, so the record has to
                            ' be written through gudtURTZ(intLine) in full.
                            With gobjKMF
                                .mintKaisya = gintIni会社
                                ' The lookup is scoped to company gintIni会社. On success the first
                                ' result, mudtKMF(0).mlngCD, becomes the customer code, and on
                                ' failure mlngKYAKU keeps whatever it held.
                                If .fncGetByCCD(gudtURTZ(intLine).mlngCCD) = True Then
                                    gudtURTZ(intLine).mlngKYAKU = .mudtKMF(0).mlngCD
                                End If
                            End With
                        End If
                    End If

                Case 9
                    ' Storing this item replaces any date copied in from item 2.
                    .mintDDATE = Trim(strData)     '伝票日付
                    If intCheck = 1 Then
                        If FncDate_Check(.mintDDATE) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(DATE)"
                        End If
                    End If

                Case 10
                    .mintDENP = Trim(strData)   '伝票NO.

                Case 11
                    .mintGYO = Trim(strData)    '行

                Case 13
                    .mlngTANTO = Trim(strData)  '担当者
                    If intCheck = 1 Then
                        If FncTanto_Check(.mlngTANTO) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mlngTANTO & ")"
                        End If
                    End If
                Case 14
                    .mintSIIRE = Trim(strData)  '仕入先
                    If intCheck = 1 Then
                        If FncSiire_Check(.mintSIIRE) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintSIIRE & ")"
                        End If
                    End If
                Case 15
                    .mintMAKER = Trim(strData)  'メーカー
                    If intCheck = 1 Then
                        If FncMaker_Check(.mintMAKER) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintMAKER & ")"
                        End If
                    End If
                Case 16
                    .mintBUMON = Trim(strData)  '部門
                    If intCheck = 1 Then
                        If FncBumon_Check(.mintBUMON) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintBUMON & ")"
                        End If
                    End If
                Case 18
                    .mlngJAN = Trim(strData)  'JANコード
                    ' A zero JAN skips both checks, so a blank or zero code never flags an error
                    ' here.
                    If .mlngJAN > 0 Then
                        'ジャン担当へ
                        gobjJan.mlngInJAN = .mlngJAN
                        ' The JAN is checked by gobjJan first. The product lookup runs only after
                        ' that check passes, so one bad code adds only one message.
                        If gobjJan.fncＪＡＮ_Chk() = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mlngJAN & ")"
                        Else
                            If intCheck = 1 Then
                                ' The product is looked up by company and by the store held in
                                ' mintTENPO, so item 3 has to be stored first.
                                gobjSyohn.mintKaisya = gintIni会社
                                gobjSyohn.mintTenpo = .mintTENPO
                                gobjSyohn.mlngCd = .mlngJAN
                                If gobjSyohn.fncSyohn_Check() = False Then
                                    .mintERR = gintERRType
                                    .mstrErr = .mstrErr & "," & strTitle & "(" & .mlngJAN & ")"
                                End If
                            End If
                        End If
                    End If
                Case 19
                    .mintMIX = Trim(strData)    '組合せ
                    If intCheck = 1 Then
                        ' The combination code is checked against the record's store. The message
                        ' shows the store code, not the combination code.
                        If FncMixMT_Check(.mintTENPO, .mintMIX) = False Then
                            .mintERR = 9
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintTENPO & ")"
                        End If
                    End If
                Case 20
                    .mintITAK = Trim(strData)    '委託販区分
                    ' Checked whatever the check flag says. Only 0 and 1 pass.
                    If .mintITAK <> 0 And .mintITAK <> 1 Then
                        .mintERR = gintERRType
                        .mstrErr = .mstrErr & "," & strTitle & "(C)"
                    End If
                Case 21
                    .mintTOKUBAI = Trim(strData)       '特売区分
                Case 22
                    .mintTAXKUBN = Trim(strData)        '外税/内税/非課税区分
                    ' Checked whatever the check flag says. Only 0, 1, 2 and 9 pass.
                    If .mintTAXKUBN <> 0 And .mintTAXKUBN <> 1 And .mintTAXKUBN <> 2 And .mintTAXKUBN <> 9 Then
                        .mintERR = gintERRType
                        .mstrErr = .mstrErr & "," & strTitle & "(C)"
                    End If
                Case 23
                    .mdecKOSU = Trim(strData)      '個数
                Case 24
                    .mdecDKIN = Trim(strData)  '荷合計金額単価
                Case 25
                    .mdecDKINS = Trim(strData)  '消費税荷合計金額単価
                Case 26
                    .mdecUKIN = Trim(strData)  '売価金額
                Case 27
                    .mdecUKINS = Trim(strData)  '消費税売価金額
                Case 28
                    .mdecURKIN = Trim(strData)  '売上粗利額
                Case 29
                    .mdecURKINS = Trim(strData)  '消費税売上粗利益額単価
                '合計金額等
                Case 30
                    .mdecDKEI = Trim(strData)    '荷合計金額
                    'チェック　掛け合わせが合っていればOK!
                    If intCheck = 1 Then
                        ' The total must equal quantity times unit price exactly, with no rounding
                        ' allowance. For example, KOSU 3 and DKIN 120 need DKEI 360, and 359 adds
                        ' "(C)". Items 23 and 24 must already be stored.
                        If .mdecKOSU * .mdecDKIN <> .mdecDKEI Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(C)"
                        End If
                    End If
                Case 31
                    .mdecDKEIS = Trim(strData)    '消費税荷合計金額
                    If intCheck = 1 Then
                        ' Same exact product rule, using the tax unit amount from item 25.
                        If .mdecKOSU * .mdecDKINS <> .mdecDKEIS Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(C)"
                        End If
                    End If
                Case 32
                    .mdecUKEI = Trim(strData)    '売価金額
                    If intCheck = 1 Then
                        ' Same exact product rule, using the unit sale price from item 26.
                        If .mdecKOSU * .mdecUKIN <> .mdecUKEI Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(C)"
                        End If
                    End If
                Case 33
                    .mdecUKEIS = Trim(strData)    '消費税売価金額
                    If intCheck = 1 Then
                        ' Same exact product rule, using the tax sale unit amount from item 27.
                        If .mdecKOSU * .mdecUKINS <> .mdecUKEIS Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(C)"
                        End If
                    End If
                Case 34
                    .mdecURKEI = Trim(strData)   '売上粗利額
                    If intCheck = 1 Then
                        ' Same exact product rule, using the gross-profit unit amount from item
                        ' 28.
                        If .mdecKOSU * .mdecURKIN <> .mdecURKEI Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(C)"
                        End If
                    End If
                Case 35
                    .mdecURKEIS = Trim(strData)   '消費税売上粗利額
                    If intCheck = 1 Then
                        ' Same exact product rule, using the tax gross-profit unit amount from
                        ' item 29.
                        If .mdecKOSU * .mdecURKINS <> .mdecURKEIS Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(C)"
                        End If
                    End If
                Case 36
                    .mintNKUBN = Trim(strData)      '値引区分
                    ' Only the upper bound is tested, so values from 0 to 9 pass whatever the
                    ' check flag says.
                    If .mintNKUBN > 9 Then
                        .mintERR = gintERRType
                        .mstrErr = .mstrErr & "," & strTitle & "(C)"
                    End If
                Case 37
                    .mdecNEBK = Trim(strData)           '値引額
                    ' A zero discount is accepted under any category. A nonzero one needs
                    ' mintNKUBN to be 1, 2, 3 or 6, so item 36 must come first. For example,
                    ' category 4 with discount 50 adds "(C)".
                    If .mdecNEBK = 0 Then
                    Else
                        Select Case .mintNKUBN
                            Case 1, 2, 3, 6
                            Case Else
                                .mintERR = gintERRType
                                .mstrErr = .mstrErr & "," & strTitle & "(C)"
                        End Select
                    End If

                Case 38
                    .mdecNEBKS = Trim(strData)           '（消費税）値引額
                    ' The tax discount follows the same rule as item 37: nonzero amounts need
                    ' category 1, 2, 3 or 6.
                    If .mdecNEBKS = 0 Then
                    Else
                        Select Case .mintNKUBN
                            Case 1, 2, 3, 6
                            Case Else
                                .mintERR = gintERRType
                                .mstrErr = .mstrErr & "," & strTitle & "(C)"
                        End Select
                    End If
                Case 39
                    .mdecSKEIANBN = Trim(strData)      'M消費税率適用税込区分
                    ' Whatever value arrives for this item, the record is flagged unless the
                    ' discount category stored from item 36 is 6.
                    Select Case .mintNKUBN
                        Case 6
                        Case Else
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(C)"
                    End Select

                Case 40
                    .mdecMIXANBN = Trim(strData)        '組合せ数
                    ' The record is flagged whenever this item arrives, unless the import category
                    ' stored from item 5 is 3.
                    Select Case .mintKUBN
                        Case 3
                        Case Else
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(C)"
                    End Select
                Case 41
                    .mdecTAXANBN = Trim(strData)        '消費税率適用税率区分

                Case 42
                    .mintKYKSO = Trim(strData)        '数量訂正フラグ
                Case 43
                    .mintKYKSO1 = Trim(strData)        '訂正数量１／重量区分１
                Case 44
                    .mintUTIME = Trim(strData)        '訂正数量１／時分秒
                    If intCheck = 1 Then
                        ' The time is handled as an HHMMSS number, and only the upper bound 235959
                        ' is tested.
                        If .mintUTIME > 235959 Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(DATE)"
                        End If
                    End If
                Case 53
                    .mstrHINBAN = Trim(strData)     '品番（自由項目）
                Case 54
                    .mintCOLONO = Trim(strData)        '管理番号１（色番号コード）
                    If intCheck = 1 Then
                        ' The first argument to FncSName_Check chooses which name category the
                        ' code is looked up in. Items 54, 55, 56, 121 and 122 each pass their own
                        ' category number.
                        If FncSName_Check(8, .mintCOLONO) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintCOLONO & ")"
                        End If
                    End If
                Case 55
                    .mintSIZENO = Trim(strData)        '管理番号２（寸法番号コード）
                    If intCheck = 1 Then
                        If FncSName_Check(6, .mintSIZENO) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintSIZENO & ")"
                        End If
                    End If
                Case 56
                    .mintKISETU = Trim(strData)     '季節
                    If intCheck = 1 Then
                        If FncSName_Check(3, .mintKISETU) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintKISETU & ")"
                        End If
                    End If
                Case 57
                    .mstrCOLOR = Trim(strData)      '色名（自由項目）
                Case 58
                    .mstrSSIZE = Trim(strData)      '寸法（自由項目）
                Case 60
                    .mintTAXNO = Trim(strData)      '消費税コード
                    If intCheck = 1 Then
                        ' Checked against the tax master through FncTaxmf_Check. Item 62 repeats
                        ' this check for the second tax code.
                        If FncTaxmf_Check(.mintTAXNO) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintTAXNO & ")"
                        End If
                    End If
                Case 61
                    .mdecTAXRATE = Trim(strData)        '消費税率
                Case 62
                    .mintTAXNO_D = Trim(strData)      '消費税コード
                    If intCheck = 1 Then
                        If FncTaxmf_Check(.mintTAXNO_D) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintTAXNO_D & ")"
                        End If
                    End If
                Case 63
                    .mdecTAXRATE_D = Trim(strData)        '消費税率（内税通知額，外税参考額，内消費税額）

                Case 90
                    ' Items 90 to 92 carry no data field. They let the caller mark the record from
                    ' outside, with 90 setting gintERRType and 92 setting the fixed level 9.
                    .mintERR = gintERRType  'エラーレベルに設定
                Case 91
                    ' The text is appended untrimmed and without any title, since strTitle is
                    ' empty for item 91.
                    .mstrErr = .mstrErr & "," & strData  'エラー内容群に情報付加
                Case 92
                    .mintERR = 9
                Case 101
                    ' Items 101 to 120 store the twenty rate values with no validation, because
                    ' intCheck is always 0 for them.
                    .mdecKEI1 = Trim(strData)           '掛け率１
                Case 102
                    .mdecKEI2 = Trim(strData)           '掛け率２
                Case 103
                    .mdecKEI3 = Trim(strData)           '掛け率３
                Case 104
                    .mdecKEI4 = Trim(strData)           '掛け率４
                Case 105
                    .mdecKEI5 = Trim(strData)           '掛け率５
                Case 106
                    .mdecKEI6 = Trim(strData)           '掛け率６
                Case 107
                    .mdecKEI7 = Trim(strData)           '掛け率７
                Case 108
                    .mdecKEI8 = Trim(strData)           '掛け率８
                Case 109
                    .mdecKEI9 = Trim(strData)           '掛け率９
                Case 110
                    .mdecKEI10 = Trim(strData)           '掛け率１０
                Case 111
                    .mdecKEI11 = Trim(strData)           '掛け率１１
                Case 112
                    .mdecKEI12 = Trim(strData)           '掛け率１２
                Case 113
                    .mdecKEI13 = Trim(strData)           '掛け率１３
                Case 114
                    .mdecKEI14 = Trim(strData)           '掛け率１４
                Case 115
                    .mdecKEI15 = Trim(strData)           '掛け率１５
                Case 116
                    .mdecKEI16 = Trim(strData)           '掛け率１６
                Case 117
                    .mdecKEI17 = Trim(strData)           '掛け率１７
                Case 118
                    .mdecKEI18 = Trim(strData)           '掛け率１８
                Case 119
                    .mdecKEI19 = Trim(strData)           '掛け率１９
                Case 120
                    .mdecKEI20 = Trim(strData)           '掛け率２０
                Case 121
                    ' Items 121 and 122 get their title and check flag from the special branch at
                    ' the top, though their numbers are above 90.
                    .mintCredit_No = Trim(strData)  '信販コード
                    If intCheck = 1 Then
                        If FncSName_Check(1, .mintCredit_No) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintCredit_No & ")"
                        End If
                    End If
                Case 122
                    .mintCredit_Kai = Trim(strData)  '買上区分コード
                    If intCheck = 1 Then
                        ' Uses the same name-category lookup as the colour, size and season codes,
                        ' under its own category number.
                        If FncSName_Check(22, .mintCredit_Kai) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strTitle & "(" & .mintCredit_Kai & ")"
                        End If
                    End If
            End Select
        End With
    End Function


End Class
