Imports System.IO
Imports System.Xml
Imports Oracle.DataAccess.Client

Namespace Global.clsCommDB

    ''' <summary>
    ''' The settings that Load reads, one string each, filled from the element of the same name
    ''' (without "Xml") in the settings file Setting.xml.
    ''' </summary>
    Public Class cls初期設定
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
    End Class

    ''' <summary>
    ''' Settings, database connection, database clock and log file shared by the dialog and its
    ''' lookup classes.
    ''' </summary>
    Public Class mclsCommDB
        Public Const C_設定ファイル As String = "Setting.xml"

        Public mstrPATH As String = ""
        Public mcnnMate As OracleConnection = New OracleConnection
        Public Xml初期設定 As New cls初期設定
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer

        ''' <summary>
        ''' Reads the settings file in mstrPATH; False when it is missing or unreadable. With
        ''' blnLog the start is written to the log.
        ''' </summary>
        Public Function pfc共通開始(ByVal blnLog As Boolean) As Boolean
            Try
                Dim xmlDoc As New XmlDocument
                xmlDoc.Load(Path.Combine(mstrPATH, C_設定ファイル))
                For Each fld As Reflection.FieldInfo In GetType(cls初期設定).GetFields()
                    Dim xmlNode As XmlNode = xmlDoc.DocumentElement.SelectSingleNode(fld.Name.Substring(3))
                    fld.SetValue(Xml初期設定, If(xmlNode Is Nothing, "", xmlNode.InnerText))
                Next
            Catch ex As Exception
                Return False
            End Try
            If blnLog Then psbログ出力("開始")
            Return True
        End Function

        ''' <summary>Opens mcnnMate on the settings' database; False when it cannot.</summary>
        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
            Catch ex As Exception
                psbログ出力ERR("pfcDBOpen", Xml初期設定.Xmlオラクル, ex)
                Return False
            End Try
            Return True
        End Function

        ''' <summary>Sets mintSYSDATE (yyyymmdd) and mintSYSDATE_Time (hhmmss) from the database's clock.</summary>
        Public Function pfcGetSysdate() As Boolean
            Dim cmd As New OracleCommand("SELECT TO_CHAR(SYSDATE,'YYYYMMDD') , TO_CHAR(SYSDATE,'HH24MISS') FROM DUAL", mcnnMate)
            Dim rdr As OracleDataReader = cmd.ExecuteReader()
            Try
                If Not rdr.Read() Then Return False
                mintSYSDATE = CInt(rdr.GetString(0))
                mintSYSDATE_Time = CInt(rdr.GetString(1))
            Finally
                rdr.Close()
            End Try
            Return True
        End Function

        Public Sub psb共通終了()
            psbログ出力("終了")
        End Sub

        Public Sub psbログ出力(ByVal strMsg As String)
            Dim strDir As String = Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH & "")
            Directory.CreateDirectory(strDir)
            File.AppendAllText(Path.Combine(strDir, Xml初期設定.XmlLOG & ""), Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strMsg & vbCrLf)
        End Sub

        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strSQL As String, ByVal ex As Exception)
            psbログ出力("ERR " & strPGMID & " " & strSQL & " " & If(ex Is Nothing, "", ex.Message))
        End Sub
    End Class

End Namespace
