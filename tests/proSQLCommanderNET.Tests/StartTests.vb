''' <summary>J1 起動, J2 ODBC データソース一覧, J14 印刷</summary>
Public Class StartTests

    <Fact>
    Public Sub ConnectDialogListsDsnsOfOdbcIni()
        InitProgram()
        Dim lst = OpenConDialog().cmbDb.Items.Cast(Of Object).Select(Function(o) o.ToString).ToList
        Assert.Contains("SQLCMD_TEST:PostgreSQL Unicode", lst)
        Assert.Equal(0, MyProject.Forms.frmSQLCmdCon.TabCtrl.SelectedIndex)
        MyProject.Forms.frmSQLCmdCon.Hide()
    End Sub

    <Fact>
    Public Sub PrintShortcutSetsEvaluationMessage()
        InitProgram()
        Dim fData = MyProject.Forms.frmSQLCmdData
        Dim mKeyDown = GetType(frmSQLCmdData).GetMethod("frmSQLCmdData_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        mKeyDown.Invoke(fData, New Object() {fData, New KeyEventArgs(Keys.Control Or Keys.P)})
        Assert.Equal("評価中のため使用できません。", MyProject.Forms.frmSQLCmdPrt.lblMess.Text)
    End Sub

    ''' <summary>clsCmnFile: 空白のパスは "" (ODBC 時の GetDataSet)、無いファイルの複写・削除は例外にならない、"\" 区切りも分解できる。</summary>
    <Fact>
    Public Sub CmnFileRulesForBlankAndMissingPaths()
        InitProgram()
        Dim oCmn = g_clsCmnFile
        For Each sName As String In {oCmn.CnvFNBaseName("", False), oCmn.CnvFNExtensionName("", False), oCmn.CnvFNDriveName("", False),
                                     oCmn.CnvFNFolderName("", False), oCmn.CnvFNFullPathName("", False), oCmn.CnvFNFileName("", False)}
            Assert.Equal("", sName)
        Next
        Dim sDir As String = NewWorkDir()
        Dim sFile As String = sDir & "\rec.data.txt"
        Assert.False(oCmn.PrcFCCopy(sDir & "\none.ini", sFile))
        Assert.False(oCmn.PrcFCDelete(sFile))
        IO.File.WriteAllText(IO.Path.Combine(sDir, "rec.data.txt"), "x")
        Assert.Equal({"rec.data", "txt", "rec.data.txt", sDir, IO.Path.Combine(sDir, "rec.data.txt")},
                     {oCmn.CnvFNBaseName(sFile, False), oCmn.CnvFNExtensionName(sFile, False), oCmn.CnvFNFileName(sFile, False),
                      oCmn.CnvFNFolderName(sFile, False), oCmn.CnvFNFullPathName(sFile, False)})
        Assert.True(oCmn.ChkFNFile(sFile) And oCmn.ChkFNFolder(sDir) And oCmn.PrcFCCopy(sFile, sFile & "2") And oCmn.PrcFCDelete(sFile))
        Assert.False(oCmn.ChkFNFile(sFile))
    End Sub

End Class
