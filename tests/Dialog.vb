' Test helpers: rows put straight into the test database, and the dialog shown as a calling
' program shows it.
Imports System.IO
Imports System.Windows.Forms
Imports Oracle.DataAccess.Client

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Dialog

    ''' <summary>How many message boxes the last Show answered.</summary>
    Public MessageCount As Integer

    Sub New()
        ' An exception in the dialog fails the test instead of opening Mono's error window.
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        ' The dialog reads its settings from the folder of the running program, here the test
        ' host's; the settings file that ships with the library is put there.
        Dim strOut As String = AppDomain.CurrentDomain.BaseDirectory
        If Path.GetFullPath(strOut) <> Path.GetFullPath(AppPath) Then
            File.Copy(Path.Combine(strOut, SettingFile), Path.Combine(AppPath, SettingFile), True)
        End If
    End Sub

    Public Const SettingFile As String = clsCommDB.mclsCommDB.C_設定ファイル

    ''' <summary>The folder the dialog reads its settings from.</summary>
    Public ReadOnly Property AppPath As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    ''' <summary>The dialog's log file.</summary>
    Public ReadOnly Property LogFile As String
        Get
            Return Path.Combine(AppPath, "log", "FrmDD.log")
        End Get
    End Property

    ''' <summary>Runs statements on the database that the settings file names.</summary>
    Public Sub Exec(ByVal ParamArray strSQL() As String)
        Dim objCommDB As New clsCommDB.mclsCommDB With {.mstrPATH = AppPath}
        Assert.True(objCommDB.pfc共通開始(False))
        Assert.True(objCommDB.pfcDBOpen())
        Try
            For Each s As String In strSQL
                Call New OracleCommand(s, objCommDB.mcnnMate).ExecuteNonQuery()
            Next
        Finally
            objCommDB.mcnnMate.Close()
        End Try
    End Sub

    ''' <summary>Empties every table of the schema.</summary>
    Public Sub Clear()
        Exec("DO $$ DECLARE t record; BEGIN FOR t IN SELECT tablename FROM pg_tables WHERE schemaname = current_schema() LOOP EXECUTE 'TRUNCATE ' || t.tablename; END LOOP; END $$")
    End Sub

    ''' <summary>
    ''' Creates the dialog, resets its parameters, lets the test set them, shows it and returns
    ''' it once it has closed by itself. Each message box it opens is answered with OK; onTick,
    ''' when given, runs every 100 ms while it is open.
    ''' </summary>
    Public Function Show(ByVal setup As Action(Of mFrm集計明細会社DD), Optional ByVal onTick As Action(Of mFrm集計明細会社DD) = Nothing) As mFrm集計明細会社DD
        Dim frm As New mFrm集計明細会社DD
        frm.subPara_new()
        frm.gintDataTableNo = 1
        setup(frm)
        MessageCount = 0
        ' Two timers: under Mono a timer does not tick again while its own handler runs, so a
        ' message box that onTick opens is answered by the other.
        Using tmrAnswer As New Timer With {.Interval = 100}, tmrTick As New Timer With {.Interval = 100}
            AddHandler tmrAnswer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                        If f IsNot frm Then
                            MessageCount += 1
                            f.Close()
                        End If
                    Next
                End Sub
            AddHandler tmrTick.Tick, Sub() If onTick IsNot Nothing Then onTick(frm)
            tmrAnswer.Start()
            tmrTick.Start()
            frm.ShowDialog()
        End Using
        Return frm
    End Function

    ''' <summary>Shows the dialog for the given kinds, group keys and detail items; returns slot 1.</summary>
    Public Function Run(ByVal intKinds() As Integer, ByVal intGroups() As Integer, ByVal intItems() As Integer,
                        Optional ByVal setup As Action(Of mFrm集計明細会社DD) = Nothing) As DataTable
        Dim frm As mFrm集計明細会社DD = Show(
            Sub(f)
                For Each k As Integer In intKinds
                    f.gPara取得(k).blnGetFlag = True
                Next
                For i As Integer = 0 To intGroups.Length - 1
                    f.gPara基本(intGroups(i)).intGroup = i
                Next
                For Each k As Integer In intItems
                    f.gPara明細(k).blnGetFlag = True
                Next
                If setup IsNot Nothing Then setup(f)
            End Sub)
        Assert.False(frm.gblnCancel, If(File.Exists(LogFile), File.ReadAllText(LogFile), ""))
        Return frm.gudtOutTable_1
    End Function

    ''' <summary>Sets one filter range on a basic item.</summary>
    Public Sub Where(ByVal f As mFrm集計明細会社DD, ByVal int基本 As Integer, ByVal lngFrom As Long, ByVal lngTo As Long)
        f.gPara基本(int基本).blnWhereFlag = True
        f.gPara基本(int基本).lngFrom = lngFrom
        f.gPara基本(int基本).lngTo = lngTo
    End Sub

    ''' <summary>The rows of a table as "column=value,…" lines, for short comparisons.</summary>
    Public Function Rows(ByVal dtb As DataTable) As String()
        Return dtb.Rows.Cast(Of DataRow).Select(
            Function(r) String.Join(",", dtb.Columns.Cast(Of DataColumn).Select(
                Function(c) c.ColumnName & "=" & Convert.ToString(r(c))))).ToArray()
    End Function

End Module
