' 売上CSV取込の型定義（売上明細、項目定義、コマンド、帳票ヘッダー、Fキー番号）
Public Module ModH0591MTA

    ''' <summary>取込んだ売上CSV 1行分（gudtURTZ の要素）</summary>
    Public Structure Data
        ''' <summary>
        ''' Members are grouped by type (Integer, then Long, then Decimal, then String) and sorted
        ''' by name within each group, not by definition slot.
        ''' </summary>
        Public mintBUMON As Integer
        Public mintCOLONO As Integer
        Public mintCredit_Kai As Integer
        Public mintCredit_No As Integer
        Public mintDDATE As Integer
        Public mintDENP As Integer
        Public mintERR As Integer
        Public mintGYO As Integer
        Public mintITAK As Integer
        Public mintKISETU As Integer
        Public mintKUBN As Integer
        Public mintKYKSO As Integer
        Public mintKYKSO1 As Integer
        Public mintLine As Integer
        Public mintMAKER As Integer
        Public mintMIX As Integer
        Public mintNKUBN As Integer
        Public mintPRSEQ As Integer
        Public mintREGNO As Integer
        Public mintSDATE As Integer
        Public mintSIIRE As Integer
        Public mintSIZENO As Integer
        Public mintSyoriDate As Integer
        Public mintSyoriTime As Integer
        Public mintTAXKUBN As Integer
        Public mintTAXNO As Integer
        Public mintTAXNO_D As Integer
        Public mintTENPO As Integer
        Public mintTOKUBAI As Integer
        Public mintUTIME As Integer
        Public mintZKOSIN As Integer
        Public mlngCCD As Long
        Public mlngJAN As Long
        Public mlngKYAKU As Long
        Public mlngTANTO As Long
        Public mdecDKEI As Decimal
        Public mdecDKEIS As Decimal
        Public mdecDKIN As Decimal
        Public mdecDKINS As Decimal
        Public mdecKEI1 As Decimal
        Public mdecKEI2 As Decimal
        Public mdecKEI3 As Decimal
        Public mdecKEI4 As Decimal
        Public mdecKEI5 As Decimal
        Public mdecKEI6 As Decimal
        Public mdecKEI7 As Decimal
        Public mdecKEI8 As Decimal
        Public mdecKEI9 As Decimal
        Public mdecKEI10 As Decimal
        Public mdecKEI11 As Decimal
        Public mdecKEI12 As Decimal
        Public mdecKEI13 As Decimal
        Public mdecKEI14 As Decimal
        Public mdecKEI15 As Decimal
        Public mdecKEI16 As Decimal
        Public mdecKEI17 As Decimal
        Public mdecKEI18 As Decimal
        Public mdecKEI19 As Decimal
        Public mdecKEI20 As Decimal
        Public mdecKOSU As Decimal
        Public mdecMIXANBN As Decimal
        Public mdecNEBK As Decimal
        Public mdecNEBKS As Decimal
        Public mdecSKEIANBN As Decimal
        Public mdecTAXANBN As Decimal
        Public mdecTAXRATE As Decimal
        Public mdecTAXRATE_D As Decimal
        Public mdecUKEI As Decimal
        Public mdecUKEIS As Decimal
        Public mdecUKIN As Decimal
        Public mdecUKINS As Decimal
        Public mdecURKEI As Decimal
        Public mdecURKEIS As Decimal
        Public mdecURKIN As Decimal
        Public mdecURKINS As Decimal
        Public mstrCOLOR As String
        Public mstrErr As String
        Public mstrHINBAN As String
        Public mstrSSIZE As String
    End Structure

    ''' <summary>画面定義の1項目（gudt項目Data の要素）</summary>
    Public Structure 項目Data
        ''' <summary>
        ''' Part 0 of a definition string. In slot 202 it is the folder that SubOK_File_Delete
        ''' searches.
        ''' </summary>
        Public strDummy As String
        ''' <summary>
        ''' Part 1, stored untrimmed, so padding such as the spaces in the default tax definitions
        ''' stays. In slot 202 it is the file-name prefix, matched as prefix_*.csv.
        ''' </summary>
        Public strName As String
        ''' <summary>
        ''' Part 2. Only a value above zero lets intColam raise gintMaxColumn. In slot 202 it is the
        ''' number of days a normal file is kept, and zero or less turns deletion off.
        ''' </summary>
        Public intFlag As Integer
        ''' <summary>
        ''' Part 3, the column that is compared against gintMaxColumn.
        ''' </summary>
        Public intColam As Integer
        ''' <summary>
        ''' Parts 4 to 8 follow in this order, through intNull. Each passes through CInt, so padded
        ''' text such as 0006 is read as 6, and non-numeric text throws.
        ''' </summary>
        Public intCheck As Integer
        Public intNumeric As Integer
        Public intZero As Integer
        Public intByte As Integer
        ''' <summary>
        ''' Part 8, the last part read. A definition with fewer than nine parts throws before this
        ''' field is set.
        ''' </summary>
        Public intNull As Integer
    End Structure

    ''' <summary>起動パラメータ（gudtCommandData の要素）</summary>
    Public Structure CommandData
        ''' <summary>
        ''' Element 0 is never filled by the command conversion. Comma fields 0 to 4 go to elements
        ''' 1 to 5, and element 1 equal to exactly 1 turns on gblnAutoRun.
        ''' </summary>
        Public mstrCommand As String
    End Structure

    ''' <summary>帳票・CSVの見出し（gudt帳票ヘッダー項目Data の要素）</summary>
    Public Structure 帳票ヘッダー項目Data
        ''' <summary>
        ''' Names 1 to 30 come from fields 1 to 30 of the report header definition, and field 0 is
        ''' skipped.
        ''' </summary>
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    ''' <summary>Fキー番号（値は宣言順で F1 = 0）</summary>
    Public Enum eFnKeys
        ''' <summary>
        ''' Values run from 0 to 23, so Fn has the value n - 1; for example, F12, the run key, is
        ''' 11.
        ''' </summary>
        F1
        F2
        F3
        F4
        F5
        F6
        F7
        F8
        F9
        F10
        F11
        F12
        F13
        F14
        F15
        F16
        F17
        F18
        F19
        F20
        F21
        F22
        F23
        F24
    End Enum

End Module
