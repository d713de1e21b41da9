' Appends Oracle filter conditions to the form-level string mstrSQL_Where, one for each criterion
' in gPara基本 whose blnWhereFlag is set. Most criteria share one pattern: equal bounds give an
' equality test, bounds that span the whole code range add nothing, and any other bounds give a
' BETWEEN. Some criteria can instead take a free-selection string, and the text criteria read
' global From/To strings. When a condition needs a column outside alias A, the matching join
' helper is called first, guarded by a blnTable flag. The routine only appends, so the caller must
' prepare the WHERE text and the join state beforehand.
Imports clsCommDB
Imports clsZAIDY
Imports clsKMF
Imports clsSNAME

Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each fragment starts with "  AND  ", so the text only forms valid SQL after a WHERE that
    ''' already holds at least one condition. Conditions are appended in item-number order, then the
    ''' department ZKUBN filter goes last.
    ''' </summary>
    Private Sub subSIIRE_Where()

        ' Item number, used both as the index into gPara基本 and as the Select Case key, so item n
        ' always maps to the same column.
        Dim iCnt As Integer

        ' The array is read from index 1 up to C_基本. An index with no Case below, such as 38 or 40
        ' to 43, adds nothing even when flagged.
        For iCnt = 1 To C_基本
            With gPara基本(iCnt)
                ' Items without the flag are left out entirely, so an unflagged item never adds a
                ' join or a condition.
                If .blnWhereFlag = True Then        'WHERE項目
                    Select Case iCnt
                        ' The equality test runs before the full-range test. So From = To = 0
                        ' still gives "= 0" rather than being skipped as an open range.
                        Case 1                                          '日付
                            '20170320↓
                            If .lngFrom = .lngTo Then
                                ' Numbers are concatenated without quotes, so the column compares
                                ' as a number. For example, From = To = 20170320 gives "  AND
                                ' A.DDATE = 20170320".
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE = " & .lngFrom

                            Else
                                '20170320↑
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    ' Worked example: From 20170101 and To 20171231 append "  AND
                                    ' A.DDATE BETWEEN 20170101 AND 20171231". From 0 with To
                                    ' 99999999 or more appends nothing, because that counts as no
                                    ' date limit.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' Flagged items with an empty Case, such as this one, add no condition in
                        ' this routine.
                        Case 2                                          '日付(合計)
                        Case 3                                          '店
                            '店フリーが True のとき
                            If mblnTenpoFree = True Then
                                ' The free-selection string is placed straight after the column
                                ' name with no operator, so it must carry its own operator and
                                ' values, for example an IN list.
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo
                            Else
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    ' Equal bounds win over the free-selection check only when
                                    ' free selection is off; with mblnTenpoFree True the bounds
                                    ' are ignored.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & .lngFrom
                                Else
                                    '20170320↑
                                    '店選択がマスタ登録全店のとき
                                    If .lngFrom = 0 And .lngTo >= 99999 Then
                                    Else
                                        ' Any upper bound of 99999 or more, with a lower bound of
                                        ' 0, counts as all stores, so an upper bound above the
                                        ' sentinel also adds nothing.
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                        ' Here the full-range test comes first, so no join is added when the group
                        ' range is open.
                        Case 4                                          '分類グループ
                            ' The group column lives in the table joined under alias C, which is
                            ' reached through the department join, so both helpers are called in
                            ' this order when their flags are False.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                '追加テーブル
                                If blnTable(1) = False Then Call subBUMON_Add() ' 結合テーブル追加
                                ' The flag test keeps a helper from running again once its flag is
                                ' True, so several items that need the same table do not add it
                                ' twice.
                                If blnTable(2) = False Then Call subBUNRI_Add() ' 結合テーブル追加
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    ' NVL turns a NULL group into 0, so rows with no group value
                                    ' match a range that starts at 0. For example, 0 to 5 keeps
                                    ' them, while 1 to 5 drops them.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) = " & .lngFrom
                                Else
                                    '20170320↑
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' The department group is read from alias B, so only the department join
                        ' is needed.
                        Case 5                                          '部門グループ
                            ' Values 0 to 9999 or more count as every group and add neither join
                            ' nor condition.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                '追加テーブル
                                If blnTable(1) = False Then Call subBUMON_Add() ' 結合テーブル追加
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    ' Example: From = To = 3 gives "  AND  NVL(B.GRUP , 0 ) = 3",
                                    ' so rows whose B.GRUP is NULL do not match.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) = " & .lngFrom
                                Else
                                    '20170320↑
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' This item follows the same three-way rule as the store item: free
                        ' selection, single code, or a bounded range.
                        Case 6                                          '部門
                            '部門フリーが True のとき
                            If mblnBumonFree = True Then
                                ' mstrWhereInBumon must hold a full operator clause, because only
                                ' the column name comes before it.
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON " & mstrWhereInBumon
                            Else
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON = " & .lngFrom
                                Else
                                    '20170320↑
                                    '部門選択がマスタ登録全店のとき
                                    If .lngFrom = 0 And .lngTo >= 9999 Then
                                    Else
                                        ' Example: From 100 and To 199 give "  AND  A.BUMON
                                        ' BETWEEN 100 AND 199". From 0 with To 9999 or more adds
                                        ' nothing.
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                        ' Supplier filtering works on A.SIIRE directly, so no join is needed.
                        Case 7                                          '仕入先
                            '仕入先フリーが True のとき
                            If mblnSiireFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE " & mstrWhereInSiire
                            Else
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    ' A single supplier code gives an equality test rather than a
                                    ' one-value BETWEEN.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE = " & .lngFrom
                                Else
                                    '20170320↑
                                    '仕入先選択がマスタ登録全店のとき
                                    If .lngFrom = 0 And .lngTo >= 999999 Then
                                    Else
                                        ' The open-range sentinel for suppliers is six digits,
                                        ' 999999. An upper bound at or above it with a lower bound
                                        ' of 0 skips the condition.
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                        ' Maker codes use a nine-digit sentinel, 999999999, for the open range.
                        Case 8                                          'メーカー
                            'メーカーフリーが True のとき
                            If mblnMakerFree = True Then
                                ' When mblnMakerFree is True, the From/To bounds of this item are
                                ' not used.
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER " & mstrWhereInMaker
                            Else
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER = " & .lngFrom
                                Else
                                    '20170320↑
                                    'メーカー選択がマスタ登録全店のとき
                                    If .lngFrom = 0 And .lngTo >= 999999999 Then
                                    Else
                                        ' Example: From 1 and To 500 append "  AND  A.MAKER
                                        ' BETWEEN 1 AND 500".
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                        ' The join for alias D is requested before the bounds are checked, so it
                        ' is added even when the range turns out to be open and no condition
                        ' follows.
                        Case 9                                          '分類
                            '追加テーブル
                            If blnTable(3) = False Then Call subSYOHN_Add() ' 結合テーブル追加
                            '20170320↓
                            If .lngFrom = .lngTo Then
                                ' NVL maps a missing class to 0. From = To = 0 therefore selects
                                ' rows whose class is NULL or 0.
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) = " & .lngFrom
                            Else
                                '20170320↑
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    ' The range 0 to 99999999 or more counts as every class.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' The JAN code is compared as a number, with a thirteen-digit open-range
                        ' sentinel.
                        Case 10                                         'JANCD
                            '20170320↓
                            If .lngFrom = .lngTo Then
                                ' Without quotes the value is a numeric literal, so leading zeros
                                ' in a code are not part of the comparison.
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   = " & .lngFrom
                            Else
                                '20170320↑
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                Else
                                    ' Example: From 4900000000000 and To 4999999999999 append a
                                    ' BETWEEN on A.JAN with those two numbers.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' This item's condition is written against A.TANTO, using the same
                        ' thirteen-digit open-range sentinel.
                        Case 11                                         'INSCD
                            '20170320↓
                            If .lngFrom = .lngTo Then
                                ' Equal bounds give a direct equality on A.TANTO.
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO = " & .lngFrom
                            Else
                                '20170320↑
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' Items 12 and 13 add nothing here even when flagged.
                        Case 12                                         '商品名（品名）
                        Case 13                                         '商品名略（品名略）
                        Case 14                                         '祝日区分
                            ' Holiday codes treat 0 to 99 or more as the open range. The join is
                            ' only added when a real condition follows.
                            If .lngFrom = 0 And .lngTo >= 99 Then
                            Else
                                '追加テーブル
                                If blnTable(3) = False Then Call subSYOHN_Add() ' 結合テーブル追加
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    ' A NULL SYUKYU is read as 0, so 0 selects rows without a
                                    ' value as well as rows with value 0.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SYUKYU , 0) = " & .lngFrom
                                Else
                                    '20170320↑
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SYUKYU , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' Report codes come from alias D, so the alias D join must exist first.
                        Case 15                                         'レポート
                            ' Values 0 to 9999 or more add neither the join nor the condition.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                '追加テーブル
                                If blnTable(3) = False Then Call subSYOHN_Add() ' 結合テーブル追加
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    ' Example: From = To = 12 gives "  AND  NVL(D.REPOT, 0 ) =
                                    ' 12".
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT, 0 ) = " & .lngFrom
                                Else
                                    '20170320↑
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 16                                         '棚番
                            ' Shelf numbers use an eight-digit sentinel. Any narrower range joins
                            ' alias D and filters on D.TANABAN.
                            If .lngFrom = 0 And .lngTo >= 99999999 Then
                            Else
                                '追加テーブル
                                If blnTable(3) = False Then Call subSYOHN_Add() ' 結合テーブル追加
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    ' NVL makes a missing shelf number match a range or value of
                                    ' 0.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) = " & .lngFrom
                                Else
                                    '20170320↑
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' Items 17, 18 and 20 to 25 have no condition here, so flagging them only
                        ' affects other parts of the query.
                        Case 17                                         'カラー名（色名）
                        Case 18                                         'サイズ名
                        ' This code is one digit wide, so 0 to 9 or more is the open range.
                        Case 19                                         '取引区分
                            '取引区分のとき
                            '20170320↓
                            If .lngFrom = .lngTo Then
                                ' Example: From = To = 1 gives "  AND  A.ITAK = 1".
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.ITAK = " & .lngFrom
                            Else
                                '20170320↑
                                If .lngFrom = 0 And .lngTo >= 9 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.ITAK BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 20                                         '適用
                        Case 21                                         '適用NO
                        Case 22                                         '伝票番号
                        Case 23                                         '行番号
                        Case 24                                         '金額
                        Case 25                                         '在庫数
                        ' Part numbers are text, so this item reads gstrHINBANFrom and
                        ' gstrHINBANTo and ignores the numeric bounds of gPara基本.
                        Case 26                                         '品番
                            '20170320↓
                            If gstrHINBANFrom = gstrHINBANTo Then
                                ' Each single quote is doubled so the value stays inside one SQL
                                ' string literal. For example, AB'C becomes 'AB''C'.
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.HINBAN = '" & Replace(gstrHINBANFrom, "'", "''") & "'"
                            Else
                                '20170320↑
                                If gstrHINBANFrom = " " And gstrHINBANTo = "zzzzzzzzzzzzzzz" Then
                                Else
                                    ' The open range is a single space through fifteen z
                                    ' characters. Any other pair gives a quoted BETWEEN, which
                                    ' compares by string order, not by number.
                                    mstrSQL_Where = mstrSQL_Where & " AND  A.HINBAN  " & _
                                                            "BETWEEN '" & Replace(gstrHINBANFrom, "'", "''") & "' AND '" & Replace(gstrHINBANTo, "'", "''") & "'"
                                End If
                            End If
                        ' Colour numbers use a four-digit open-range sentinel.
                        Case 27                                         'カラーNO
                            '20170320↓
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO = " & .lngFrom
                            Else
                                '20170320↑
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                Else
                                    ' Example: From 10 and To 20 append "  AND  A.COLONO BETWEEN
                                    ' 10 AND 20".
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' Size numbers follow the same rule and sentinel as colour numbers.
                        Case 28                                         'サイズNO
                            '20170320↓
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO = " & .lngFrom
                            Else
                                '20170320↑
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' Season can come from free selection, like store, department, supplier
                        ' and maker.
                        Case 29                             '季節
                            '季節フリーが True のとき
                            If mblnKisetuFree = True Then
                                ' mstrWhereInKisetu is appended after the column name, so it must
                                ' supply its own operator.
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
                            Else
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & .lngFrom
                                Else
                                    '20170320↑
                                    If .lngFrom = 0 And .lngTo >= 9999 Then
                                    Else
                                        ' Example: From 1 and To 4 append "  AND  A.KISETU BETWEEN
                                        ' 1 AND 4". From 0 with To 9999 or more adds nothing.
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                        Case 30                                         'F　項　表示
                            ' HINKUBN2 on alias D is filtered only when the range is narrower than
                            ' 0 to 99.
                            If .lngFrom = 0 And .lngTo >= 99 Then
                            Else
                                '追加テーブル
                                If blnTable(3) = False Then Call subSYOHN_Add() ' 結合テーブル追加
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    ' The join is added inside this branch, so an open range
                                    ' leaves the join list unchanged.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.HINKUBN2, 0 ) = " & .lngFrom
                                Else
                                    '20170320↑
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.HINKUBN2, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' CYOUAI is compared on table A with a six-digit open-range sentinel.
                        Case 31                                         '帳合
                            '20170320↓
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.CYOUAI = " & .lngFrom
                            Else
                                '20170320↑
                                If .lngFrom = 0 And .lngTo >= 999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.CYOUAI BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' The colour-name bounds are trimmed before each comparison, so padded and
                        ' unpadded values count as equal.
                        Case 32                                         '色名
                            '20170320↓
                            If gstrCOLORNMFrom.Trim = gstrCOLORNMTo.Trim Then
                                ' Trimmed equal bounds give an exact quoted match on A.COLOR, with
                                ' quotes doubled.
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.COLOR = '" & Replace(gstrCOLORNMFrom.Trim, "'", "''") & "'"
                            Else
                                '20170320↑
                                If gstrCOLORNMFrom.Trim = "" And gstrCOLORNMTo.Trim = "zzzzzzzzzz" Then
                                Else
                                    ' The trimmed values are used here with quotes doubled, as in
                                    ' item 26.
                                    ' PadRight(1) makes a blank lower bound one space, as subMain_Syori does for HINBAN:
                                    ' Oracle reads '' as NULL, and BETWEEN NULL matches no row.
                                    mstrSQL_Where = mstrSQL_Where & " AND  A.COLOR  " & _
                                                            "BETWEEN '" & Replace(gstrCOLORNMFrom.Trim.PadRight(1), "'", "''") & "' AND '" & Replace(gstrCOLORNMTo.Trim, "'", "''") & "'"
                                End If
                            End If
                        ' Size names follow the colour-name rules: trimmed comparison, blank
                        ' through ten z characters as the open range, and doubled quotes.
                        Case 33                                         'サイズ名
                            '20170320↓
                            If gstrSIZENMFrom.Trim = gstrSIZENMTo.Trim Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SSIZE = '" & Replace(gstrSIZENMFrom.Trim, "'", "''") & "'"
                            Else
                                '20170320↑
                                If gstrSIZENMFrom.Trim = "" And gstrSIZENMTo.Trim = "zzzzzzzzzz" Then
                                Else
                                    ' The lower bound is padded to at least one character, as in
                                    ' the colour-name range above.
                                    mstrSQL_Where = mstrSQL_Where & " AND  A.SSIZE  " & _
                                                            "BETWEEN '" & Replace(gstrSIZENMFrom.Trim.PadRight(1), "'", "''") & "' AND '" & Replace(gstrSIZENMTo.Trim, "'", "''") & "'"
                                End If
                            End If
                        ' The join for alias D is added before the bounds are checked, so it is
                        ' present even when no condition is appended.
                        Case 34                                         '商品担当者
                            '追加テーブル
                            If blnTable(3) = False Then Call subSYOHN_Add() ' 結合テーブル追加
                            ' Unlike most items here, this one has no date markers but follows the
                            ' same equality, open-range, BETWEEN order.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) = " & .lngFrom
                            Else
                                ' The thirteen-digit sentinel with a lower bound of 0 means no
                                ' staff limit.
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' This date comes from alias D. NVL makes rows without a date count as 0,
                        ' so they are excluded by any range above 0.
                        Case 35                                         '日付(荷物の動き)
                            '追加テーブル
                            If blnTable(3) = False Then Call subSYOHN_Add() ' 結合テーブル追加
                            '20170320↓
                            If .lngFrom = .lngTo Then
                                ' Example: From = To = 20170401 keeps only rows whose D.SSDATE is
                                ' exactly 20170401.
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) = " & .lngFrom
                            Else
                                '20170320↑
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' Store groups come from alias I, reached through the store join, which is
                        ' requested only when a condition will follow.
                        Case 36                                         '店グループ
                            ' Values 0 to 999 or more count as every store group.
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                '追加テーブル
                                If blnTable(7) = False Then Call subTENPO_ADD() ' 結合テーブル追加
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    ' A store with no group value reads as 0 through NVL.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & .lngFrom
                                Else
                                    '20170320↑
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 37                             '業態コード
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                '追加テーブル
                                If blnTable(7) = False Then Call subTENPO_ADD() ' 結合テーブル追加
                                '20170320↓
                                If .lngFrom = .lngTo Then
                                    ' Example: From = To = 2 gives "  AND  NVL(I.GYOUTAICD, 0 ) =
                                    ' 2".
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & .lngFrom
                                Else
                                    '20170320↑
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' This item writes the same A.DDATE condition as item 1. If both are
                        ' flagged, both conditions are appended and a row must satisfy both.
                        Case 39                             '日付(納品日)
                            '20170320↓
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE = " & .lngFrom
                            Else
                                '20170320↑
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' Calendar dates are read from alias D.KDATE, and the join is added
                        ' whatever the bounds.
                        Case 44                             'カレンダー
                            '追加テーブル
                            If blnTable(3) = False Then Call subSYOHN_Add() ' 結合テーブル追加
                            '20170320↓
                            If .lngFrom = .lngTo Then
                                ' Rows with no KDATE compare as 0, so they never match a real date
                                ' value.
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.KDATE , 0 ) = " & .lngFrom
                            Else
                                '20170320↑
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.KDATE , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' Pack quantity is read from alias D, and the join is added before the
                        ' bounds are checked.
                        Case 45                             '入数
                            '追加テーブル
                            If blnTable(3) = False Then Call subSYOHN_Add() ' 結合テーブル追加
                            '20170320↓
                            If .lngFrom = .lngTo Then
                                ' Example: From = To = 12 keeps rows whose D.IRISUU is 12. A NULL
                                ' quantity counts as 0.
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.IRISUU , 0 ) = " & .lngFrom
                            Else
                                '20170320↑
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    ' The range 0 to 99999999 or more adds no quantity condition.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.IRISUU , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                    End Select
                End If
            End With
        Next

        '$$$S_2014_01_01
        'IF部門データのZKUBNの扱い
        If gblnBumonZkubnNot2 = True Then
            ' This runs after the loop, so the department join is added here if no earlier item
            ' requested it.
            If blnTable(1) = False Then Call subBUMON_Add() ' 結合テーブル追加
            ' NVL turns a NULL ZKUBN into 0, so only rows whose value is exactly 2 are removed;
            ' rows with no department match stay.
            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.ZKUBN , 0 ) !=  2 "
        End If
        '$$$E_2014_01_01


    End Sub


End Class
