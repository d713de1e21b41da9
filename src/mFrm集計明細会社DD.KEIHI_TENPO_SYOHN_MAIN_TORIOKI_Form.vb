' Builds Oracle SELECT text for several aggregate sources and runs the lifecycle of a small
' progress form. The sources are expense rows from IDOTZ, store/product pairs from SYOHN and TRTZM
' rows. Each builder resets the shared fragments mstrSQL_Head, Item, From, From5, Where, Where5
' and Group, calls subTable_Chk_Clear, then calls its key, item and filter helpers in a fixed
' order, and finally concatenates the fragments into mstrSQL. The helpers only append, and they
' call subTENPO_ADD while blnTable(7) is False. Load prepares the common database object, the
' connection and the XML settings; Shown runs subMain_Syori and hands a sorted copy of the result
' to a global table slot; FormClosed ends the common services.
Imports Oracle.DataAccess
Imports Oracle.DataAccess.Client

Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form


    '-- 定数定義
    Private Const C_担当 As Integer = 11

    ''' <summary>
    ''' Builds the expense statement in mstrSQL; int取得 picks the alias prefix through mstr取得. For
    ''' example, with gblnKaisya_FT False and gintIni会社 = 1, the filter starts as " WHERE A.DELDATE
    ''' = 0 AND A.KAISYA = 1 AND A.KUBN = 51", and the helpers append to it.
    ''' </summary>
    Private Sub subMake_SQL_KEIHI(ByVal int取得 As Integer)


        mstrSQL = ""
        ' The hint text goes between SELECT and the first key column with no separator added, so
        ' it must be text Oracle accepts in that position.
        mstrSQL_Head = " SELECT "
        mstrSQL_Head = mstrSQL_Head & gParaヒント(8).strHinto
        '-----------------------------------------------------------------------
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  IDOTZ A "
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "

        ' The filter covers either the configured company or the inclusive range gintKaisya_S to
        ' gintKaisya_E.
        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If
        mstrSQL_Where = mstrSQL_Where & "  AND  A.KUBN = 51 "

        ' GROUP BY starts empty and is opened only by the first key that has a real column, so a
        ' statement whose keys are all constants gets no GROUP BY.
        mstrSQL_Group = ""

        ' The table flags are cleared before the key and filter helpers, because both read
        ' blnTable(7) to decide whether to call subTENPO_ADD for this statement.
        Call subTable_Chk_Clear()

        Call subKEIHI_基本()

        Call subKEIHI_Item(int取得)

        Call subKEIHI_Where()

        ' Each item begins with " ,", so the head must already end with a key column. It does
        ' whenever mintGROUP_Max is 0 or more, because then the key loop runs at least once.
        mstrSQL = mstrSQL_Head _
                & mstrSQL_Item _
                & mstrSQL_From _
                & mstrSQL_Where _
                & mstrSQL_Group

    End Sub
    ''' <summary>
    ''' Adds one select column per grouping key in mintGroup, aliased by mstr基本 of its code, so the
    ''' result has one column per key in key order. For example, mintGroup = {3, 1} with
    ''' mintGROUP_Max = 1 gives "NVL(A.TENPO,0) AS &lt;name 3&gt; , NVL(A.DDATE,0) AS &lt;name
    ''' 1&gt;" and " GROUP BY A.TENPO , A.DDATE ".
    ''' </summary>
    Private Sub subKEIHI_基本()
        Dim i As Integer
        Dim int基本 As Integer

        ' Keys are read from index 0 through mintGROUP_Max inclusive, so mintGroup needs at least
        ' mintGROUP_Max + 1 entries. The first key gets no leading comma in the select list.
        For i = 0 To mintGROUP_Max
            int基本 = mintGroup(i)
            If i > 0 Then
                mstrSQL_Head = mstrSQL_Head & " , "
            End If
            ' Only codes 1, 3, 36, 37, 40 and 46 write a GROUP BY expression, so only they get
            ' a separator there; the first of them opens GROUP BY.
            Select Case int基本
                Case 1, 3, 36, 37, 40, 46 '店舗
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
            End Select
            Select Case int基本
                Case 1
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.DDATE,  0 ) AS  " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.DDATE "
                Case 3
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.TENPO "
                Case 36
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GRUP,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GRUP,0) "
                    ' While blnTable(7) is True, subTENPO_ADD is skipped, so a repeat call is
                    ' avoided when several keys or filters need it.
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If
                Case 37
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GYOUTAICD,0) "
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If
                Case 40
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.FRKUBN,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(A.FRKUBN,0) "
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If
                Case 46
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA,0  ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.KAISYA "
                Case Else
                    ' Expenses have no column for the other keys; a constant keeps their place.
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Adds aggregate columns for the detail items 1 to C_明細 that have blnGetFlag set. Each alias
    ''' is the int取得 prefix joined to mstr明細(i). For this source only item 3 produces a column, the
    ''' sum of A.UKEI with nulls counted as 0; other flagged items add nothing.
    ''' </summary>
    Private Sub subKEIHI_Item(ByVal int取得 As Integer)
        Dim i As Integer
        Dim str取得 As String
        str取得 = mstr取得(int取得)
        For i = 1 To C_明細
            Dim strColumn As String
            If gPara明細(i).blnGetFlag = True Then
                strColumn = str取得 & mstr明細(i)
                Select Case i
                    Case 3
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.UKEI   ,0 )) AS " & strColumn
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds filters for each flagged key in gPara基本. Each range follows one pattern: equal bounds
    ''' become "=", the full range adds nothing, and anything else becomes an inclusive BETWEEN. For
    ''' example, store 10..10 gives "A.TENPO = 10", 0..99999 gives nothing, and 5..20 gives "BETWEEN
    ''' 5 AND 20".
    ''' </summary>
    Private Sub subKEIHI_Where()
        Dim i As Integer

        For i = 1 To C_基本
            With gPara基本(i)
                If .blnWhereFlag = True Then
                    Select Case i
                        Case 1 '日付
                            ' The date range is applied only when key 2 is not flagged; key 2 adds
                            ' no condition of its own here.
                            If gPara基本(2).blnWhereFlag = False Then
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE = " & .lngFrom
                                ElseIf .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 2 '期間
                        Case 3 '店舗
                            ' mstrWhereInTenpo follows the column name directly, so it must hold
                            ' the operator and its operands.
                            If mblnTenpoFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO " & mstrWhereInTenpo
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & .lngFrom
                                ElseIf .lngFrom = 0 And .lngTo >= 99999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 36 'Grup


                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If blnTable(7) = False Then                       'Table Chk
                                    Call subTENPO_ADD()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 37 '業態gyoutaicd

                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If blnTable(7) = False Then                       'Table Chk
                                    Call subTENPO_ADD()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 40 '附加区分


                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.FRKUBN, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.FRKUBN, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                    End Select
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Builds the store/product statement, always keyed and grouped by A.TENPO and A.CD whatever
    ''' mintGroup holds. It covers only the configured company, not a company range. gblnDelete_Get
    ''' chooses between live rows only (DELDATE = 0) and deleted rows only (DELDATE &gt; 0).
    ''' </summary>
    Private Sub subMake_SQL_TENPO_SYOHN_MAIN(ByVal int取得 As Integer)
        '20120709 作成


        mstrSQL = ""
        '-----------------------------------------------------------------------
        mstrSQL_Head = " SELECT "
        mstrSQL_Head = mstrSQL_Head & gParaヒント(0).strHinto
        mstrSQL_Head = mstrSQL_Head & "  NVL(A.TENPO,  0 ) AS  " & mstr基本(C_店舗)
        mstrSQL_Head = mstrSQL_Head & " ,NVL(A.CD   ,  0 ) AS  " & mstr基本(C_商品)


        '-----------------------------------------------------------------------
        mstrSQL_Item = " "
        mstrSQL_From = " FROM  SYOHN A "
        mstrSQL_From5 = ""

        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社

        If gblnDelete_Get = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.DELDATE = 0 "
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.DELDATE > 0 "
        End If

        ' A gintSetDate of 0 means no cutoff; otherwise only rows whose SETDATE is at or below the
        ' value are kept.
        If gintSetDate <> 0 Then
            mstrSQL_Where = mstrSQL_Where & " AND A.SETDATE <= " & gintSetDate
        End If

        ' From5 and Where5 are cleared before any condition helper runs, so text from an earlier
        ' statement cannot carry over. They are concatenated right after mstrSQL_From and
        ' mstrSQL_Where.
        mstrSQL_Where5 = ""

        If gblnTanaJanFlag = True Then
            Call Sub商品条件追加_SYOHN()
        End If
        mstrSQL_Group = " GROUP BY A.TENPO , A.CD "
        Call subTable_Chk_Clear()


        Call subSYOHN_Item(int取得)
        Call subSYOHN_Where()

        mstrSQL = mstrSQL_Head _
                & mstrSQL_Item _
                & mstrSQL_From _
                & mstrSQL_From5 _
                & mstrSQL_Where _
                & mstrSQL_Where5 _
                & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Builds the TRTZM statement. It uses the same company filter as the expense builder, has no
    ''' hint in the head, and uses the subURIAGE key and filter helpers.
    ''' </summary>
    Private Sub SubMake_SQL_TORIOKI(ByVal int取得 As Integer)
        mstrSQL = ""
        '-----------------------------------------------------------------------
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  TRTZM A "
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "

        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If

        mstrSQL_Group = ""

        Call subTable_Chk_Clear()

        ' gintBaraType 0 keeps MKUBN values 0 and 1; any other value keeps 0 and 2.
        If gintBaraType = 0 Then
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
        End If

        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""

        ' The department condition takes precedence: when gblnTanaFlag is True, the product
        ' condition is not added even if gblnTanaJanFlag is also True.
        If gblnTanaFlag = True Then
            Call Sub部門条件追加()
        Else
            If gblnTanaJanFlag = True Then
                Call Sub商品条件追加()
            End If
        End If

        Call subURIAGE_基本()

        ' The item step can append the KUBN condition to mstrSQL_Where, so it runs before
        ' subURIAGE_Where adds the key filters.
        Call subTORIOKI_Item(int取得)

        Call subURIAGE_Where()

        mstrSQL = mstrSQL_Head _
                & mstrSQL_Item _
                & mstrSQL_From _
                & mstrSQL_From5 _
                & mstrSQL_Where _
                & mstrSQL_Where5 _
                & mstrSQL_Group
    End Sub
    ''' <summary>
    ''' Only int取得 = 55 produces anything: it limits rows to A.KUBN = 1 and lets subItemU_通常 add the
    ''' columns. Any other value leaves the items empty and adds no KUBN condition, so the statement
    ''' selects key columns only.
    ''' </summary>
    Private Sub subTORIOKI_Item(ByVal int取得 As Integer)

        Select Case int取得
            Case 55
                mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN = 1 "
                Call subItemU_通常(int取得)
        End Select

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer components are disposed only on explicit disposal; the base class call is
        ' made in every case.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pbrsyori = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(56, 104)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(148, 32)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "中　止"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 32)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "集計中です。しばらくお待ちください。"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pbrsyori
        '
        Me.pbrsyori.Location = New System.Drawing.Point(21, 62)
        Me.pbrsyori.Name = "pbrsyori"
        Me.pbrsyori.Size = New System.Drawing.Size(224, 24)
        Me.pbrsyori.TabIndex = 9
        '
        'mFrm集計明細
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(275, 161)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pbrsyori)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "mFrm集計明細"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Sets the caption with the product version and starts the common object from the application
    ''' folder. If the common object or the database fails to start, mbln強制終了 is set and the method
    ''' returns at once, leaving Shown to close the form.
    ''' </summary>
    Private Sub mFrm集計_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gstrVER = "(" & Me.ProductVersion & ")"
        Me.Text = "集計明細会社" & gstrVER
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH
        If gobjCommDB.pfc共通開始(True) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。", MsgBoxStyle.OkOnly)
            mbln強制終了 = True
            Exit Sub
        End If
        ' When the global connection is closed, the form opens its own and sets mblnDBOpen so
        ' FormClosed will close it. Otherwise it reuses the open one and leaves it open when the
        ' form closes.
        If gcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。", MsgBoxStyle.OkOnly)
                mbln強制終了 = True
                Exit Sub
            End If
            gcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = gcnnMate
            mblnDBOpen = False
        End If

        ' The three helper objects take the connection only after it has been settled above, so
        ' they all share the same connection and common object.
        mobjZAIDY.mcnnMate = gobjCommDB.mcnnMate
        mobjZAIDY.mobjcommDB = gobjCommDB
        mobjKMF.mcnnMate = gobjCommDB.mcnnMate
        mobjKMF.mobjcommDB = gobjCommDB
        mobjSNAME.mcnnMate = gobjCommDB.mcnnMate
        mobjSNAME.mobjcommDB = gobjCommDB

        Call gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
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

        ' Both lookups reuse entry 0 of mudtSNAME, filling in company, main and sub codes each
        ' time. When a lookup returns False, the value keeps its default of 0.
        gintSyohnTenpoLock = 0
        With mobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40
            If .fncその他名_get() = True Then
                gintSyohnTenpoLock = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
            End If
        End With

        gintZAITZ_Ros_Type = 0
        With mobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 366
            If .fncその他名_get() = True Then
                gintZAITZ_Ros_Type = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs the aggregation once and hands a sorted copy of the detail table to the global slot
    ''' numbered gintDataTableNo.
    ''' </summary>
    Private Sub mFrm集計_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim dtbSort As DataTable
        Dim dvwSort As DataView
        Dim drvSort As DataRowView

        ' After a failed start the form closes at once; FormClosed then sets gblnCancel.
        If mbln強制終了 = True Then
            Me.Close()
        Else
            Call SubWhereIn_TBSMK_Set()
            gblnCancel = False
            mdtb明細 = New DataTable
            Call subTableName_SET()
            If gblnCCD_To_KYAKU = True Then
                Call sub顧客CCD_TO_CD()
            End If
            Call subMain_Syori()
            ' Counted before sorting; the sorted copy holds the same rows. A cancelled or refused
            ' run counts 0, as fncDATA_Get sets it.
            gintRowCo = If(gblnCancel, 0, mdtb明細.Rows.Count)

            ' Clone copies only the schema; rows are then imported in the order of the view sorted
            ' by strSORT, so the stored table is already ordered.
            dtbSort = mdtb明細.Clone()
            dvwSort = mdtb明細.DefaultView
            dvwSort.Sort = strSORT
            For Each drvSort In dvwSort
                dtbSort.ImportRow(drvSort.Row)
            Next

            ' Only slots 1 to 5 exist; any other number stores nothing, and the result is lost
            ' when the working table is disposed.
            Select Case gintDataTableNo
                Case 1
                    gudtOutTable_1 = dtbSort
                Case 2
                    gudtOutTable_2 = dtbSort
                Case 3
                    gudtOutTable_3 = dtbSort
                Case 4
                    gudtOutTable_4 = dtbSort
                Case 5
                    gudtOutTable_5 = dtbSort
            End Select
            mdtb明細.Dispose()
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' After a forced end only gblnCancel is set, so the caller sees a cancelled run. Otherwise the
    ''' common services are ended, and the connection is closed only if this form opened it.
    ''' </summary>
    Private Sub mFrm集計_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If mbln強制終了 = True Then
            gblnCancel = True
        Else
            Call gobjCommDB.psb共通終了()
            If mblnDBOpen = True Then
                gobjCommDB.mcnnMate.Close()
            End If
        End If
    End Sub
End Class
