' Builds Oracle SQL text for a store-and-product query by appending fragments to the form's shared
' string fields (mstrSQL_Head, mstrSQL_From, mstrSQL_From0, mstrSQL_From1, mstrSQL_Where and
' others). subMake_SQL_Tenpo_SYOHN starts a grouped SELECT over SYOHN under alias A and assembles
' the final statement. subTANALast_Where turns each flagged gPara基本 entry into an AND condition on
' alias Y, calling the three _Add helpers whenever a condition needs a lookup table. The blnTable
' flags record which lookup tables are already joined, so each table is added at most once per
' build. Order matters: the WHERE keyword must already be in mstrSQL_Where, and BUMON must be
' joined before BUNRI.
Option Strict Off
Option Explicit On

Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form


    '2:BUMON B ,BUNRI C  12:BUMON X ,BUNRI R

    '---------------------------------------------------------------------------------------------------------------------
    ' 最終的なWHERE文づくり
    '---------------------------------------------------------------------------------------------------------------------
    Private Sub subTANALast_Where()

        Dim int基本ループ As Integer            '自由条件ループカウント
        ' Case 2 fills these with the combined date-and-time bounds, the date times 1000000 plus
        ' the time.
        Dim lng開始 As Long
        Dim lng終了 As Long

        ' Every fragment appended below begins with AND, so mstrSQL_Where must already hold a
        ' WHERE clause before this runs. Entries go in index order, and each flagged entry adds at
        ' most one filter, plus any join conditions it pulls in. A flagged entry whose case is
        ' empty adds nothing.
        For int基本ループ = 1 To C_基本
            With gPara基本(int基本ループ)
                If .blnWhereFlag = True Then
                    Select Case int基本ループ
                        '------------------------------------------------------------------------------------
                        ' /基本情報/日付
                        Case 1
                            ' When the time entry is also flagged, the time case writes one
                            ' combined date-time range, so a separate SDATE condition here would
                            ' be redundant.
                            If gPara基本(C_時間).blnWhereFlag = True Then
                                Exit Select
                            End If
                            ' Equal bounds give a single equality test instead of a BETWEEN.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.SDATE = " & CStr(.lngFrom)
                            Else
                                ' From 0 with To at or above the field's all-nines maximum is read
                                ' as "everything", so no condition is added. For example, 0 to
                                ' 99999999 adds nothing, while 1 to 99999999 adds a BETWEEN.
                                If Not (.lngFrom = 0 And .lngTo >= 99999999) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.SDATE " & "BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' /基本情報/受信日時
                        Case 2
                            If gPara基本(C_日付).blnWhereFlag = True Then
                                ' Example: a date bound of 12345678 and a time of 93000 give
                                ' 12345678093000. The SQL side computes the same
                                ' SDATE*1000000+STIME, so both sides compare on one number. If the
                                ' date entry is not flagged, this case adds nothing.
                                lng開始 = gPara基本(C_日付).lngFrom * 1000000 + .lngFrom        '「0」が有効なので
                                lng終了 = gPara基本(C_日付).lngTo * 1000000 + .lngTo
                                mstrSQL_Where = mstrSQL_Where & "  AND  (Y.SDATE * 1000000) + Y.STIME " & " BETWEEN " & CStr(lng開始) & " AND " & CStr(lng終了)
                            End If
                            '------------------------------------------------------------------------------------
                            ' /基本情報/店舗
                        Case 3
                            ' In free-entry mode, mstrWhereInTenpo is appended right after the
                            ' column name, so it must carry its own operator and operands, such as
                            ' an IN list. The From/To range is then ignored.
                            If mblnTenpoFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.TENPO " & mstrWhereInTenpo
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.TENPO = " & CStr(.lngFrom)
                                Else
                                    ' The store field's "everything" range ends at five nines,
                                    ' 99999.
                                    If Not (.lngFrom = 0 And .lngTo >= 99999) Then
                                        mstrSQL_Where = mstrSQL_Where & "  AND  Y.TENPO " & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' 分類グループ
                        Case 4
                            ' The full-range exit comes before the join helpers, so an
                            ' unrestricted group filter also adds no BUMON or BUNRI join.
                            If .lngFrom = 0 And .lngTo >= 9999 Then Exit Select
                            '2,12
                            If blnTable(1) = False Then subTanaBUMON_Add()
                            ' subTanaBUNRI_Add's join conditions refer to alias X, which is why
                            ' the BUMON join on the line before is ensured first.
                            If blnTable(2) = False Then subTanaBUNRI_Add()
                            If .lngFrom = .lngTo Then
                                ' R is outer-joined, so a row with no BUNRI match has a NULL
                                ' R.GRUP, which NVL turns into 0. A range such as 0 to 5 therefore
                                ' keeps those unmatched rows, and 1 to 5 drops them.
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(R.GRUP, 0 ) = " & CStr(.lngFrom)
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(R.GRUP, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                            End If
                            '------------------------------------------------------------------------------------
                            ' /教育用マスタ/部門グループコード
                        Case 5
                            ' Same pattern as the group case, but only the BUMON join is needed,
                            ' because the condition reads X.GRUP directly.
                            If .lngFrom = 0 And .lngTo >= 9999 Then Exit Select
                            If blnTable(1) = False Then subTanaBUMON_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(X.GRUP , 0 ) = " & CStr(.lngFrom)
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(X.GRUP , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                            End If
                            '------------------------------------------------------------------------------------
                            ' /教育用マスタ/部門
                        Case 6
                            ' Same free-entry handling as the store case, with mstrWhereInBumon
                            ' supplying the operator and list.
                            If mblnBumonFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.BUMON " & mstrWhereInBumon
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.BUMON = " & CStr(.lngFrom)
                                Else
                                    If Not (.lngFrom = 0 And .lngTo >= 9999) Then
                                        mstrSQL_Where = mstrSQL_Where & "  AND  Y.BUMON" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' /教育用マスタ/仕入先
                        Case 7
                            ' Supplier filter: free list via mstrWhereInSiire, otherwise equality
                            ' or a range, with six nines meaning unrestricted.
                            If mblnSiireFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.SIIRE " & mstrWhereInSiire
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.SIIRE = " & CStr(.lngFrom)
                                Else
                                    If Not (.lngFrom = 0 And .lngTo >= 999999) Then
                                        mstrSQL_Where = mstrSQL_Where & "  AND  Y.SIIRE" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' /教育用マスタ/メーカー
                        Case 8
                            If mblnMakerFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.MAKER " & mstrWhereInMaker
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.MAKER = " & CStr(.lngFrom)
                                Else
                                    ' The maker field's unrestricted upper bound is nine nines,
                                    ' 999999999, and it still fits in a Long.
                                    If Not (.lngFrom = 0 And .lngTo >= 999999999) Then
                                        mstrSQL_Where = mstrSQL_Where & "  AND  Y.MAKER" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' /商品/分類
                        Case 9
                            ' Q is outer-joined on company, store and JAN, so NVL maps products
                            ' with no SYOHN row to class 0.
                            If blnTable(3) = False Then subTanaSYOHN_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(Q.CLASS , 0 ) = " & CStr(.lngFrom)
                            Else
                                If Not (.lngFrom = 0 And .lngTo >= 9999) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(Q.CLASS , 0 )" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' /基本情報/JANコード　　棚卸は「教育用マスタの」なので要注意
                        Case 10
                            ' JAN is compared as an unquoted number. The thirteen-nines upper
                            ' bound needs a Long, because it exceeds the Integer range.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.JAN   = " & CStr(.lngFrom)
                            Else
                                If Not (.lngFrom = 0 And .lngTo >= 9999999999999) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.JAN  " & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                            '------------------------------------------------------------------------------------
                            ' /基本情報/担当者
                        Case 11
                            ' The person-in-charge range uses the same thirteen-digit unrestricted
                            ' bound as JAN.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.TANTO = " & CStr(.lngFrom)
                            Else
                                If Not (.lngFrom = 0 And .lngTo >= 9999999999999) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.TANTO" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' /基本情報/POP金額
                        Case 12

                            '------------------------------------------------------------------------------------
                            ' /基本情報/自由項目
                        Case 13

                            '------------------------------------------------------------------------------------
                            ' /商品/商品サブ
                        Case 14
                            ' SYUKYU reuses the SYOHN join from subTanaSYOHN_Add. Its unrestricted
                            ' range is 0 to 99.
                            If blnTable(3) = False Then subTanaSYOHN_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(Q.SYUKYU , 0) = " & CStr(.lngFrom)
                            Else
                                If Not (.lngFrom = 0 And .lngTo >= 99) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(Q.SYUKYU , 0 )" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' /基本情報/棚事前準備区分
                        Case 15

                            '------------------------------------------------------------------------------------
                            ' /基本情報/修正棚番
                        Case 16
                            ' Shelf number on Y, with eight nines as the unrestricted upper bound.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.TANA = " & CStr(.lngFrom)
                            Else
                                If Not (.lngFrom = 0 And .lngTo >= 99999999) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.TANA" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' /基本情報/POP№
                        Case 17
                            ' HTNO uses four nines as its unrestricted upper bound.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.HTNO = " & CStr(.lngFrom)
                            Else
                                If Not (.lngFrom = 0 And .lngTo >= 9999) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.HTNO" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' /基本情報/入力順
                        Case 18

                            '------------------------------------------------------------------------------------
                            ' /基本情報/飾付区分
                        Case 19
                            ' ITAK is a single-digit field, so 0 to 9 counts as unrestricted.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.ITAK = " & CStr(.lngFrom)
                            Else
                                If Not (.lngFrom = 0 And .lngTo >= 9) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.ITAK" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                        Case 20

                            '------------------------------------------------------------------------------------
                            ' //基本情報//（品番）
                        Case 21

                            '------------------------------------------------------------------------------------
                            ' /コードマスタ/（コード名称）
                        Case 22

                            '------------------------------------------------------------------------------------
                            ' /価格マスタ/（略名）
                        Case 23

                            '------------------------------------------------------------------------------------
                            ' /価格マスタ/（品番）
                        Case 24

                            '------------------------------------------------------------------------------------
                            ' /担当者マスタ/（担当者名）
                        Case 25

                            '------------------------------------------------------------------------------------
                            ' /基本情報/品番
                        Case 26
                            ' The product-code bounds come from the global strings gstrHINBANFrom
                            ' and gstrHINBANTo, not from .lngFrom and .lngTo. They are compared
                            ' after trimming.
                            If gstrHINBANFrom.Trim = gstrHINBANTo.Trim Then
                                ' Each single quote is doubled so the value stays inside the SQL
                                ' string literal.
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.HINBAN = '" & gstrHINBANFrom.Trim.Replace("'", "''") & "'"
                            Else
                                ' A blank lower bound together with fifteen z's is the
                                ' unrestricted range. The empty Then branch leaves the WHERE text
                                ' unchanged.
                                If gstrHINBANFrom.Trim = "" And gstrHINBANTo.Trim = "zzzzzzzzzzzzzzz" Then
                                Else
                                    ' PadRight(1) makes a blank lower bound one space, as subMain_Syori does for HINBAN:
                                    ' Oracle reads '' as NULL, and BETWEEN NULL matches no row.
                                    mstrSQL_Where = mstrSQL_Where & " AND " & " Y.HINBAN " & " BETWEEN '" & gstrHINBANFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrHINBANTo.Trim.Replace("'", "''") & "'"
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' /基本情報/色コード
                        Case 27
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.COLONO = " & CStr(.lngFrom)
                            Else
                                If Not (.lngFrom = 0 And .lngTo >= 9999) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.COLONO" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                            '------------------------------------------------------------------------------------
                            ' /基本情報/サイズコード
                        Case 28
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.SIZENO = " & CStr(.lngFrom)
                            Else
                                If Not (.lngFrom = 0 And .lngTo >= 9999) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.SIZENO" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' /基本情報/季節
                        Case 29
                            If mblnKisetuFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.KISETU " & mstrWhereInKisetu
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  Y.KISETU = " & CStr(.lngFrom)
                                Else
                                    If Not (.lngFrom = 0 And .lngTo >= 9999) Then
                                        mstrSQL_Where = mstrSQL_Where & "  AND  Y.KISETU" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' /コードマスタ/サイズセット名
                        Case 30

                            '------------------------------------------------------------------------------------
                            ' /コードマスタ/色セット名
                        Case 31

                            '------------------------------------------------------------------------------------
                            ' /コードマスタ/色名カナ
                        Case 32
                            ' Colour-name bounds are text from gstrCOLORNMFrom and gstrCOLORNMTo,
                            ' trimmed and quote-escaped like the product code.
                            If gstrCOLORNMFrom.Trim = gstrCOLORNMTo.Trim Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.COLOR = '" & gstrCOLORNMFrom.Trim.Replace("'", "''") & "'"
                            Else
                                ' For colour names, the unrestricted upper bound is ten z's
                                ' instead of fifteen.
                                If gstrCOLORNMFrom.Trim = "" And gstrCOLORNMTo.Trim = "zzzzzzzzzz" Then
                                Else
                                    ' The blank lower bound is padded to one space here too, for
                                    ' the same reason given in the product-code case.
                                    mstrSQL_Where = mstrSQL_Where & " AND " & " Y.COLOR " & " BETWEEN '" & gstrCOLORNMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrCOLORNMTo.Trim.Replace("'", "''") & "'"
                                End If
                            End If

                            '------------------------------------------------------------------------------------
                            ' /コードマスタ/サイズ符号
                        Case 33
                            ' Size symbol follows the colour-name pattern exactly, using
                            ' gstrSIZENMFrom and gstrSIZENMTo, with ten z's as the open upper
                            ' bound.
                            If gstrSIZENMFrom.Trim = gstrSIZENMTo.Trim Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  Y.SSIZE = '" & gstrSIZENMFrom.Trim.Replace("'", "''") & "'"
                            Else
                                If gstrSIZENMFrom.Trim = "" And gstrSIZENMTo.Trim = "zzzzzzzzzz" Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & " AND " & " Y.SSIZE " & " BETWEEN '" & gstrSIZENMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrSIZENMTo.Trim.Replace("'", "''") & "'"
                                End If
                            End If

                            '------------------------------------------------------------------------------------
                            ' 商品担当者
                        Case 34
                            ' The product-side person in charge comes from SYOHN alias Q, so the
                            ' join is ensured first. Unmatched rows count as 0.
                            If blnTable(3) = False Then subTanaSYOHN_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(Q.TANTO , 0 ) = " & CStr(.lngFrom)
                            Else
                                If Not (.lngFrom = 0 And .lngTo >= 9999999999999) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(Q.TANTO , 0 )" & " BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                            '------------------------------------------------------------------------------------
                            ' 販売日付
                        Case 35
                            ' SSDATE is compared as a number. Eight nines as the upper bound
                            ' together with From 0 means no filter.
                            If blnTable(3) = False Then subTanaSYOHN_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(Q.SSDATE , 0 ) = " & CStr(.lngFrom)
                            Else
                                If Not (.lngFrom = 0 And .lngTo >= 99999999) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(Q.SSDATE , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                            '------------------------------------------------------------------------------------
                        Case 36
                            ' A range of 0 to 999 or above counts as unrestricted and exits before
                            ' subTENPO_ADD can run.
                            If .lngFrom = 0 And .lngTo >= 999 Then Exit Select
                            ' subTENPO_ADD is called only while blnTable(7) is False. The
                            ' conditions below read alias I.
                            If blnTable(7) = False Then subTENPO_ADD()
                            If .lngFrom = .lngTo Then
                                ' NVL maps a NULL I.GRUP to 0, so the 0 bound also picks up rows
                                ' that have no value there.
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & CStr(.lngFrom)
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                            End If
                            '------------------------------------------------------------------------------------
                        Case 37
                            If .lngFrom = 0 And .lngTo >= 999 Then Exit Select
                            ' Same guard and NVL handling as the previous case, applied to
                            ' I.GYOUTAICD.
                            If blnTable(7) = False Then subTENPO_ADD()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & CStr(.lngFrom)
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                            End If

                            '------------------------------------------------------------------------------------

                        Case Else
                    End Select
                End If
            End With
        Next

        ' Ensures the BUMON join, then excludes ZKUBN 2. Because of NVL, a row with no BUMON match
        ' reads as 0 and is kept. Only a matched row whose ZKUBN is 2 is dropped.
        If gblnBumonZkubnNot2 = True Then
            If blnTable(1) = False Then subTanaBUMON_Add()
            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(X.ZKUBN , 0 ) !=  2 "
        End If

    End Sub

    ''' <summary>
    ''' Joins BUMON twice, in parallel. Alias B is added to mstrSQL_From with its outer-join
    ''' conditions on A in mstrSQL_From1. Alias X is added to mstrSQL_From0 with its outer-join
    ''' conditions on Y in mstrSQL_Where. The join key is company plus department code.
    ''' </summary>
    Private Sub subTanaBUMON_Add()
        ''2:     BUMON B    ,BUNRI C     12:    BUMON X    ,BUNRI R
        mstrSQL_From = mstrSQL_From & " , BUMON B "
        ' X is the alias that the filters in subTANALast_Where read, such as X.GRUP and X.ZKUBN.
        mstrSQL_From0 = mstrSQL_From0 & " , BUMON X "
        ' The Oracle (+) marks X as the optional side, so Y rows without a BUMON match are kept,
        ' with NULL X columns.
        mstrSQL_Where = mstrSQL_Where & "  AND  Y.KAISYA = X.KAISYA(+) "
        mstrSQL_Where = mstrSQL_Where & "  AND  Y.BUMON = X.CD(+) "
        ' These A-to-B conditions go into mstrSQL_From1, not into the WHERE text built here.
        mstrSQL_From1 = mstrSQL_From1 & "  AND  A.KAISYA = B.KAISYA(+) "
        mstrSQL_From1 = mstrSQL_From1 & "  AND  A.BUMON = B.CD(+) "

        ' Setting the flag makes every later guarded call skip this method, which prevents a
        ' duplicate alias in the FROM list.
        blnTable(1) = True
    End Sub

    ''' <summary>
    ''' Joins BUNRI as C and R. Its conditions read X.GRUP and B.GRUP, so the BUMON aliases must
    ''' already be present. Callers add BUMON first.
    ''' </summary>
    Private Sub subTanaBUNRI_Add()
        mstrSQL_From = mstrSQL_From & " , BUNRI C "
        mstrSQL_From0 = mstrSQL_From0 & " , BUNRI R "

        ' R is keyed by company and by the BUMON row's group code, which makes this a second hop
        ' out from Y through X.
        mstrSQL_Where = mstrSQL_Where & "  AND  X.KAISYA = R.KAISYA(+) "
        mstrSQL_Where = mstrSQL_Where & "  AND  X.GRUP  = R.CD(+) "

        ' This mirrors the R join on the A side: C hangs off B, just as R hangs off X.
        mstrSQL_From1 = mstrSQL_From1 & "  AND  B.KAISYA = C.KAISYA(+) "
        mstrSQL_From1 = mstrSQL_From1 & "  AND  B.GRUP  = C.CD(+) "

        ' This flag lets the group filter call the method safely more than once without adding
        ' BUNRI again.
        blnTable(2) = True
    End Sub


    ''' <summary>
    ''' Joins SYOHN as D on the A side and as Q on the Y side. Both are outer-joined on company,
    ''' store and JAN-to-CD.
    ''' </summary>
    Private Sub subTanaSYOHN_Add()
        mstrSQL_From = mstrSQL_From & " , SYOHN D "
        mstrSQL_From0 = mstrSQL_From0 & " , SYOHN Q "
        mstrSQL_Where = mstrSQL_Where & "  AND  Y.KAISYA = Q.KAISYA(+) "
        mstrSQL_Where = mstrSQL_Where & "  AND  Y.TENPO = Q.TENPO(+) "
        ' Y.JAN matches Q.CD, so Q supplies product attributes such as CLASS, SYUKYU, TANTO and
        ' SSDATE for each Y row.
        mstrSQL_Where = mstrSQL_Where & "  AND  Y.JAN = Q.CD(+) "
        mstrSQL_From1 = mstrSQL_From1 & "  AND  A.KAISYA = D.KAISYA(+) "
        mstrSQL_From1 = mstrSQL_From1 & "  AND  A.TENPO = D.TENPO(+) "
        mstrSQL_From1 = mstrSQL_From1 & "  AND  A.JAN = D.CD(+) "
        ' Marks SYOHN as joined, so the four cases that read alias Q add it only once.
        blnTable(3) = True
    End Sub

    ''' <summary>
    ''' Builds mstrSQL as one grouped SELECT over SYOHN A, giving one row per store and product
    ''' code. int取得 is passed straight to subSYOHN_Item. Company, deletion and set-date filters are
    ''' fixed here, and the item and condition builders run afterwards.
    ''' </summary>
    Private Sub subMake_SQL_Tenpo_SYOHN(ByVal int取得 As Integer)

        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        ' The optimizer hint text goes between SELECT and the first column, so it must be empty or
        ' end where a column can follow.
        mstrSQL_Head = mstrSQL_Head & gParaヒント(0).strHinto
        ' NVL returns 0 for a NULL store or code. The output column names are taken from mstr基本.
        mstrSQL_Head = mstrSQL_Head & "  NVL(A.TENPO,  0 ) AS  " & mstr基本(C_店舗)
        mstrSQL_Head = mstrSQL_Head & " ,NVL(A.CD   ,  0 ) AS  " & mstr基本(C_商品)


        mstrSQL_Item = " "

        ' Base table SYOHN uses alias A. mstrSQL_From5 is cleared so that text from an earlier
        ' build does not carry into this statement.
        mstrSQL_From = " FROM  SYOHN A "
        mstrSQL_From5 = ""

        '基本情報ＷＨＥＲＥ文
        mstrSQL_Where = " "

        ' Filters on a single company from gintIni会社, or on the inclusive range gintKaisya_S to
        ' gintKaisya_E when gblnKaisya_FT is set. This clause supplies the WHERE keyword that
        ' later AND fragments rely on.
        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " WHERE A.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where & " WHERE A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If

        ' The two options exclude each other: either only live rows (DELDATE 0) or only rows with
        ' a deletion date are selected, never both.
        If gblnDelete_Get = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.DELDATE = 0 "
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.DELDATE > 0 "
        End If

        ' A set date of 0 means no limit. Any other value keeps only rows whose SETDATE is on or
        ' before it.
        If gintSetDate <> 0 Then
            mstrSQL_Where = mstrSQL_Where & " AND A.SETDATE <= " & gintSetDate
        End If

        ' Cleared before the optional call below, so nothing from an earlier build remains in it
        ' when that call runs.
        mstrSQL_Where5 = ""
        If gblnTanaJanFlag = True Then
            '棚卸用JANマスタから検索の場合
            Sub商品条件追加_SYOHN()
        End If

        ' Grouping matches the two selected keys, so any column the item builder adds must be
        ' aggregated or grouped.
        mstrSQL_Group = " GROUP BY A.TENPO , A.CD "

        ' The clear call runs before the item and condition builders, so their table checks start
        ' from this build's state.
        subTable_Chk_Clear()
        subSYOHN_Item(int取得)
        subSYOHN_Where()

        ' Item follows Head with no separator, so any column it holds must begin with a comma.
        ' mstrSQL_From0 and mstrSQL_From1 are not part of this concatenation.
        mstrSQL = mstrSQL_Head & mstrSQL_Item _
                      & mstrSQL_From _
                      & mstrSQL_From5 _
                      & mstrSQL_Where _
                                  & mstrSQL_Where5 _
                      & mstrSQL_Group

    End Sub

End Class
