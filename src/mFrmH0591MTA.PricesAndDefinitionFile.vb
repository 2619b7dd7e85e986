' Fills in the price and amount fields of one line in gudtURTZ, and loads the screen-definition
' settings those fields depend on. subXml_画面定義_Read chooses the definition file path, deserializes
' the file with serializer into mXml画面定義 and passes it to subXml_to_項目Data. When the file is
' absent, subXML_NoFile first builds default rows and saves them, and the same conversion then
' follows. subDKINUKIN_SYORI reads the flags held in gudt項目Data(24) through (35) and, for each
' price left unflagged, derives it from a flagged total, from the flagged figure on the other tax
' basis, or from the master in gobjSyohn.mudtSYOHN(0). The flags are copied into locals, so the
' shared gudt項目Data is never changed here.
Partial Public Class mFrmH0591MTA
    Inherits System.Windows.Forms.Form

#Region "< XML定義 >"
#End Region

    ''' <summary>
    ''' Completes the line at index intline: each price or total whose flag is 0 is computed, and
    ''' each one flagged 1 is kept as entered. The steps run in dependency order: DKIN, DKINS, the D
    ''' totals, the UR totals, UKIN/UKINS, URKIN/URKINS, and finally the remaining totals. This way
    ''' every value derived later can use a flag raised earlier in the same call.
    ''' </summary>
    Private Sub subDKINUKIN_SYORI(ByVal intline As Integer)

        Dim decSyohnUKIN As Decimal
        Dim decSyohnUKINS As Decimal
        Dim decSyohnDKIN As Decimal
        Dim decSyohnDKINS As Decimal

        Dim objTAX As cls共通処理.cls共通.mclsTAX

        Dim intDKIN_Flag As Integer
        Dim intDKINS_Flag As Integer
        Dim intUKIN_Flag As Integer
        Dim intUKINS_Flag As Integer

        ' A flag value of 1 marks a field as already set on the line. The locals are raised to 1
        ' as fields are derived, and later steps test these locals rather than the shared array.
        intDKIN_Flag = gudt項目Data(24).intFlag
        intDKINS_Flag = gudt項目Data(25).intFlag
        intUKIN_Flag = gudt項目Data(26).intFlag
        intUKINS_Flag = gudt項目Data(27).intFlag
        Dim intURKIN_Flag As Integer
        Dim intURKINS_Flag As Integer
        intURKIN_Flag = gudt項目Data(28).intFlag
        intURKINS_Flag = gudt項目Data(29).intFlag

        Dim intDKEI_Flag As Integer
        Dim intDKEIS_Flag As Integer
        Dim intUKEI_Flag As Integer
        Dim intUKEIS_Flag As Integer
        intDKEI_Flag = gudt項目Data(30).intFlag
        intDKEIS_Flag = gudt項目Data(31).intFlag
        intUKEI_Flag = gudt項目Data(32).intFlag
        intUKEIS_Flag = gudt項目Data(33).intFlag
        Dim intURKEI_Flag As Integer
        Dim intURKEIS_Flag As Integer
        intURKEI_Flag = gudt項目Data(34).intFlag
        intURKEIS_Flag = gudt項目Data(35).intFlag

        objTAX = New cls共通処理.cls共通.mclsTAX

        ' Master fallbacks come from the first product record, and only the with-tax UKINS
        ' fallback has an alternative.
        With gobjSyohn.mudtSYOHN(0)
            decSyohnDKIN = .mdecDKIN
            decSyohnDKINS = .mdecDKINS
            decSyohnUKIN = .mdecUKIN
            decSyohnUKINS = .mdecUKINS
            ' When the line's tax number matches EffectiveTaxNo2, the with-tax fallback switches
            ' to mdecUKINS_K2. The without-tax fallback and the D prices keep the standard master
            ' values.
            If gudtURTZ(intline).mintTAXNO = .EffectiveTaxNo2 Then
                decSyohnUKINS = .mdecUKINS_K2
            End If
        End With

        With gudtURTZ(intline)
            ' Both statements after Then belong to the single-line If. Tax division 2 therefore
            ' zeroes both mdecTAXRATE, used for the U and UR figures, and mdecTAXRATE_D, used for
            ' the D figures, so the tax conversions below receive a rate of 0.
            If .mintTAXKUBN = 2 Then .mdecTAXRATE = 0 : .mdecTAXRATE_D = 0
            ' Priority for DKIN is a flagged total divided by quantity, then the flagged with-tax
            ' unit price, then the master. Example: DKEI 1000 with KOSU 4 gives DKIN 250. Decimal
            ' division by a KOSU of 0 throws DivideByZeroException, so a flagged total needs a
            ' non-zero quantity.
            If intDKIN_Flag = 0 Then
                If intDKEI_Flag = 1 Then
                    .mdecDKIN = .mdecDKEI / .mdecKOSU
                    intDKIN_Flag = 1

                ElseIf intDKINS_Flag = 1 Then
                    .mdecDKIN = objTAX.GetPriceWithoutTax(.mdecDKINS, .mdecTAXRATE_D, 2, mintHasu)
                    intDKIN_Flag = 1

                Else
                    ' The master price leaves intDKIN_Flag at 0, so DKINS below is not derived from
                    ' it and takes the master with-tax price instead.
                    .mdecDKIN = decSyohnDKIN
                End If
            End If

            ' Runs after DKIN so that a DKIN just derived, with its flag raised to 1, feeds the
            ' with-tax conversion here.
            If intDKINS_Flag = 0 Then
                If intDKEIS_Flag = 1 Then
                    .mdecDKINS = .mdecDKEIS / .mdecKOSU
                    intDKINS_Flag = 1

                ElseIf intDKIN_Flag = 1 Then
                    .mdecDKINS = objTAX.GetPriceWithTax(.mdecDKIN, .mdecTAXRATE_D, 2, mintHasu)
                    intDKINS_Flag = 1

                Else
                    .mdecDKINS = decSyohnDKINS
                End If
            End If

            ' Totals not entered are unit price times quantity; for example, DKIN 250 with KOSU 4
            ' gives DKEI 1000 again.
            If intDKEI_Flag = 0 Then
                .mdecDKEI = .mdecDKIN * .mdecKOSU
            End If
            If intDKEIS_Flag = 0 Then
                .mdecDKEIS = .mdecDKINS * .mdecKOSU
            End If

            '按分訂正
            If intURKEIS_Flag = 1 Then
                ' An entered URKEIS yields URKEI by removing tax, and yields UKEIS by adding NEBKS
                ' back; for example, URKEIS 1080 with NEBKS 20 gives UKEIS 1100. Raising
                ' intURKEI_Flag here lets the next block run as well, which then fills UKEI from
                ' URKEI plus NEBK.
                If intURKEI_Flag = 0 Then
                    .mdecURKEI = objTAX.GetPriceWithoutTax(.mdecURKEIS, .mdecTAXRATE, 2, mintHasu)
                    intURKEI_Flag = 1
                End If
                If intUKEIS_Flag = 0 Then
                    .mdecUKEIS = .mdecURKEIS + .mdecNEBKS
                    intUKEIS_Flag = 1
                End If
            End If
            ' Must follow the URKEIS block. When URKEIS was entered, its flag is already 1, so
            ' only UKEI is filled here; when only URKEI was entered, URKEIS is computed with tax.
            If intURKEI_Flag = 1 Then
                If intURKEIS_Flag = 0 Then
                    .mdecURKEIS = objTAX.GetPriceWithTax(.mdecURKEI, .mdecTAXRATE, 2, mintHasu)
                    intURKEIS_Flag = 1
                End If
                If intUKEI_Flag = 0 Then
                    .mdecUKEI = .mdecURKEI + .mdecNEBK
                    intUKEI_Flag = 1
                End If
            End If

            ' Uses the same priority as DKIN but with mdecTAXRATE. The totals set in the
            ' apportionment steps above take precedence over the with-tax unit price.
            If intUKIN_Flag = 0 Then
                If intUKEI_Flag = 1 Then
                    .mdecUKIN = .mdecUKEI / .mdecKOSU
                    intUKIN_Flag = 1

                ElseIf intUKINS_Flag = 1 Then
                    .mdecUKIN = objTAX.GetPriceWithoutTax(.mdecUKINS, .mdecTAXRATE, 2, mintHasu)
                    intUKIN_Flag = 1

                Else
                    .mdecUKIN = decSyohnUKIN
                End If
            End If

            ' A UKIN taken from the master leaves intUKIN_Flag at 0, so UKINS then takes
            ' decSyohnUKINS, which may be the K2 value chosen above.
            If intUKINS_Flag = 0 Then
                If intUKEIS_Flag = 1 Then
                    .mdecUKINS = .mdecUKEIS / .mdecKOSU
                    intUKINS_Flag = 1

                ElseIf intUKIN_Flag = 1 Then
                    .mdecUKINS = objTAX.GetPriceWithTax(.mdecUKIN, .mdecTAXRATE, 2, mintHasu)
                    intUKINS_Flag = 1

                Else
                    .mdecUKINS = decSyohnUKINS
                End If
            End If

            ' The UR unit prices follow the same pattern, with the U master prices as their
            ' fallback.
            If intURKIN_Flag = 0 Then

                If intURKEI_Flag = 1 Then
                    .mdecURKIN = .mdecURKEI / .mdecKOSU
                    intURKIN_Flag = 1

                ElseIf intURKINS_Flag = 1 Then
                    .mdecURKIN = objTAX.GetPriceWithoutTax(.mdecURKINS, .mdecTAXRATE, 2, mintHasu)
                    intURKIN_Flag = 1
                Else
                    .mdecURKIN = decSyohnUKIN

                End If
            End If

            ' Runs after URKIN so that a derived URKIN can be converted with tax.
            If intURKINS_Flag = 0 Then
                If intURKEIS_Flag = 1 Then
                    .mdecURKINS = .mdecURKEIS / .mdecKOSU
                    intURKINS_Flag = 1

                ElseIf intURKIN_Flag = 1 Then
                    .mdecURKINS = objTAX.GetPriceWithTax(.mdecURKIN, .mdecTAXRATE, 2, mintHasu)
                    intURKINS_Flag = 1

                Else
                    .mdecURKINS = decSyohnUKINS

                End If
            End If

            '入力された単価から計算された金額
            If intUKEI_Flag = 0 Then
                ' Totals still unflagged are filled last, from the unit prices settled above.
                ' Totals derived in the apportionment blocks are not overwritten, because their
                ' flags were raised there.
                .mdecUKEI = .mdecUKIN * .mdecKOSU
            End If

            If intUKEIS_Flag = 0 Then
                .mdecUKEIS = .mdecUKINS * .mdecKOSU
            End If
            If intURKEI_Flag = 0 Then
                .mdecURKEI = .mdecURKIN * .mdecKOSU
            End If

            If intURKEIS_Flag = 0 Then
                .mdecURKEIS = .mdecURKINS * .mdecKOSU
            End If


        End With

    End Sub

    ''' <summary>
    ''' Chooses the definition path, deserializes the file into mXml画面定義 and converts it with
    ''' subXml_to_項目Data. When gintSYS_TYPE is 1, the system directory is tried first and
    ''' gstrAPL_PATH is the fallback; otherwise only gstrAPL_PATH is used. The chosen path is kept
    ''' in mstrXml画面定義_File, which subXML_NoFile also writes to, so the defaults are saved under
    ''' gstrAPL_PATH when the system-directory file is missing.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        ' -------------------------------------------------------------------------------
        ' 機能      : 画面定義をＸｍｌから読込
        ' -------------------------------------------------------------------------------
        Dim reader As System.IO.StreamReader
        Dim e As Exception

        With gobjCommDB
            If .gintSYS_TYPE = 1 Then
                mstrXml画面定義_File = .mstrSYSTEM_DIR & mstr画面定義_File
                '新システム用にDefault Check
                If System.IO.File.Exists(mstrXml画面定義_File) = False Then
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                End If
            Else
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End If
        End With

        If IO.File.Exists(mstrXml画面定義_File) = True Then
            '存在する場合
            reader = New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)

            ' subXml_to_項目Data runs inside the Try, so a failure while converting is handled like
            ' a failed deserialize: an optional message, the reader closed, and the form closed.
            Try
                ' XML からオブジェクトの作成（復元）
                mXml画面定義 = CType(serializer.Deserialize(reader), XmlData)

                reader.Close()

                subXml_to_項目Data()

            Catch e
                With gobjCommDB
                    ' The message is shown only when FncGET_MSG(90, 90) returns True, but the form
                    ' is closed either way.
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                reader.Close()
                Me.Close()
            End Try
        Else
            ' XMLファイルが存在しない場合、初期化する。
            '存在しない場合
            subXML_NoFile()
            ' The defaults just saved by subXML_NoFile are converted the same way as a loaded
            ' file, so both branches leave the item data prepared.
            subXml_to_項目Data()
        End If

    End Sub
    ''' <summary>
    ''' Builds default definition values in mXml画面定義 and saves them to mstrXml画面定義_File, so later
    ''' runs deserialize that file instead of rebuilding the defaults.
    ''' </summary>
    Private Sub subXML_NoFile()

        ' This first row names seven trailing columns: Flag, col, Check, Num, Zero, Byte and NULL.
        ' Each item row below follows the same layout: Dummy, a padded label, then seven values in
        ' that column order.
        mXml画面定義.Xml名称 = "Dummy," & "         売上ＣＳＶ取込処理," & "Flag" & ",col,Check,Num,Zero,Byte,NULL,"
        mXml画面定義.Xmlタイトル = "Dummy," & "     売上ＣＳＶ取込処理," & "0000" & ",014,00000,000,0000,0000,0,"
        mXml画面定義.Xml種別 = "Dummy," & "                 売上データ," & "0000" & ",000,00000,000,0000,0000,0,"
        mXml画面定義.Xmlヘダー = "Dummy," & "                         ," & "0001" & ",000,00000,000,0000,0000,0,"

        mXml画面定義.Xml処理日付 = "Dummy," & "            　 " & "処理日付," & "0001" & ",002,00001,001,0001,0008,1,"
        mXml画面定義.Xml店舗 = "Dummy," & "              　　　　 " & "店舗," & "0001" & ",001,00001,001,0001,0005,1,"
        mXml画面定義.Xmlレジ = "Dummy," & "              　       " & "レジ," & "0001" & ",006,00001,001,0001,0004,1,"
        mXml画面定義.Xml区分 = "Dummy," & "              　　　　 " & "区分," & "0001" & ",007,00000,001,0000,0001,1,"
        mXml画面定義.Xml履歴 = "Dummy," & "              　　　　 " & "履歴," & "0000" & ",000,00000,001,0000,0013,0,"
        mXml画面定義.Xmlカード = "Dummy," & "              　　 " & "カード," & "0001" & ",016,00000,001,0000,0013,0,"
        mXml画面定義.Xml伝票日付 = "Dummy," & "            　 " & "伝票日付," & "0000" & ",000,00001,001,0001,0008,1,"
        mXml画面定義.Xml伝票番号 = "Dummy," & "               " & "伝票番号," & "0001" & ",004,00000,001,0000,0008,0,"
        mXml画面定義.Xml行番号 = "Dummy," & "              　　 " & "行番号," & "0001" & ",005,00000,001,0000,0003,0,"

        mXml画面定義.Xml担当者 = "Dummy," & "              　　 " & "担当者," & "0001" & ",015,00000,001,0001,0013,1,"
        mXml画面定義.Xml仕入先 = "Dummy," & "                   " & "仕入先," & "0000" & ",000,00000,001,0001,0006,1,"
        mXml画面定義.Xmlメーカー = "Dummy," & "               " & "メーカー," & "0000" & ",000,00000,001,0001,0009,1,"
        mXml画面定義.Xml部門 = "Dummy," & "              　　　　 " & "部門," & "0001" & ",010,00001,001,0001,0004,1,"
        mXml画面定義.Xml部門客数 = "Dummy," & "               " & "部門客数," & "0000" & ",000,00001,001,0001,0006,0,"
        mXml画面定義.Xml商品 = "Dummy," & "              　　　　 " & "商品," & "0001" & ",008,00001,001,0000,0013,0,"
        mXml画面定義.Xmlミックス = "Dummy," & "               " & "ミックス," & "0000" & ",000,00001,001,0000,0013,0,"
        mXml画面定義.Xml委託 = "Dummy," & "              　　　　 " & "委託," & "0000" & ",000,00000,001,0000,0001,0,"
        mXml画面定義.Xml特売 = "Dummy," & "              　　　　 " & "特売," & "0000" & ",000,00000,001,0000,0001,0,"
        mXml画面定義.Xml税区分 = "Dummy," & "          　　　　 " & "税区分," & "0000" & ",000,00000,001,0000,0010,0,"
        mXml画面定義.Xml数量 = "Dummy," & "              　　　　 " & "数量," & "0001" & ",011,00000,001,0001,0010,1,"
        mXml画面定義.Xml原価 = "Dummy," & "              　　 " & "原価税抜," & "0000" & ",000,00000,001,0000,0010,0,"
        mXml画面定義.Xml原価S = "Dummy," & "              　  " & "原価税込," & "0001" & ",013,00000,001,0000,0010,0,"
        mXml画面定義.Xml売価 = "Dummy," & "              　　 " & "売価税抜," & "0000" & ",000,00000,001,0000,0010,0,"
        mXml画面定義.Xml売価S = "Dummy," & "              　  " & "売価税込," & "0000" & ",000,00000,001,0000,0010,0,"
        mXml画面定義.Xml売上売価 = "Dummy," & "           売上売価税抜," & "0000" & ",000,00000,001,0000,0010,0,"
        mXml画面定義.Xml売上売価S = "Dummy," & "          売上売価税込," & "0001" & ",012,00000,001,0000,0010,0,"
        mXml画面定義.Xml原価合計 = "Dummy," & "           原価合計税抜," & "0000" & ",000,00001,001,0000,0009,0,"
        mXml画面定義.Xml原価合計S = "Dummy," & "          原価合計税込," & "0000" & ",000,00001,001,0000,0009,0,"
        mXml画面定義.Xml売価合計 = "Dummy," & "           売価合計税抜," & "0000" & ",000,00001,001,0000,0009,0,"
        mXml画面定義.Xml売価合計S = "Dummy," & "          売価合計税込," & "0000" & ",000,00001,001,0000,0009,0,"
        mXml画面定義.Xml売上売価合計 = "Dummy," & "   売上売価合計税抜," & "0000" & ",000,00001,001,0000,0009,0,"
        mXml画面定義.Xml売上売価合計S = "Dummy," & "  売上売価合計税込," & "0001" & ",014,00001,001,0000,0009,0,"
        mXml画面定義.Xml値引区分 = "Dummy," & "               値引区分," & "0000" & ",000,00000,001,0000,0002,0,"
        mXml画面定義.Xml値引 = "Dummy," & "              　　 " & "値引税抜," & "0000" & ",000,00000,001,0000,0009,0,"
        mXml画面定義.Xml値引S = "Dummy," & "             　　 " & "値引税込," & "0000" & ",000,00000,001,0000,0009,0,"
        mXml画面定義.Xml小計按分 = "Dummy," & "               小計按分," & "0000" & ",000,00000,001,0000,0009,0,"
        mXml画面定義.Xmlミックス按分 = "Dummy," & "       ミックス按分," & "0000" & ",000,00000,001,0000,0009,0,"
        mXml画面定義.Xml税金按分 = "Dummy," & "               税金按分," & "0000" & ",000,00000,001,0000,0009,0,"
        mXml画面定義.Xml客層 = "Dummy," & "                       客層," & "0000" & ",000,00000,001,0000,0003,0,"
        mXml画面定義.Xml客層1 = "Dummy," & "                    客層１," & "0000" & ",000,00000,001,0000,0003,0,"
        mXml画面定義.Xml売上時刻 = "Dummy," & "               売上時刻," & "0001" & ",003,00000,001,0000,0006,0,"
        mXml画面定義.Xml在庫更新 = "Dummy," & "               在庫更新," & "0000" & ",000,00000,001,0000,0001,0,"
        mXml画面定義.Xml品番 = "Dummy," & "              　　　　 " & "品番," & "0000" & ",000,00000,000,0000,0015,0,"
        mXml画面定義.Xmlカラー = "Dummy," & "              　　 " & "カラー," & "0000" & ",000,00000,001,0001,0004,1,"
        mXml画面定義.Xmlサイズ = "Dummy," & "               　　" & "サイズ," & "0000" & ",000,00000,001,0001,0004,1,"
        mXml画面定義.Xml季節 = "Dummy," & "              　　　　 " & "季節," & "0000" & ",000,00000,001,0001,0004,1,"
        mXml画面定義.Xmlカラー名称 = "Dummy," & "           カラー名称," & "0000" & ",000,00000,000,0000,0010,0,"
        mXml画面定義.Xmlサイズ名称 = "Dummy," & "           サイズ名称," & "0000" & ",000,00000,000,0000,0010,0,"
        mXml画面定義.XmlDummy = "Dummy," & "                     Dummy," & "0000" & ",000,00000,000,0000,0010,0,"
        mXml画面定義.Xml売価税コード = "Dummy," & "       売価税コード," & "0000" & ",000,00001,000,0000,0002,0,"
        mXml画面定義.Xml売価税率 = "Dummy," & "               売価税率," & "0000" & ",000,00000,000,0000,0002,0,"
        mXml画面定義.Xml原価税コード = "Dummy," & "       原価税コード," & "0000" & ",000,00001,000,0000,0002,0,"
        mXml画面定義.Xml原価税率 = "Dummy," & "               原価税率," & "0000" & ",000,00000,000,0000,0002,0,"

        mXml画面定義.Xml計1 = "Dummy," & "              　　 　　 " & "計１," & "0000" & ",017,00000,001,0000,0010,1,"
        mXml画面定義.Xml計2 = "Dummy," & "              　　 　　 " & "計２," & "0000" & ",018,00000,001,0000,0010,1,"
        mXml画面定義.Xml計3 = "Dummy," & "              　　 　　 " & "計３," & "0000" & ",019,00000,001,0000,0010,1,"
        mXml画面定義.Xml計4 = "Dummy," & "              　　 　　 " & "計４," & "0000" & ",020,00000,001,0000,0010,1,"
        mXml画面定義.Xml計5 = "Dummy," & "              　　 　　 " & "計５," & "0000" & ",021,00000,001,0000,0010,1,"
        mXml画面定義.Xml計6 = "Dummy," & "              　　 　　 " & "計６," & "0000" & ",022,00000,001,0000,0010,1,"
        mXml画面定義.Xml計7 = "Dummy," & "              　　 　　 " & "計７," & "0000" & ",023,00000,001,0000,0010,1,"
        mXml画面定義.Xml計8 = "Dummy," & "              　　 　　 " & "計８," & "0000" & ",024,00000,001,0000,0010,1,"
        mXml画面定義.Xml計9 = "Dummy," & "              　　 　　 " & "計９," & "0000" & ",025,00000,001,0000,0010,1,"
        mXml画面定義.Xml計10 = "Dummy," & "            　　　   計１０," & "0000" & ",026,00000,001,0000,0010,1,"
        mXml画面定義.Xml計11 = "Dummy," & "              　　 　計１１," & "0000" & ",027,00000,001,0000,0010,1,"
        mXml画面定義.Xml計12 = "Dummy," & "              　　 　計１２," & "0000" & ",028,00000,001,0000,0010,1,"
        mXml画面定義.Xml計13 = "Dummy," & "              　　 　計１３," & "0000" & ",029,00000,001,0000,0010,1,"
        mXml画面定義.Xml計14 = "Dummy," & "              　　 　計１４," & "0000" & ",030,00000,001,0000,0010,1,"
        mXml画面定義.Xml計15 = "Dummy," & "              　　 　計１５," & "0000" & ",031,00000,001,0000,0010,1,"
        mXml画面定義.Xml計16 = "Dummy," & "              　　 　計１６," & "0000" & ",032,00000,001,0000,0010,1,"
        mXml画面定義.Xml計17 = "Dummy," & "              　　 　計１７," & "0000" & ",033,00000,001,0000,0010,1,"
        mXml画面定義.Xml計18 = "Dummy," & "              　　 　計１８," & "0000" & ",034,00000,001,0000,0010,1,"
        mXml画面定義.Xml計19 = "Dummy," & "              　　 　計１９," & "0000" & ",035,00000,001,0000,0010,1,"
        mXml画面定義.Xml計20 = "Dummy," & "            　　　   計２０," & "0000" & ",036,00000,001,0000,0010,1,"

        mXml画面定義.XmlCREDIT_No = "Dummy," & "            " & "クレジット会社," & "0000" & ",000,00000,001,0000,0006,1,"
        mXml画面定義.XmlCREDIT_KAI = "Dummy," & "            " & "クレジット回数," & "0000" & ",000,00000,001,0000,0006,1,"

        ' These three rows differ from the rest, starting with a folder and a file name instead of
        ' Dummy and a label.
        mXml画面定義.Xml読込ファイル = "c:\Mate\READ_FILE" & "," & "URIAGE.CSV" & "," & "0000" & ",000,00000,000,0000,0000,0000,"
        mXml画面定義.Xml正常ファイル = "c:\Mate\READ_OK_FILE" & "," & "OK_売上File" & "," & "0030" & ",000,00000,000,0000," & "0000,0000,"
        mXml画面定義.Xmlエラーファイル = "c:\Mate\READ_NG_FILE" & "," & "NG_売上File" & "," & "0000" & ",000,00000,000,0000,0000,0000,"

        ' A comma-separated header row whose error-content column lists the abbreviations used in
        ' the messages, followed by empty columns.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy" & "," & "ライン" & "," & "処理日" & "," & "店舗" & "," & "レジ番号" & "," & "伝票番号" & "," & "行" & "," & "商品" & "," & "エラータイプ" & _
                                             "," & "エラー内容 " & "(Nu)=NULL" & "(N)=Numeric" & "(Z)=Zero" & "(B)=Byte" & "(??)=MFCheck" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & "" & "," & ""
        mXml画面定義.Xmlプリンター = ""

        ' Written with Shift_JIS, the same encoding the reader uses. The append argument False
        ' replaces any existing file.
        Dim writer As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        ' シリアル化し XML ファイルに書き込む
        serializer.Serialize(writer, mXml画面定義)
        writer.Close()

    End Sub

End Class
