' Builds Oracle SELECT statements over three sources: movement data in IDOTZ, business data in
' EIGYO and order data in HACYU. Each subMake_SQL_* builder resets the shared text pieces
' mstrSQL_Head, _Item, _From, _From5, _Where, _Where5 and _Group, sets the base table and the
' company filter, and clears the join flags with subTable_Chk_Clear. It then calls a 基本 routine
' for key columns, an Item routine for aggregate columns and a Where routine for conditions, in
' that order. Finally it joins the pieces into mstrSQL. The builders are not reentrant, because
' they share these fields and the blnTable flags.
Imports Oracle.DataAccess.Client


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pbrsyori As System.Windows.Forms.ProgressBar

    Public gintDataTableNo As Integer
    Public gblnFrmDisp As Boolean
    Public gintH_Type As Integer
    Public gblnSIEndDate As Boolean
    Public gintTanaDate As Integer
    Public gintTanaTenpo As Integer
    Public gintTanaTNMTNO As Integer
    Public gblnCCD_To_KYAKU As Boolean
    Public gblnAllTenpoOnly As Boolean
    Public gblnKIKAKU_KMF As Boolean
    Public gintKIKAKU_TENPO As Integer
    Public gintKIKAKU_CD As Integer
    Public gstrHINBANFrom As String = ""
    Public gstrHINBANTo As String = ""
    Public gstrCOLORNMFrom As String = ""
    Public gstrCOLORNMTo As String = ""
    Public gstrSIZENMFrom As String = ""
    Public gstrSIZENMTo As String = ""
    Public gintSetDate As Integer
    Public gblnDelete_Get As Boolean
    ''' <summary>
    ''' When False, the builders filter on the single company gintIni会社; when True, they use the
    ''' range gintKaisya_S to gintKaisya_E.
    ''' </summary>
    Public gblnKaisya_FT As Boolean = False

    ''' <summary>
    ''' Index 0 of gPara基本 and gPara取得 is never read: their loops run from 1 to C_基本 and 1 to
    ''' C_取得, so valid entries are 1 to 50 and 1 to 70.
    ''' </summary>
    Public gPara基本(C_基本) As 基本項目
    Public gPara取得(C_取得) As 取得項目
    ''' <summary>
    ''' Only indices 1 to C_明細 are read by the Item routines; the flag blnGetFlag decides whether a
    ''' detail column is emitted.
    ''' </summary>
    Public gPara明細(C_明細) As 明細項目
    Public gParaソート(C_ソート) As ソート項目
    Public gParaヒント(C_ヒント) As ヒント項目


    Public mudtTENPO_SET() As Integer
    Public mintTENPO_Free_MAX As Integer
    Public mudtBUMON_SET() As Integer
    Public mintBUMON_Free_MAX As Integer
    Public mudtSIIRE_SET() As Integer
    Public mintSIIRE_Free_MAX As Integer
    Public mudtMAKER_SET() As Integer
    Public mintMAKER_Free_MAX As Integer
    Public mudtKISETU_SET() As Integer
    Public mintKISETU_Free_MAX As Integer
    Public mblnHINBANFree As Boolean
    Public mudtHINBAN_SET() As String
    Public mintHINBAN_Free_MAX As Integer
    Public mstrWhereInHINBAN As String
    ''' <summary>
    ''' These are 基本 key indices into gPara基本; for example, C_時間 is checked in subEIGYO_Where to
    ''' decide whether the date condition is written.
    ''' </summary>
    Const C_日付 As Integer = 1
    Const C_時間 As Integer = 2
    Const C_店舗 As Integer = 3
    Const C_大分 As Integer = 4
    Const C_分類 As Integer = 5
    Const C_部門 As Integer = 6
    Const C_仕入 As Integer = 7
    Const C_メー As Integer = 8
    Const C_クラ As Integer = 9
    Const C_商品 As Integer = 10
    Const C_棚番 As Integer = 16
    Const C_予６ As Integer = 20
    ''' <summary>
    ''' C_明細 is the upper bound of the detail loops and the size of gPara明細 and mstr明細.
    ''' </summary>
    Const C_明細 As Integer = 20
    Const C_ソート As Integer = 5
    Const C_ヒント As Integer = 10

    Public gstrName As String = "WELVOLOR_MATE"
    Public gstrVER As String = ""
    Public gstrPGMID As String = "Frm集計明細"

    Public gobjCommDB As clsCommDB.mclsCommDB = New clsCommDB.mclsCommDB
    Public mobjZAIDY As clsZAIDY.mclsZAIDY = New clsZAIDY.mclsZAIDY

    Public mobjKMF As clsKMF.mclsKMF = New clsKMF.mclsKMF
    Public mobjSNAME As clsSNAME.mclsSNAME = New clsSNAME.mclsSNAME
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer


    '----------Ini変数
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
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    ''' <summary>
    ''' The shared Oracle connection and command for this form are created with the form itself.
    ''' </summary>
    Public gcnnMate As OracleConnection = New OracleConnection
    Public gcmdMate As OracleCommand = New OracleCommand
    Dim mbln強制終了 As Boolean = False
    Dim mblnDBOpen As Boolean
    Dim mdtb明細 As DataTable
    ''' <summary>
    ''' mstr基本, mstr明細 and mstr取得 hold the alias text used after AS: key aliases are indexed by key
    ''' type, and detail aliases are mstr取得(int取得) followed by mstr明細(int明細).
    ''' </summary>
    Dim mstr基本(C_基本) As String
    Dim mstr明細(C_明細) As String
    Dim mstr取得(C_取得) As String
    ''' <summary>
    ''' This holds the ordered key types that subEIGYO_基本 reads from index 0 to mintGROUP_Max, so
    ''' the SELECT column order follows this array.
    ''' </summary>
    Dim mintGroup(C_基本) As Integer
    Dim mintGROUP_Max As Integer
    Dim mstrSQL_Item0 As String
    Dim mstrSQL_Item1 As String
    Dim mstrSQL_From0 As String
    Dim mstrSQL_From1 As String
    Public mstrSQL_Where0 As String
    Public mstrSQL_Where1 As String
    Dim mstrHAVING_Yosan As String
    Dim mstrSQL_From0_A As String
    Dim mstrSQL_From1_A As String
    Public gintRowCo As Integer
    ''' <summary>
    ''' Sized 0 to 10 to match subTable_Chk_Clear (clears 1 to 10); index 7 is checked before subTENPO_ADD.
    ''' </summary>
    Dim blnTable(10) As Boolean
    Public gblnCancel As Boolean

    '----出力用　（固定）


    Public gudtOutTable_1 As New DataTable
    Public gudtOutTable_2 As New DataTable
    Public gudtOutTable_3 As New DataTable
    Public gudtOutTable_4 As New DataTable
    Public gudtOutTable_5 As New DataTable

    Public gintSyohnTenpoLock As Integer = 0
    Public gblnNEBIKI_Only As Boolean
    Public gintZAITZ_Ros_Type As Integer


    Dim strSORT As String

    Public Sub New()
        InitializeComponent()
    End Sub

#Region " ････ 全移動データ抽出ＳＱＬ作成 ･･･"
    ''' <summary>
    ''' Builds the movement query on IDOTZ. Deleted rows (DELDATE &lt;&gt; 0) are excluded, the KUBN
    ''' and MKUBN filters are fixed, and only one of the department or product condition helpers is
    ''' added. The key columns and conditions come from the subSIIRE_* routines, and the aggregate
    ''' columns come from subAllIDO_Item.
    ''' </summary>
    Private Sub subMake_SQL_ALLIDO(ByVal int取得 As Integer)

        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        ' The hint text from gParaヒント(8) is placed directly after SELECT, ahead of every column.
        mstrSQL_Head = mstrSQL_Head & gParaヒント(8).strHinto
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  IDOTZ A "
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "

        ' For example, with gintKaisya_S = 1 and gintKaisya_E = 3 this appends " AND A.KAISYA
        ' BETWEEN 1 AND 3".
        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & CStr(gintIni会社)
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & CStr(gintKaisya_S) & " AND " & CStr(gintKaisya_E)
        End If


        mstrSQL_Group = ""

        ' The join flags must be cleared before any 基本 or Where routine runs, so that a join added
        ' for an earlier query is added again for this one.
        subTable_Chk_Clear()

        mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 , 3 , 4) "

        ' A gintBaraType of 0 keeps MKUBN 0 and 1; any other value keeps MKUBN 0 and 2.
        If gintBaraType = 0 Then
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
        End If

        ' These are cleared before the condition helpers run, so they hold only additions for this
        ' query; gblnTanaFlag takes precedence when both flags are set.
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""
        If gblnTanaFlag = True Then
            '部門

            Sub部門条件追加()

        ElseIf gblnTanaJanFlag = True Then

            '商品
            Sub商品条件追加()

        End If

        subSIIRE_基本()

        ' This must come after subSIIRE_基本, because every aggregate column starts with a comma and
        ' relies on the key columns already written to mstrSQL_Head.
        subAllIDO_Item(int取得)

        subSIIRE_Where()

        ' mstrSQL_Group is last, so the GROUP BY follows every WHERE fragment, including
        ' mstrSQL_Where5.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & _
        mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group
    End Sub
    ''' <summary>
    ''' Adds one SUM or COUNT column for each flagged detail index. Only indices 1, 2, 3, 14, 15 and
    ''' 18 produce a column, and other flagged indices are ignored. Indices 14 and 15 both sum
    ''' A.UKEIS under different aliases.
    ''' </summary>
    Private Sub subAllIDO_Item(int取得 As Integer)
        Dim int明細 As Integer
        Dim str取得 As String
        Dim str取得明細 As String

        str取得 = mstr取得(int取得)

        For int明細 = 1 To C_明細

            If gPara明細(int明細).blnGetFlag = True Then
                str取得明細 = str取得 & mstr明細(int明細)

                Select Case int明細
                    Case 1
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.KOSU   ,0 )) AS " & str取得明細

                    Case 2
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DKEI   ,0 )) AS " & str取得明細

                    Case 3
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.UKEI   ,0 )) AS " & str取得明細
                    Case 14
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.UKEIS   ,0 )) AS " & str取得明細
                    Case 15
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.UKEIS   ,0 )) AS " & str取得明細
                    Case 18
                        mstrSQL_Item = mstrSQL_Item & " ,COUNT(*) AS " & str取得明細
                End Select

            End If
        Next


    End Sub

#End Region
#Region " ････ 営業データ抽出ＳＱＬ作成 ･･･"
    ''' <summary>
    ''' Builds the business query on EIGYO. Unlike the other two builders, it has no hint and no
    ''' DELDATE filter, and its key, item and condition text all come from the subEIGYO_* routines.
    ''' </summary>
    Private Sub subMake_SQL_EIGYO(ByVal int取得 As Integer)

        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  EIGYO A "
        ' The WHERE keyword is written here in both branches, so every condition from
        ' subEIGYO_Where can start with AND.
        mstrSQL_Where = " "
        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " WHERE A.KAISYA = " & CStr(gintIni会社)
        Else
            mstrSQL_Where = mstrSQL_Where & " WHERE A.KAISYA BETWEEN " & CStr(gintKaisya_S) & " AND " & CStr(gintKaisya_E)
        End If

        mstrSQL_Group = ""

        subTable_Chk_Clear()

        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""

        subEIGYO_基本()
        subEIGYO_Item(int取得)
        subEIGYO_Where()

        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & _
        mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group
    End Sub
    ''' <summary>
    ''' Writes one SELECT column per entry of mintGroup and a GROUP BY term only for key types that
    ''' EIGYO or the joined store table can supply. For example, mintGroup = {1, 5, 3} with
    ''' mintGROUP_Max = 2 gives NVL(A.YMD,0), 0 and NVL(A.TENPO,0) in the SELECT, and " GROUP BY
    ''' A.YMD ,  A.TENPO ".
    ''' </summary>
    Private Sub subEIGYO_基本()
        Dim int項目 As Integer
        Dim int種類 As Integer

        ' Runs from 0 through mintGROUP_Max inclusive; entries after 0 are prefixed with a comma.
        For int項目 = 0 To mintGROUP_Max
            int種類 = mintGroup(int項目)
            If int項目 > 0 Then
                mstrSQL_Head = mstrSQL_Head & " , "
            End If
            Select Case int種類
                ' Only these types write a GROUP BY column, so only they get a separator
                ' there; the first of them opens GROUP BY.
                Case 1, 3, 36, 37, 46
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
            End Select

            Select Case int種類
                Case 1
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.YMD,  0 ) AS  " & mstr基本(int種類)
                    mstrSQL_Group = mstrSQL_Group & " A.YMD "
                Case 3
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO,  0 ) AS " & mstr基本(int種類)
                    mstrSQL_Group = mstrSQL_Group & " A.TENPO "
                Case 36
                    ' The GROUP BY term repeats the NVL expression, so a null group and a group of
                    ' 0 fall into the same row, matching the selected value.
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GRUP,  0 ) AS " & mstr基本(int種類)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GRUP,0) "
                    ' The store table join is requested only while blnTable(7) is False, so
                    ' selecting both 36 and 37 checks the flag before each call.
                    If blnTable(7) = False Then subTENPO_ADD()
                Case 37
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(int種類)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GYOUTAICD,0) "
                    If blnTable(7) = False Then subTENPO_ADD()
                Case 46
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA,0  ) AS " & mstr基本(int種類)
                    mstrSQL_Group = mstrSQL_Group & " A.KAISYA "
                Case Else
                    ' EIGYO has no column for the other keys; a constant keeps their place.
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int種類)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Only detail indices 1 and 2 map to columns (KYAKU1 and KYAKU2); any other flagged detail is
    ''' left out of the EIGYO query.
    ''' </summary>
    Private Sub subEIGYO_Item(int取得 As Integer)
        Dim int明細 As Integer
        Dim str取得 As String
        Dim str取得明細 As String

        str取得 = mstr取得(int取得)

        For int明細 = 1 To C_明細

            If gPara明細(int明細).blnGetFlag = True Then
                str取得明細 = str取得 & mstr明細(int明細)

                Select Case int明細
                    Case 1
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.KYAKU1   ,0 )) AS " & str取得明細

                    Case 2
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.KYAKU2   ,0 )) AS " & str取得明細

                End Select

            End If
        Next
    End Sub

#End Region
#Region " ････ 営業データ抽出Where条件 ･･･"
    Private Sub subEIGYO_Where()
        Dim int基本 As Integer

        For int基本 = 1 To C_基本
            With gPara基本(int基本)

                If .blnWhereFlag = True Then
                    Select Case int基本
                        Case 1
                            '年月日
                            If gPara基本(C_時間).blnWhereFlag = False Then

                                ' For example, From = To = 5 gives "= 5", while From = 0 with To
                                ' at or above the maximum means no condition; any other pair gives
                                ' BETWEEN From AND To.
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.YMD = " & .lngFrom
                                ElseIf .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.YMD BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 2    '時間
                        Case 3
                            '店舗

                            If mblnTenpoFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO " & mstrWhereInTenpo
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & .lngFrom
                                ' For example, a range from 0 to 99999 covers all stores, so no
                                ' condition is added; a range from 3 to 10 gives "A.TENPO  BETWEEN
                                ' 3 AND 10".
                                ElseIf .lngFrom = 0 And .lngTo >= 99999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 36
                            ' A range from 0 to 999 or more counts as unfiltered, and the store
                            ' join is requested only when a real condition follows.
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If blnTable(7) = False Then subTENPO_ADD()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 37
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If blnTable(7) = False Then subTENPO_ADD()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                    End Select
                End If
            End With
        Next
    End Sub

#End Region
#Region " ････ 発注入荷データ抽出ＳＱＬ作成 ･･･"
    ''' <summary>
    ''' Builds the order query on HACYU. It uses the same reset, company filter and join-flag
    ''' clearing as the movement query, and it takes its key, item and condition text from the
    ''' subHACYU_* routines.
    ''' </summary>
    Private Sub subMake_SQL_HACYU(ByVal int取得 As Integer)

        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        ' The hint text comes from gParaヒント(6) and, as in the movement query, sits before every
        ' column.
        mstrSQL_Head = mstrSQL_Head & gParaヒント(6).strHinto
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  HACYU A "
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "

        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & CStr(gintIni会社)
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & CStr(gintKaisya_S) & " AND " & CStr(gintKaisya_E)
        End If

        ' When gblnSIEndDate is True, only rows whose SIENDDATE is still 0 are kept.
        If gblnSIEndDate = True Then
            mstrSQL_Where = mstrSQL_Where & "  AND  A.SIENDDATE = 0 "
        End If

        mstrSQL_Group = ""

        subTable_Chk_Clear()

        subHACYU_基本()
        subHACYU_Item(int取得)
        subHACYU_Where()

        ' The pieces are joined in the same order as in the other builders, so any FROM text that
        ' a helper adds to mstrSQL_From5 ends up before the WHERE.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & _
        mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group
    End Sub

#End Region

End Class
