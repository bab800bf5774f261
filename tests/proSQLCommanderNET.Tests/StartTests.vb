''' <summary>J1 起動, J2 ODBC データソース一覧, J14 印刷</summary>
Public Class StartTests

    <Fact>
    Public Sub ConnectDialogListsDsnsOfOdbcIni()
        InitProgram()
        MyProject.Forms.frmSQLCmdCon.cmbDb.Items.Clear()
        ShowAndClose(MyProject.Forms.frmSQLCmdCon)
        Dim lst = MyProject.Forms.frmSQLCmdCon.cmbDb.Items.Cast(Of Object).Select(Function(o) o.ToString).ToList
        Assert.Contains("SQLCMD_TEST:PostgreSQL Unicode", lst)
        Assert.Equal(0, MyProject.Forms.frmSQLCmdCon.TabCtrl.SelectedIndex)
    End Sub

    <Fact>
    Public Sub PrintShortcutSetsEvaluationMessage()
        InitProgram()
        Dim fData = MyProject.Forms.frmSQLCmdData
        Dim mKeyDown = GetType(frmSQLCmdData).GetMethod("frmSQLCmdData_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        mKeyDown.Invoke(fData, New Object() {fData, New KeyEventArgs(Keys.Control Or Keys.P)})
        Assert.Equal("評価中のため使用できません。", MyProject.Forms.frmSQLCmdPrt.lblMess.Text)
    End Sub

End Class
