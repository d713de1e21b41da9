Imports System.IO

''' <summary>Start of the dialog through the common classes: settings, database, SNAME flags.</summary>
Public Class CommonClassTests

    <Fact>
    Public Sub StartReadsSettingsOpensDatabaseAndReadsSnameFlags()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO SNAME (KAISYA, MAIN, SUB, VALUE1) VALUES (1, 999, 40, 1), (1, 999, 366, 2), (2, 999, 40, 5)")
        Dim frm As mFrm集計明細会社DD = Dialog.Show(Sub(f) Return)
        Assert.False(frm.gblnCancel)
        Assert.Equal(0, Dialog.MessageCount)
        Assert.Equal(1, frm.gintIni会社)
        Assert.Equal(1, frm.gintSyohnTenpoLock)
        Assert.Equal(2, frm.gintZAITZ_Ros_Type)
        ' The start date comes from the database's clock.
        Assert.Equal(CInt(Format(Now, "yyyyMMdd")), frm.gintSTART_Date)
    End Sub

    <Fact>
    Public Sub StartFailuresShowTheirMessageAndCancel()
        Dim strSetting As String = Path.Combine(Dialog.AppPath, Dialog.SettingFile)
        Dim strText As String = File.ReadAllText(strSetting)
        Try
            File.Delete(strSetting)
            Dim frm As mFrm集計明細会社DD = Dialog.Show(Sub(f) f.gPara取得(23).blnGetFlag = True)
            Assert.Equal(1, Dialog.MessageCount)
            Assert.True(frm.gblnCancel)

            ' A database that does not answer.
            File.WriteAllText(strSetting, strText.Replace("localhost:5432", "localhost:1"))
            frm = Dialog.Show(Sub(f) f.gPara取得(23).blnGetFlag = True)
            Assert.Equal(1, Dialog.MessageCount)
            Assert.True(frm.gblnCancel)
        Finally
            File.WriteAllText(strSetting, strText)
        End Try
    End Sub

End Class
