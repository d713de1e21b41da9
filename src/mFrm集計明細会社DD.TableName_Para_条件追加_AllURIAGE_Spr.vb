' Builds Oracle SQL text for the aggregate detail form by joining string fragments held in form
' fields, and resets the global and form-level parameter tables that those fragments read.
' subTableName_SET fills three name tables, and a column alias is built from a fetched-item prefix
' plus a detail suffix. subPara_new and its *_new helpers clear the condition arrays before a new
' run, and SubWhereIn_TBSMK_Set turns the free-selection arrays into IN lists. The subMake_SQL_*
' builders set the head, FROM and base WHERE fragments, choose an optional TANAKAN join, and call
' the shared base, item and WHERE routines. They then join all fragments into mstrSQL in a fixed
' order.
Option Strict Off
Option Explicit On


Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills three name tables: mstr基本 holds base column names by grouping key, mstr明細 holds detail
    ''' suffixes, and mstr取得 holds fetched-item prefixes. The item builders combine a prefix and a
    ''' suffix into an alias, so entries in the two tables must line up by index.
    ''' </summary>
    Private Sub subTableName_SET()

		mstr基本(C_日付) = "GDATE"             '年月日(カレンダー)
		mstr基本(C_時間) = "GTIME"             '時間帯
		mstr基本(C_店舗) = "GTENPO"            '店舗
		mstr基本(C_大分) = "GDBNRI"            '大分類
		mstr基本(C_分類) = "GBUNRI"            '分類
		mstr基本(C_部門) = "GBUMON"             '部門
		mstr基本(C_仕入) = "GSIIRE"             '仕入先
		mstr基本(C_メー) = "GMAKER"            'メーカー 
		mstr基本(C_クラ) = "GCLASS"            '品種
		mstr基本(C_商品) = "GSYOHN"            '商品 
		mstr基本(C_担当) = "GTANTO"            '担当
		mstr基本(C_顧客) = "GKAYKU"            '顧客
		mstr基本(C_客層) = "GKYKSO"            '客層
		mstr基本(C_酒級) = "GSYUKYU"           '酒級
		mstr基本(C_予１) = "GREPORT"           '(予備)           
		mstr基本(C_棚番) = "GTANA"             '年月（棚）
		mstr基本(C_端末番号) = "GHTNO"             '端末番号
		mstr基本(C_時間帯) = "GTZONE"            '時間帯
		mstr基本(C_予５) = "GITAKU"            '委託区分 
		mstr基本(C_予６) = "GREGNO"            '棚卸連番
		' From here on, slots 21 to 49 are set by literal index rather than a named constant, so
		' any change to the C_ constants must keep these slots free.
		mstr基本(21) = "GURKIN"            '売上先番号
		mstr基本(22) = "GCHIKU"            '地区
		mstr基本(23) = "GTYMD"             '年月日（取引日）
		mstr基本(24) = "GRANK"             'ランク
		mstr基本(25) = "GZIP"              '郵送区分
		mstr基本(26) = "GHINBAN"          '品番
		mstr基本(27) = "GCOLOR"           '色
		mstr基本(28) = "GSIZE"           'サイズ
		mstr基本(29) = "GKISETU"          '季節
		mstr基本(30) = "GHINKUBN"         '品番区分
		mstr基本(31) = "GCYOUAI"          '業態
		mstr基本(32) = "GCOLORNM"         '色名
		mstr基本(33) = "GSIZENM"          'サイズ名
		mstr基本(34) = "GBUYER"           'バイヤー
		mstr基本(35) = "GSSDATE"          '送信日
		mstr基本(36) = "GTENGRP"          '店舗グループ
		mstr基本(37) = "GTENGYO"          '店舗業態
		mstr基本(38) = "GNDATE"           '日付ナンバー
		mstr基本(39) = "GDDATE"           '日付他
		mstr基本(40) = "GFRKUBN"          '扱い区分
		mstr基本(41) = "GATEN"             '後店舗
		mstr基本(42) = "GATENGRP"         '後店舗グループ
		mstr基本(43) = "GATENGYO"         '後店舗業態
		mstr基本(44) = "GKDATE"            '計算根拠区分
		mstr基本(45) = "GIRISUU"          '入数
		mstr基本(46) = "GKAISYA"          '会社
		' Slots 47 to 49 and C_基本 hold only spaces, so any code that builds names from them gets
		' whitespace rather than a column name.
		mstr基本(47) = "       "        '(予備)
		mstr基本(48) = "       "        '(予備)
		mstr基本(49) = "       "        '(予備)
		mstr基本(C_基本) = "       "        '(予備)


		' Each suffix starts with an underscore so that it reads as a separate word after a mstr取得
		' prefix. For example, mstr取得(51) "URIALL" with suffix 3 gives URIALL_UKEI.
		mstr明細(1) = "_KOSU"       '個数
		mstr明細(2) = "_DKEI"       '金額(売上
		mstr明細(3) = "_UKEI"       '売上計
		mstr明細(4) = "_URKEI"      '売上粗利計
		mstr明細(5) = "_ZAIKO"      '在庫
		mstr明細(6) = "_KSUU"       '件数
		mstr明細(7) = "_SORI"       '粗利
		mstr明細(8) = "_RITU"       '率
		mstr明細(9) = "_DKEIN"      '一般売上計
		mstr明細(10) = "_UKEIN"      '一般売上粗利計
		mstr明細(11) = "_UNEBIK"    '値引
		mstr明細(12) = "_URKEIS"    '売上粗利計
		mstr明細(13) = "_KOSU_S"    '個数
		mstr明細(14) = "_DKEI_S"    '金額(売上
		mstr明細(15) = "_UKEI_S"    '売上計
		mstr明細(16) = "_URKEI_S"   '売上粗利計
		' subAllURIAGE_spr_Item has no Case for 17, so this blank suffix never reaches an alias
		' there even when its flag is set.
		mstr明細(17) = "       "      '宣伝費
		mstr明細(18) = "_COUNT"     'カウント
		mstr明細(19) = "_HINBAN"    '品番 
		mstr明細(20) = "_NAME"    '名称


		' These are the prefixes chosen by the int取得 argument of the SQL builders. Blank entries
		' (2, 6, 40, 50, 58, 64) would give aliases that begin with spaces.
		mstr取得(1) = "SZAI_TA"      '棚卸売価金額 
		mstr取得(2) = "      "      '（業態） 
		mstr取得(3) = "ZAI_R"       '在庫粗利額
		mstr取得(4) = "EZAI_TA"     '帳簿売価在庫  
		mstr取得(5) = "EZAI_TY"     '帳簿原価在庫
		mstr取得(6) = "     "    '帳簿在庫粗利額
		mstr取得(7) = "SSIR_B"     '移動原価金額_仕入分
		mstr取得(8) = "SSIR"       '移動原価金額_内移動
		mstr取得(9) = "SSIR_N"     '調整金額  
		mstr取得(10) = "SIDO"       '移動原価金額_計
		mstr取得(11) = "SURI"       '仕入原価金額_売上分 
		mstr取得(12) = "SURI_N"     '仕入原価金額_売上外 
		mstr取得(13) = "SIR_B"      '売上原価金額_売上分 
		mstr取得(14) = "SIR"        '売上原価金額_内移動分
		mstr取得(15) = "SIR_H"      '売上原価金額_返品  
		mstr取得(16) = "SIR_N"      '売上原価金額_売上外 
		mstr取得(17) = "IDO_O"      '数量_移動出  
		mstr取得(18) = "IDO_I"      '数量_移動入  
		mstr取得(19) = "FUR_O"      '数量_不良出  
		mstr取得(20) = "FUR_I"      '数量_不良入  
		mstr取得(21) = "BFUR_O"     '今回不良数量_出
		mstr取得(22) = "BFUR_I"     '今回不良数量_入
		mstr取得(23) = "URI"        '売価金額_内場所 
		mstr取得(24) = "URI_H"      '売価金額_内場所返品
		mstr取得(25) = "URI_N"      '売価金額_内場所売外
		mstr取得(26) = "URI_T"      '売価金額_内場所合計
		mstr取得(27) = "YOS_B"      '予算原価金額_売上分 
		mstr取得(28) = "YOS_S"      '予算原価金額_内移動分
		mstr取得(29) = "YOS_T"      '予算原価金額_返品  
		mstr取得(30) = "YOS_TEN"    '予算原価金額_外移動 
		mstr取得(31) = "TANA_A"     '棚卸原価金額_期中調整
		mstr取得(32) = "TANA_L"     '棚卸原価金額_棚卸差 
		mstr取得(33) = "HSIR"       '標準仕入原価金額_売上分
		mstr取得(34) = "HSIR_B"     '標準売上原価金額_売上分
		mstr取得(35) = "HIDO"       '標準移動原価金額_計
		mstr取得(36) = "HURI"       '標準仕入原価金額_含移動売
		mstr取得(37) = "HURI_N"     '標準仕入原価金額_含移動売_未来含む 
		mstr取得(38) = "YOS_BU"     '標準売上原価金額_売上分
		mstr取得(39) = "KYAKU"      '予算仕入売上原価金額_売上分
		mstr取得(40) = "     "     '（実績対比）
		mstr取得(41) = "TOT1"         '計1
		mstr取得(42) = "TOT2"         '計2
		mstr取得(43) = "TOT3"         '計3
		mstr取得(44) = "TOT4"         '計4
		mstr取得(45) = "TOT5"         '計5
		mstr取得(46) = "TOT6"         '計6
		mstr取得(47) = "TOT7"         '計7
		mstr取得(48) = "TOT8"         '計8
		mstr取得(49) = "TOT9"         '計9
		mstr取得(50) = "    "         '基本
		mstr取得(51) = "URIALL"       '売上売価 
		mstr取得(52) = "URIALL_S"     '売上売価_除消費税
		mstr取得(53) = "SIRALL"       '仕入 
		mstr取得(54) = "IDOALL"       '移動 
		mstr取得(55) = "TORI"         '取引
		mstr取得(56) = "EIGYO"        '営業経費
		mstr取得(57) = "KEIHI"        '経費 
		mstr取得(58) = "    "         '作成
		mstr取得(59) = "SIDO_IDO"     '移動数_棚卸前
		mstr取得(60) = "SIDO_FUR"     '移動数_不良入
		mstr取得(61) = "HIDO_IDO"     '標準仕入原価金額_棚卸前
		mstr取得(62) = "HIDO_FUR"     '仕入原価金額_棚卸前
		mstr取得(63) = "TANA_SA"      '棚卸差_売価金額 

		mstr取得(64) = "    "         '発注
		mstr取得(65) = "HACYU_SS"     '発注数_内場所返品
		mstr取得(66) = "HACYU_S"      '発注数_内場所確定
		mstr取得(67) = "MAIN"        'メイン
		mstr取得(68) = "TENPOJAN"    '企画 
		mstr取得(69) = "HINBAN"      '企画_品番
		mstr取得(C_取得) = "SYOHN"       '取得
	End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' MsgBox is modal, so the log entry, the cancel flag and the close all wait until the user
        ' dismisses the message.
        MsgBox("処理中断が宣言されました.")

        '新ログ
        gobjCommDB.psbログ出力("ユーザーキャンセルされました。")

        gblnCancel = True

        Me.Close()

    End Sub

    ''' <summary>
    ''' Resets every global run option and calls each parameter-table reset, so a new aggregation
    ''' starts without the previous run's ranges, flags, groups or free-selection lists.
    ''' </summary>
    Public Sub subPara_new()


        gblnTanaFlag = False            '棚在庫データ更新　TRUE:共有FALSE:単一
        gblnTanaJanFlag = False            '商品による棚卸処理　TRUE:共有ON:ON
        gblnCCD_To_KYAKU = True            '客=担当コード
        gblnAllTenpoOnly = False            '全店舗グループにより処理中はTRUE
        gintH_Type = 0            '日付区分 ( 0 -- 納期(NDATE) , 他 -- 入荷日(NDATE1) )
        gblnSIEndDate = False


        gintTanaTenpo = 0            '（商品による棚卸）
        gintTanaTNMTNO = 0            '（商品による棚卸）


        '基本群範囲に関する宣言
        sub基本Group_new()

        '基本群Where句（追加）に関する宣言
        sub基本Where_new()

        '項目Where句（追加）に関する宣言
        sub明細_new()

        '取得SQL項目に関する宣言
        sub取得_new()

        'ソート順に関する宣言
        subソート_new()

        'ヒントに関する宣言
        subヒント_new()

        ' subGroup_new and SubFree_new reset form fields rather than globals, so they also clear
        ' this form's own grouping and IN-list state.
        subGroup_new()

        SubFree_new()
        ' Empty strings are used for the text From/To bounds of item number, colour name and size
        ' name.
        gstrHINBANFrom = ""

        gstrHINBANTo = ""

        gstrCOLORNMFrom = ""
        gstrCOLORNMTo = ""
        gstrSIZENMFrom = ""
        gstrSIZENMTo = ""

        gblnKIKAKU_KMF = False
        gintKIKAKU_TENPO = 0
        gintKIKAKU_CD = 0

        gintSetDate = 0
        gblnDelete_Get = False

        gblnBumonZkubnNot2 = False

        gblnNEBIKI_Only = False

    End Sub
    ''' <summary>
    ''' The loop starts at 1, so element 0 of gPara基本 keeps whatever value it had.
    ''' </summary>
    Public Sub sub基本Group_new()

        For int基本 As Integer = 1 To C_基本
            gPara基本(int基本).intGroup = 99


        Next
    End Sub
    ''' <summary>
    ''' Clearing blnWhereFlag alone would turn the range off. The bounds are also zeroed so that no
    ''' stale range remains if the flag is set again without new bounds.
    ''' </summary>
    Public Sub sub基本Where_new()


        '基本群Where句（追加）に関する宣言
        For int基本 As Integer = 1 To C_基本
            gPara基本(int基本).blnWhereFlag = False
            gPara基本(int基本).lngFrom = 0
            gPara基本(int基本).lngTo = 0

        Next

    End Sub
    Public Sub sub明細_new()


        ' The bound C_明細 matches the item loop in subAllURIAGE_spr_Item, and the two must stay
        ' equal.
        For int明細 As Integer = 1 To C_明細
            gPara明細(int明細).blnGetFlag = False
        Next

    End Sub
    ''' <summary>
    ''' Clears the fetch flag and all nine intTotal41 to intTotal49 counters for each fetched item
    ''' from 1 to C_取得.
    ''' </summary>
    Public Sub sub取得_new()

        '取得SQL項目に関する宣言
        For int取得 As Integer = 1 To C_取得
            gPara取得(int取得).blnGetFlag = False
            gPara取得(int取得).intTotal41 = 0
            gPara取得(int取得).intTotal42 = 0
            gPara取得(int取得).intTotal43 = 0
            gPara取得(int取得).intTotal44 = 0
            gPara取得(int取得).intTotal45 = 0
            gPara取得(int取得).intTotal46 = 0
            gPara取得(int取得).intTotal47 = 0
            gPara取得(int取得).intTotal48 = 0
            gPara取得(int取得).intTotal49 = 0

        Next

    End Sub
    Public Sub subソート_new()


        'ソート順に関する宣言
        For intソート順 As Integer = 1 To C_ソート

            gParaソート(intソート順).blnSort_Flag = False
            gParaソート(intソート順).strSort_Name = ""
            gParaソート(intソート順).intSort_Type = 0

        Next

    End Sub
    Public Sub subヒント_new()

        'ヒントに関する宣言
        For intヒント As Integer = 1 To C_ヒント

            gParaヒント(intヒント).strHinto = ""

        Next

    End Sub
    ''' <summary>
    ''' Only slots 1 to 10 of mintGroup are zeroed, and the count marker mintGROUP_Max is set to -1.
    ''' </summary>
    Public Sub subGroup_new()
        For i As Integer = 1 To 10
            mintGroup(i) = 0
        Next
        mintGROUP_Max = -1
    End Sub

    ''' <summary>
    ''' Each free-selection list is emptied together with its count. SubWhereIn_TBSMK_Set loops from
    ''' 0 to count - 1, so a count of 0 makes that loop run zero times, and a count larger than the
    ''' array length would index past its end.
    ''' </summary>
    Public Sub SubFree_new()
        mblnTenpoFree = False
        mudtTENPO_SET = New Integer() {}
        mintTENPO_Free_MAX = 0

        mblnBumonFree = False
        mudtBUMON_SET = New Integer() {}
        mintBUMON_Free_MAX = 0

        mblnSiireFree = False
        mudtSIIRE_SET = New Integer() {}
        mintSIIRE_Free_MAX = 0

        mblnMakerFree = False
        mudtMAKER_SET = New Integer() {}
        mintMAKER_Free_MAX = 0

        mblnKisetuFree = False
        mudtKISETU_SET = New Integer() {}
        mintKISETU_Free_MAX = 0

        mblnHINBANFree = False
        mudtHINBAN_SET = New String() {}
        mintHINBAN_Free_MAX = 0

    End Sub

    ''' <summary>
    ''' Replaces the customer range bounds with the codes that mobjKMF returns from a CCD lookup.
    ''' This runs only when the customer WHERE flag is on, and it writes the result back into
    ''' gPara基本(C_顧客).
    ''' </summary>
    Private Sub sub顧客CCD_TO_CD()

        With gPara基本(C_顧客)
            If .blnWhereFlag = False Then
                Exit Sub
            End If

            Dim lngCCD_F As Long = .lngFrom
            Dim lngCCD_T As Long = .lngTo

            ' Inside this nested With, a leading dot refers to mobjKMF. That is why the fallbacks
            ' below name gPara基本(C_顧客) in full to reach the original bounds.
            With mobjKMF
                .mintKaisya = gintIni会社

                '顧客マスタKMF.KCD
                .sub顧客_Clear_All()
                .fncGetByCCD(lngCCD_F)
                lngCCD_F = .mudtKMF(0).mlngCD
                ' A looked-up code of 0 falls back to the original bound. For example, if From 100
                ' maps to 2005 and To 200 returns 0, the range becomes 2005 to 200.
                If lngCCD_F = 0 Then
                    lngCCD_F = gPara基本(C_顧客).lngFrom
                End If

                '顧客マスタKMF.KCD
                .sub顧客_Clear_All()
                .fncGetByCCD(lngCCD_T)
                lngCCD_T = .mudtKMF(0).mlngCD
                If lngCCD_T = 0 Then
                    lngCCD_T = gPara基本(C_顧客).lngTo
                End If
            End With

            ' The outer With is gPara基本(C_顧客) again here, so the converted bounds overwrite the
            ' range that later WHERE-building code reads.
            .lngFrom = lngCCD_F
            .lngTo = lngCCD_T

        End With

    End Sub
    ''' <summary>
    ''' Rebuilds all six IN-list fragments from scratch. A category whose free flag is off is left
    ''' as an empty string.
    ''' </summary>
    Private Sub SubWhereIn_TBSMK_Set()

        mstrWhereInTenpo = ""
        mstrWhereInBumon = ""
        mstrWhereInSiire = ""
        mstrWhereInMaker = ""
        mstrWhereInKisetu = ""
        mstrWhereInHINBAN = ""

        If mblnTenpoFree = True Then
            ' The list always starts with a literal 0, so it stays valid SQL even when the count
            ' is 0. For example, TENPO entries 5 and 12 give " IN ( 0 ,5,12 ) ". The "####0"
            ' format prints at least one digit and no separators.
            mstrWhereInTenpo = " IN ( 0 "

            For i As Integer = 0 To mintTENPO_Free_MAX - 1
                mstrWhereInTenpo = mstrWhereInTenpo & "," & Format(mudtTENPO_SET(i), "####0")
            Next

            mstrWhereInTenpo = mstrWhereInTenpo & " ) "
        End If
        If mblnBumonFree = True Then
            mstrWhereInBumon = " IN ( 0 "

            For i As Integer = 0 To mintBUMON_Free_MAX - 1
                mstrWhereInBumon = mstrWhereInBumon & "," & Format(mudtBUMON_SET(i), "####0")
            Next

            mstrWhereInBumon = mstrWhereInBumon & " ) "
        End If
        If mblnSiireFree = True Then
            mstrWhereInSiire = " IN ( 0 "

            For i As Integer = 0 To mintSIIRE_Free_MAX - 1
                mstrWhereInSiire = mstrWhereInSiire & "," & Format(mudtSIIRE_SET(i), "######0")
            Next

            mstrWhereInSiire = mstrWhereInSiire & " ) "
        End If
        If mblnMakerFree = True Then
            mstrWhereInMaker = " IN ( 0 "

            For i As Integer = 0 To mintMAKER_Free_MAX - 1
                mstrWhereInMaker = mstrWhereInMaker & "," & Format(mudtMAKER_SET(i), "########0")
            Next

            mstrWhereInMaker = mstrWhereInMaker & " ) "
        End If
        If mblnKisetuFree = True Then
            mstrWhereInKisetu = " IN ( 0 "

            For i As Integer = 0 To mintKISETU_Free_MAX - 1
                mstrWhereInKisetu = mstrWhereInKisetu & "," & Format(mudtKISETU_SET(i), "#0")
            Next

            mstrWhereInKisetu = mstrWhereInKisetu & " ) "
        End If
        If mblnHINBANFree = True Then
            ' Item numbers are text, so the list is quoted and seeded with '0' rather than a bare
            ' 0.
            mstrWhereInHINBAN = " IN ( '0' "

            For i As Integer = 0 To mintHINBAN_Free_MAX - 1
                ' Appending "" turns a Nothing element into an empty string, and each single quote
                ' is doubled so the value stays inside its SQL literal.
                mstrWhereInHINBAN = mstrWhereInHINBAN & ",'" & Replace(mudtHINBAN_SET(i) & "", "'", "''") & "'"
            Next

            mstrWhereInHINBAN = mstrWhereInHINBAN & " ) "
        End If

    End Sub
    ''' <summary>
    ''' Every TANAKAN helper sets mstrSQL_From5 and mstrSQL_Where5 by assignment, so at most one of
    ''' them is in effect per query, and the last one called wins. This helper adds an inline view T
    ''' of store/department pairs with TYOU = 1 for this company, store and terminal, and joins
    ''' alias A on both columns.
    ''' </summary>
    Private Sub Sub部門条件追加()
        mstrSQL_From5 = "  ,( SELECT NVL(S.TTENPO,0) AS TKTENPO , NVL(S.TBUMON,0) AS TKBUMON "
        mstrSQL_From5 = mstrSQL_From5 & "    FROM TANAKAN S "
        mstrSQL_From5 = mstrSQL_From5 & "   WHERE S.KAISYA = " & gintIni会社
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TENPO  = " & gintIni店舗
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TNMTNO = " & gintIni端末
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TYOU   = 1 "
        mstrSQL_From5 = mstrSQL_From5 & " ) T "

        mstrSQL_Where5 = "  AND A.TENPO  = T.TKTENPO "
        mstrSQL_Where5 = mstrSQL_Where5 & " AND A.BUMON  = T.TKBUMON "
    End Sub
    ''' <summary>
    ''' This variant starts its fragment with WHERE and joins alias Y. It suits an outer query that
    ''' has no WHERE yet and whose table is aliased Y.
    ''' </summary>
    Private Sub Sub部門条件追加_A()
        mstrSQL_From5 = "  ,( SELECT NVL(S.TTENPO,0) AS TKTENPO , NVL(S.TBUMON,0) AS TKBUMON "
        mstrSQL_From5 = mstrSQL_From5 & "    FROM TANAKAN S "
        mstrSQL_From5 = mstrSQL_From5 & "   WHERE S.KAISYA = " & gintIni会社
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TENPO  = " & gintIni店舗
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TNMTNO = " & gintIni端末
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TYOU   = 1 "
        mstrSQL_From5 = mstrSQL_From5 & " ) T "

        mstrSQL_Where5 = "  WHERE Y.TENPO  = T.TKTENPO "
        mstrSQL_Where5 = mstrSQL_Where5 & "   AND Y.BUMON  = T.TKBUMON "
    End Sub
    ''' <summary>
    ''' This variant matches the department through A.CD instead of A.BUMON.
    ''' </summary>
    Private Sub Sub部門条件追加_予算()
        mstrSQL_From5 = "  ,( SELECT NVL(S.TTENPO,0) AS TKTENPO , NVL(S.TBUMON,0) AS TKBUMON "
        mstrSQL_From5 = mstrSQL_From5 & "    FROM TANAKAN S "
        mstrSQL_From5 = mstrSQL_From5 & "   WHERE S.KAISYA = " & gintIni会社
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TENPO  = " & gintIni店舗
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TNMTNO = " & gintIni端末
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TYOU   = 1 "
        mstrSQL_From5 = mstrSQL_From5 & " ) T "

        mstrSQL_Where5 = "  AND A.TENPO  = T.TKTENPO "
        mstrSQL_Where5 = mstrSQL_Where5 & " AND A.CD     = T.TKBUMON "
    End Sub
    ''' <summary>
    ''' This is the product version of the join: it uses TJAN in the inline view and matches A.JAN.
    ''' </summary>
    Private Sub Sub商品条件追加()
        mstrSQL_From5 = "  ,( SELECT NVL(S.TTENPO,0) AS TKTENPO , NVL(S.TJAN,0) AS TKJAN "
        mstrSQL_From5 = mstrSQL_From5 & "    FROM TANAKAN S "
        mstrSQL_From5 = mstrSQL_From5 & "   WHERE S.KAISYA = " & gintIni会社
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TENPO  = " & gintIni店舗
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TNMTNO = " & gintIni端末
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TYOU   = 1 "
        mstrSQL_From5 = mstrSQL_From5 & " ) T "

        mstrSQL_Where5 = "  AND A.TENPO  = T.TKTENPO "
        mstrSQL_Where5 = mstrSQL_Where5 & " AND A.JAN    = T.TKJAN   "
    End Sub

    ''' <summary>
    ''' This variant matches A.CD against the view's JAN.
    ''' </summary>
    Private Sub Sub商品条件追加_SYOHN()
        mstrSQL_From5 = "  ,( SELECT NVL(S.TTENPO,0) AS TKTENPO , NVL(S.TJAN,0) AS TKJAN "
        mstrSQL_From5 = mstrSQL_From5 & "    FROM TANAKAN S "
        mstrSQL_From5 = mstrSQL_From5 & "   WHERE S.KAISYA = " & gintIni会社
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TENPO  = " & gintIni店舗
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TNMTNO = " & gintIni端末
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TYOU   = 1 "
        mstrSQL_From5 = mstrSQL_From5 & " ) T "

        ' The store match is added only when gblnAllTenpoOnly is False.
        If gblnAllTenpoOnly = False Then
            mstrSQL_Where5 = "  AND A.TENPO  = T.TKTENPO "
        End If
        mstrSQL_Where5 = mstrSQL_Where5 & " AND A.CD     = T.TKJAN   "
    End Sub
    ''' <summary>
    ''' Adds an inline view P of customer codes from KIKATR for the campaign store and code held in
    ''' gintKIKAKU_TENPO and gintKIKAKU_CD with KUBN = 1, and restricts A.KYAKU to those codes.
    ''' </summary>
    Private Sub Sub企画顧客条件追加()
        mstrSQL_From5 = "  ,( SELECT NVL(O.CODE,0) AS OKYAKU "
        mstrSQL_From5 = mstrSQL_From5 & "    FROM KIKATR  O "
        mstrSQL_From5 = mstrSQL_From5 & "   WHERE O.KAISYA = " & gintIni会社
        mstrSQL_From5 = mstrSQL_From5 & "     AND O.TENPO  = " & gintKIKAKU_TENPO
        mstrSQL_From5 = mstrSQL_From5 & "     AND O.CD     = " & gintKIKAKU_CD
        mstrSQL_From5 = mstrSQL_From5 & "     AND O.KUBN   = 1 "
        mstrSQL_From5 = mstrSQL_From5 & " ) P "

        mstrSQL_Where5 = "  AND A.KYAKU  = P.OKYAKU "
    End Sub

    ''' <summary>
    ''' This is the product join with a leading WHERE on alias Y, paired with Sub部門条件追加_A.
    ''' </summary>
    Private Sub Sub商品条件追加_A()
        mstrSQL_From5 = "  ,( SELECT NVL(S.TTENPO,0) AS TKTENPO , NVL(S.TJAN,0) AS TKJAN "
        mstrSQL_From5 = mstrSQL_From5 & "    FROM TANAKAN S "
        mstrSQL_From5 = mstrSQL_From5 & "   WHERE S.KAISYA = " & gintIni会社
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TENPO  = " & gintIni店舗
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TNMTNO = " & gintIni端末
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TYOU   = 1 "
        mstrSQL_From5 = mstrSQL_From5 & " ) T "

        mstrSQL_Where5 = "  WHERE Y.TENPO  = T.TKTENPO "
        mstrSQL_Where5 = mstrSQL_Where5 & "   AND Y.JAN    = T.TKJAN   "
    End Sub
    ''' <summary>
    ''' This stocktake variant selects TANAKAN rows with TANA = 1 instead of TYOU = 1.
    ''' </summary>
    Private Sub sub部門条件追加_棚卸()
        mstrSQL_From5 = "  ,( SELECT NVL(S.TTENPO,0) AS TKTENPO , NVL(S.TBUMON,0) AS TKBUMON "
        mstrSQL_From5 = mstrSQL_From5 & "    FROM TANAKAN S "
        mstrSQL_From5 = mstrSQL_From5 & "   WHERE S.KAISYA = " & gintIni会社
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TENPO  = " & gintIni店舗
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TNMTNO = " & gintIni端末
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TANA   = 1 "
        mstrSQL_From5 = mstrSQL_From5 & " ) T "

        mstrSQL_Where5 = "  AND A.TENPO  = T.TKTENPO "
        mstrSQL_Where5 = mstrSQL_Where5 & " AND A.BUMON  = T.TKBUMON "
    End Sub

    ''' <summary>
    ''' This is the product version of the stocktake join, with TANA = 1 and a match on A.JAN.
    ''' </summary>
    Private Sub Sub商品条件追加_棚卸()
        mstrSQL_From5 = "  ,( SELECT NVL(S.TTENPO,0) AS TKTENPO , NVL(S.TJAN,0) AS TKJAN "
        mstrSQL_From5 = mstrSQL_From5 & "    FROM TANAKAN S "
        mstrSQL_From5 = mstrSQL_From5 & "   WHERE S.KAISYA = " & gintIni会社
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TENPO  = " & gintIni店舗
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TNMTNO = " & gintIni端末
        mstrSQL_From5 = mstrSQL_From5 & "     AND S.TANA   = 1 "
        mstrSQL_From5 = mstrSQL_From5 & " ) T "

        mstrSQL_Where5 = "  AND A.TENPO  = T.TKTENPO "
        mstrSQL_Where5 = mstrSQL_Where5 & " AND A.JAN    = T.TKJAN   "
    End Sub


    ''' <summary>
    ''' Builds the sales query over URTZM into mstrSQL. The hint in slot 4 goes right after SELECT,
    ''' rows with a non-zero DELDATE are dropped, and the optional TANAKAN join is chosen.
    ''' subURIAGE_基本, the item builder and subURIAGE_Where then fill the remaining fragments.
    ''' </summary>
    Private Sub subMake_SQL_AllURIAGE_Spr(ByVal int取得 As Integer)

        'SQL文の作成
        mstrSQL = ""

        mstrSQL_Head = " SELECT "
        'ヒントの処理
        mstrSQL_Head = mstrSQL_Head & gParaヒント(4).strHinto

        mstrSQL_Item = ""

        mstrSQL_From = " FROM  URTZM A  "
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "
        ' gblnKaisya_FT switches from the single configured company to the range from gintKaisya_S
        ' to gintKaisya_E, with both ends included by BETWEEN.
        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If

        mstrSQL_Group = ""

        'クリアー
        subTable_Chk_Clear()

        '2010.11.30 キャンセル仕様対応 START-------------------------------------------------------------------
        mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "
        '2010.11.30 キャンセル仕様対応 END---------------------------------------------------------------------
        If gintBaraType = 0 Then
            ' gintBaraType 0 admits MKUBN 0 and 1. Any other value admits 0 and 2, so MKUBN 0 is
            ' included in both cases.
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
        End If

        ' The TANAKAN fragments are cleared first so that a join from an earlier build cannot leak
        ' in. gblnTanaFlag is checked before gblnTanaJanFlag, so the department join wins when
        ' both flags are set.
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""
        If gblnTanaFlag = True Then
            Call Sub部門条件追加()
        ElseIf gblnTanaJanFlag = True Then
            Call Sub商品条件追加()
        End If

        '基本群関数
        Call subURIAGE_基本()

        '項目の決定
        Call subAllURIAGE_spr_Item(int取得)

        'Where句
        Call subURIAGE_Where()

        'SQL文完成
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

    End Sub
    ''' <summary>
    ''' Appends one SUM column to mstrSQL_Item for each detail index whose flag is on, using int取得
    ''' to pick the alias prefix. Flags for indexes other than 1 to 4 and 13 to 16 add nothing here.
    ''' </summary>
    Private Sub subAllURIAGE_spr_Item(ByVal int取得 As Integer)

        'SQL関数に取得項目を記入
        Dim str取得 As String
        str取得 = mstr取得(int取得)

        For int計算項目 As Integer = 1 To C_明細
            If gPara明細(int計算項目).blnGetFlag = True Then
                Dim strName As String
                ' The alias joins the fetched-item prefix to the detail suffix, e.g. mstr取得(11)
                ' "SURI" with "_KOSU" gives SURI_KOSU.
                strName = str取得 & mstr明細(int計算項目)
                ' Each fragment begins with a comma, so it has to follow a column already in the
                ' select list.
                Select Case int計算項目
                    Case 1    '個数

                        ' Cases 1 to 4 sum only rows with TOKUBAI = 0, and NVL treats NULL as 0.
                        ' For example, if a TOKUBAI 0 row has KOSU 3 and a TOKUBAI 1 row has KOSU
                        ' 2, the result is 3.
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(DECODE(A.TOKUBAI,0 ,NVL(A.KOSU   ,0 ),0)) AS " & strName
                    Case 2    '金額(売上

                        mstrSQL_Item = mstrSQL_Item & " ,SUM(DECODE(A.TOKUBAI,0 ,NVL(A.DKEI   ,0 ),0)) AS " & strName
                    Case 3    '売上計

                        mstrSQL_Item = mstrSQL_Item & " ,SUM(DECODE(A.TOKUBAI,0 ,NVL(A.UKEI   ,0 ),0)) AS " & strName
                    Case 4    '売上粗利計

                        mstrSQL_Item = mstrSQL_Item & " ,SUM(DECODE(A.TOKUBAI,0 ,NVL(A.URKEI  ,0 ),0)) AS " & strName
                    Case 13    '数量_特売

                        ' Cases 13 to 16 reverse the DECODE and sum only rows with a non-zero
                        ' TOKUBAI. The same two rows give 2 here, so cases 1 and 13 together add
                        ' up to the full KOSU of 5.
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(DECODE(A.TOKUBAI,0 ,0,NVL(A.KOSU   ,0 ))) AS " & strName
                    Case 14    '金額(売上   _特売  

                        mstrSQL_Item = mstrSQL_Item & " ,SUM(DECODE(A.TOKUBAI,0 ,0,NVL(A.DKEI   ,0 ))) AS " & strName
                    Case 15    '売上計_特売

                        mstrSQL_Item = mstrSQL_Item & " ,SUM(DECODE(A.TOKUBAI,0 ,0,NVL(A.UKEI   ,0 ))) AS " & strName
                    Case 16    '売上粗利計_特売

                        mstrSQL_Item = mstrSQL_Item & " ,SUM(DECODE(A.TOKUBAI,0 ,0,NVL(A.URKEI  ,0 ))) AS " & strName
                End Select

            End If

        Next int計算項目
    End Sub

    ''' <summary>
    ''' This is the purchase version of the builder. It reads SITZM, uses hint slot 6, and calls the
    ''' SIIRE base, item and WHERE routines, while keeping the same fragment order and TANAKAN
    ''' choice as the sales builder.
    ''' </summary>
    Private Sub subMake_SQL_AllSIIRE(ByVal int取得 As Integer)
        'SQL文の作成
        mstrSQL = ""

        mstrSQL_Head = " SELECT "

        'ヒントの処理
        mstrSQL_Head = mstrSQL_Head & gParaヒント(6).strHinto

        mstrSQL_Item = ""

        mstrSQL_From = " FROM  SITZM A "
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "
        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If

        mstrSQL_Group = ""


        'クリアー
        subTable_Chk_Clear()

        ' KUBN 3 and 4 are admitted here as well as the four codes in the sales query.
        mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 , 3 , 4) "                   'A.COUNTCODE --> FROMで処理する。
        If gintBaraType = 0 Then
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
        End If

        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""
        If gblnTanaFlag = True Then
            Call Sub部門条件追加()
        ElseIf gblnTanaJanFlag = True Then
            Call Sub商品条件追加()
        End If

        '基本群関数
        Call subSIIRE_基本()

        '項目の決定
        Call subAllSIIRE_Item(int取得)

        'Where句
        Call subSIIRE_Where()

        'SQL文完成
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

    End Sub

End Class
