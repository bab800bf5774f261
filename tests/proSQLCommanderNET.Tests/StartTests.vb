Imports System.IO

''' <summary>起動, ODBC データソース一覧, 印刷</summary>
Public Class StartTests

    ''' <summary>
    ''' Opens a freshly loaded connect dialog after InitProgram has pointed unixODBC at the test
    ''' odbc.ini, and checks that its data sources are listed and that it starts on the first tab.
    ''' </summary>
    <Fact>
    Public Sub ConnectDialogListsDsnsOfOdbcIni()
        InitProgram()
        ' Each combo item is turned into its ToString text, so the assertion compares the
        ' "DSN:driver" text shown in the list rather than the item objects.
        Dim lst = OpenConDialog().cmbDb.Items.Cast(Of Object).Select(Function(o) o.ToString).ToList
        Assert.Contains("SQLCMD_TEST:PostgreSQL Unicode", lst)
        Assert.Equal(0, MyProject.Forms.frmSQLCmdCon.TabCtrl.SelectedIndex)
        ' Hiding keeps the default instance alive; the next OpenConDialog disposes it and builds a
        ' new one.
        MyProject.Forms.frmSQLCmdCon.Hide()
    End Sub

    <Fact>
    Public Sub PrintShortcutSetsEvaluationMessage()
        InitProgram()
        Dim fData = MyProject.Forms.frmSQLCmdData
        ' The KeyDown handler is not public, so reflection needs NonPublic Or Instance; Ctrl+P is
        ' passed as one combined KeyData value.
        Dim mKeyDown = GetType(frmSQLCmdData).GetMethod("frmSQLCmdData_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        mKeyDown.Invoke(fData, New Object() {fData, New KeyEventArgs(Keys.Control Or Keys.P)})
        ' The test reads the print form's label afterwards, expecting the Ctrl+P handler to have
        ' set this message on it.
        Assert.Equal("評価中のため使用できません。", MyProject.Forms.frmSQLCmdPrt.lblMess.Text)
    End Sub

    ''' <summary>clsCmnFile: 空白のパスは "" (ODBC 時の GetDataSet)、無いファイルの複写・削除は例外にならない、"\" 区切りも分解できる。</summary>
    <Fact>
    Public Sub CmnFileRulesForBlankAndMissingPaths()
        InitProgram()
        Dim oCmn = g_clsCmnFile
        ' Each converter is given an empty path, and every result must be an empty string.
        For Each sName As String In {oCmn.CnvFNBaseName("", False), oCmn.CnvFNExtensionName("", False), oCmn.CnvFNDriveName("", False),
                                     oCmn.CnvFNFolderName("", False), oCmn.CnvFNFullPathName("", False), oCmn.CnvFNFileName("", False)}
            Assert.Equal("", sName)
        Next
        Dim sDir As String = NewWorkDir()
        Dim sFile As String = sDir & "\rec.data.txt"
        ' Copying from a source that does not exist, and deleting a file that does not exist yet,
        ' must both return False instead of throwing.
        Assert.False(oCmn.PrcFCCopy(sDir & "\none.ini", sFile))
        Assert.False(oCmn.PrcFCDelete(sFile))
        ' The file is created with Path.Combine, while sFile joins with "\", so the converters
        ' below must take the "\" form apart and reach the same file.
        IO.File.WriteAllText(IO.Path.Combine(sDir, "rec.data.txt"), "x")
        ' Only the last dot splits off the extension ("rec.data" and "txt"); the full path is
        ' expected in the platform's Path.Combine form.
        Assert.Equal({"rec.data", "txt", "rec.data.txt", sDir, IO.Path.Combine(sDir, "rec.data.txt")},
                     {oCmn.CnvFNBaseName(sFile, False), oCmn.CnvFNExtensionName(sFile, False), oCmn.CnvFNFileName(sFile, False),
                      oCmn.CnvFNFolderName(sFile, False), oCmn.CnvFNFullPathName(sFile, False)})
        ' And, unlike AndAlso, evaluates all four calls, so the copy to "rec.data.txt2" and the
        ' delete both run even if an earlier check is False.
        Assert.True(oCmn.ChkFNFile(sFile) And oCmn.ChkFNFolder(sDir) And oCmn.PrcFCCopy(sFile, sFile & "2") And oCmn.PrcFCDelete(sFile))
        Assert.False(oCmn.ChkFNFile(sFile))
    End Sub

    ''' <summary>ODBC ボタンが stubs の odbcad32.exe を起動し、ダイアログはそのまま使える。</summary>
    <Fact>
    Public Sub OdbcButtonRunsAdministratorStandIn()
        ' The stubs folder sits beside the tests folder, under the parent of TestsDir.
        Dim sStubs As String = Path.Combine(Path.GetDirectoryName(TestsDir()), "stubs")
        ' Prepending puts the stubs folder ahead of every existing PATH entry; the change applies
        ' to the whole test process, including later tests.
        Environment.SetEnvironmentVariable("PATH", sStubs & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Dim fCon = OpenConDialog()
        CallHandler(fCon, "cmdODBC_Click")
        ' The dialog must still be visible after the click, so the handler neither closed it nor
        ' ended with an exception.
        Assert.True(fCon.Visible)
        fCon.Hide()
    End Sub

    ''' <summary>引数なしの起動 (mono で exe を実行): 例外で終わらず、画面を開いたまま動き続ける。</summary>
    <Fact>
    Public Sub StartWithoutArgumentKeepsRunning()
        Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Both output streams are redirected so their text can serve as the failure message.
        Dim oInfo As New ProcessStartInfo("mono", Path.Combine(sDir, "proSQLCommanderNET.exe")) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = sDir}
        Using oProc As Process = Process.Start(oInfo)
            ' Still running after 5000 ms counts as success; the process is then killed so it does
            ' not outlive the test.
            Dim bExited As Boolean = oProc.WaitForExit(5000)
            If Not bExited Then oProc.Kill()
            Dim sOut As String = oProc.StandardOutput.ReadToEnd & oProc.StandardError.ReadToEnd
            Assert.False(bExited, sOut)
            Assert.DoesNotContain("Unhandled Exception", sOut)
        End Using
    End Sub

    ''' <summary>未接続のメイン画面が前面に来ると接続ダイアログが開く。</summary>
    <Fact>
    Public Sub MainWindowActivatedOpensConnectDialog()
        InitProgram()
        ' Disposing first makes the next access create a new default instance whose Load runs
        ' again.
        MyProject.Forms.frmSQLCmdCon.Dispose()
        Dim fCon = MyProject.Forms.frmSQLCmdCon
        Dim iItems As Integer = 0
        ' ConnectionStatus 0 is set before the Activated handler runs; the test expects that
        ' handler to open the connect dialog in this state.
        ConnectionStatus = 0
        ' WhenShown records the item count once the dialog appears and then closes it, which lets
        ' the Activated handler's call return.
        WhenShown(fCon, Sub() iItems = fCon.cmbDb.Items.Count,
                  Sub() CallHandler(MyProject.Forms.frmSQLCmdMain, "frmSQLCmdMain_Activated"))
        ' A non-zero count shows that the dialog was shown and its list was loaded.
        Assert.True(iItems > 0)
        Assert.StartsWith("proSQLCommander.NET Ver", MyProject.Forms.frmSQLCmdMain.Text)
    End Sub

    ''' <summary>メイン・結果・フィルタ・ソート・LINQ の画面: 開いたとき、下端のボタンや状態行は画面の内にあり、入力欄や表はその上。</summary>
    <Fact>
    Public Sub FormsPlaceBottomControlsWhenShown()
        InitProgram()
        ' The status is set to -1, not the 0 used in the test that expects the connect dialog to
        ' open.
        ConnectionStatus = -1
        Dim fMain As New frmSQLCmdMain, fData As New frmSQLCmdData, fFil As New frmSQLCmdFilter, fSrt As New frmSQLCmdSort, fLnq As New frmSQLCmdLinq
        ' 上の入力欄や表と、下端のボタンや状態行の組
        Dim oCtl() As Control = {fMain.txtSQL, fMain.cmdEnd, fData.grdData, fData.txtMess, fFil.txtSQL, fFil.cmdEnd,
                                 fSrt.txtSQL, fSrt.cmdEnd, fLnq.txtSQL, fLnq.cmdEnd}
        ' The array holds pairs (upper control, bottom control), so Step 2 visits each form once.
        For iCtl As Integer = 0 To oCtl.Length - 1 Step 2
            Dim oForm As Form = oCtl(iCtl).FindForm
            oForm.Show()
            Try
                ' Location is relative to the bottom control's parent, so it is converted to
                ' screen and then to form client coordinates before being compared with
                ' ClientSize.
                Dim iTop As Integer = oForm.PointToClient(oCtl(iCtl + 1).Parent.PointToScreen(oCtl(iCtl + 1).Location)).Y
                ' Two conditions must hold: the bottom control fits inside the client area, and
                ' the upper control ends at or above it; for example a message like
                ' "frmSQLCmdMain: 300 310+25 / 340" means 310+25 ≤ 340 and 300 ≤ 310.
                Assert.True(iTop + oCtl(iCtl + 1).Height <= oForm.ClientSize.Height And oCtl(iCtl).Bottom <= iTop,
                            oForm.Name & ": " & oCtl(iCtl).Bottom & " " & iTop & "+" & oCtl(iCtl + 1).Height & " / " & oForm.ClientSize.Height)
            Finally
                ' Closing in Finally keeps a failed assertion from leaving the form open for later
                ' pairs and tests.
                oForm.Close()
            End Try
        Next
    End Sub

End Class
