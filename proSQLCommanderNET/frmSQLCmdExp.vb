''' <summary>
''' Exports the current query result to a file in one of six formats. On load, the form enables the
''' format radio buttons allowed for the connection. Each change of format sets sExpType, resets the
''' option check boxes and swaps the file extension. The export button, or Ctrl+Enter, runs
''' ChkExpData and then PutExpMain, which filters and sorts the rows into a DataView and hands it,
''' with the options, to the shared g_clsExpData object. The button caption and
''' g_clsExpData.ptyStpFlg hold the running and stop state, and the key handlers use p_iKeyCan to
''' swallow the key press that follows a handled key.
''' </summary>
Public Class frmSQLCmdExp
    ''' <summary>
    ''' Current format code, kept in step with the checked radio button; it is passed as the export
    ''' mode and, lowercased, used as the file extension.
    ''' </summary>
    Dim sExpType As String = "CSV"
    ''' <summary>
    ''' Set to 1 by KeyDown when it acts on a key, so the KeyPress that follows is marked handled
    ''' and the key's character is not typed into the focused control.
    ''' </summary>
    Dim p_iKeyCan As Integer = 0

    ''' <summary>
    ''' 終了
    ''' </summary>
    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        ' Also reached from KeyDown when Escape is pressed.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExp.Click
        ' Any runtime error jumps to L1, so the caption, stop flag and group boxes are restored on
        ' every path, and L1 shows the error.
        On Error GoTo L1
        ' The button caption doubles as the running state: a click while it reads 中止 only raises
        ' the shared stop flag and returns, leaving the restore at L1 to the run already in
        ' progress.
        If cmdExp.Text = "中止" Then
            g_clsExpData.ptyStpFlg = True
            Exit Sub
        Else
            cmdExp.Text = "中止"
            g_clsExpData.ptyStpFlg = False
        End If

        ' ChkExpData returns False with its own message already in lblMess.
        If ChkExpData() = False Then
            GoTo L1
        End If

        ' PutExpMain leaves its own message in lblMess when it returns False.
        If PutExpMain() = False Then
            GoTo L1
        End If

        ' A stop requested during the export skips the success message, so whatever g_clsExpData
        ' left in lblMess stays shown.
        If g_clsExpData.ptyStpFlg = True Then
            GoTo L1
        Else
            lblMess.Text = g_clsExpData.ptyErrMess
        End If
L1:
        ' Err.Number is non-zero only when a runtime error brought control here; the explicit GoTo
        ' L1 jumps keep the message the failing step wrote.
        If Err.Number <> 0 Then lblMess.Text = "データ出力に失敗しました。 /" & Err.Description
        cmdExp.Text = "出力"
        g_clsExpData.ptyStpFlg = False
        cmdEnd.Enabled = True
        GroupBox1.Enabled = True
        GroupBox2.Enabled = True
        GroupBox3.Enabled = True

    End Sub

    ''' <summary>
    ''' 初期表示処理
    ''' </summary>
    Private Sub frmSQLCmdExp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        cmdExp.Enabled = True
        GroupBox1.Enabled = True
        GroupBox2.Enabled = True
        GroupBox3.Enabled = True

        proBar.Value = 0

        ' Mode 0 enables every format; otherwise ParamFileType picks them. Types 2 and 4 disable
        ' Dat, Sch and Cob, types 3 and 5 to 8 disable only Dat and Sch, types 0 and 1 enable all,
        ' and any other value leaves the buttons as they are.
        If g_iConMode = 0 Then
            rdoExpCsv.Enabled = True
            rdoExpDat.Enabled = True
            rdoExpXls.Enabled = True
            rdoExpIns.Enabled = True
            rdoExpSch.Enabled = True
            rdoExpCob.Enabled = True
        Else
            Select Case ParamFileType
                Case 0  'Oracle8i
                    rdoExpCsv.Enabled = True
                    rdoExpDat.Enabled = True
                    rdoExpXls.Enabled = True
                    rdoExpIns.Enabled = True
                    rdoExpSch.Enabled = True
                    rdoExpCob.Enabled = True
                Case 1  'Oracle9i～
                    rdoExpCsv.Enabled = True
                    rdoExpDat.Enabled = True
                    rdoExpXls.Enabled = True
                    rdoExpIns.Enabled = True
                    rdoExpSch.Enabled = True
                    rdoExpCob.Enabled = True
                Case 2  'MSDE2000
                    rdoExpCsv.Enabled = True
                    rdoExpDat.Enabled = False
                    rdoExpXls.Enabled = True
                    rdoExpIns.Enabled = True
                    rdoExpSch.Enabled = False
                    rdoExpCob.Enabled = False
                Case 3  'MSDE2005
                    rdoExpCsv.Enabled = True
                    rdoExpDat.Enabled = False
                    rdoExpXls.Enabled = True
                    rdoExpIns.Enabled = True
                    rdoExpSch.Enabled = False
                    rdoExpCob.Enabled = True
                Case 4  'SQLServerExp 2005
                    rdoExpCsv.Enabled = True
                    rdoExpDat.Enabled = False
                    rdoExpXls.Enabled = True
                    rdoExpIns.Enabled = True
                    rdoExpSch.Enabled = False
                    rdoExpCob.Enabled = False
                Case 5  'SQLServerExp 2008
                    rdoExpCsv.Enabled = True
                    rdoExpDat.Enabled = False
                    rdoExpXls.Enabled = True
                    rdoExpIns.Enabled = True
                    rdoExpSch.Enabled = False
                    rdoExpCob.Enabled = True
                Case 6  'SQLServerExp 2012
                    rdoExpCsv.Enabled = True
                    rdoExpDat.Enabled = False
                    rdoExpXls.Enabled = True
                    rdoExpIns.Enabled = True
                    rdoExpSch.Enabled = False
                    rdoExpCob.Enabled = True
                Case 7  'SQLServerExp 2014
                    rdoExpCsv.Enabled = True
                    rdoExpDat.Enabled = False
                    rdoExpXls.Enabled = True
                    rdoExpIns.Enabled = True
                    rdoExpSch.Enabled = False
                    rdoExpCob.Enabled = True
                Case 8  'SQLServerOve
                    rdoExpCsv.Enabled = True
                    rdoExpDat.Enabled = False
                    rdoExpXls.Enabled = True
                    rdoExpIns.Enabled = True
                    rdoExpSch.Enabled = False
                    rdoExpCob.Enabled = True
            End Select
        End If

        ' Checking CSV raises CheckedChanged only if CSV was not already checked; when it fires,
        ' rdoControl_CheckedChanged sets sExpType, the option boxes and the file extension.
        rdoExpCsv.Checked = True
        p_iKeyCan = 0

    End Sub

    ''' <summary>
    ''' 事前チェック
    ''' </summary>
    Private Function ChkExpData() As Boolean

        ' Each failed check leaves the function with its default result of False; True is returned
        ' only after all three pass: a non-blank name, an existing folder and a file that does not
        ' exist yet.
        If Trim(txtExpFile.Text) = "" Then
            lblMess.Text = "出力先ファイル名を指定してください。"
            Exit Function
        End If

        If g_clsCmnFile.ChkFNFolder(g_clsCmnFile.CnvFNFolderName(txtExpFile.Text, False)) = False Then
            lblMess.Text = "出力先フォルダが存在しません。"
            Exit Function
        End If

        If g_clsCmnFile.ChkFNFile(g_clsCmnFile.CnvFNFullPathName(txtExpFile.Text, False)) = True Then
            lblMess.Text = "出力先ファイルが既に存在します。"
            Exit Function
        End If

        ChkExpData = True
    End Function

    ''' <summary>
    ''' 出力データ作成
    ''' </summary>
    Private Function PutExpMain() As Boolean
        Dim addDataTable As System.Data.DataTable
        Dim addDataView As System.Data.DataView
        Dim exeResult As Boolean

        '入力コントロール使用不可
        cmdEnd.Enabled = False
        GroupBox1.Enabled = False
        GroupBox2.Enabled = False
        GroupBox3.Enabled = False

        ' Rows come either from the LINQ result, copied into a new table, or from the first table
        ' of the connection's data set.
        If UseLinqSql = True Then

            ' CopyToDataTable throws when LinqRows has no rows. The caller's On Error then sends
            ' that case to L1, which shows the error.
            addDataTable = LinqRows.CopyToDataTable()

            addDataView = New System.Data.DataView(addDataTable)

        Else

            addDataView = New System.Data.DataView(g_clsConData.ptyDatSet.Tables(0))

        End If

        ' The global filter and sort expressions are applied to the view, so the export sees the
        ' same subset and order, and Count below counts only the filtered rows.
        addDataView.RowFilter = g_sFilter
        addDataView.Sort = g_sSorter

        ' With no row to write, nothing is exported; L1 re-enables the groups disabled above.
        If addDataView.Count = 0 Then
            lblMess.Text = "出力するデータがありません。"
            Exit Function
        End If

        ' The shared export object is cleared before its properties are set, so no value from an
        ' earlier export is carried over.
        g_clsExpData.Clear()

        g_clsExpData.ptyConMode = sExpType
        g_clsExpData.ptyDatTbl = addDataView
        g_clsExpData.ptyExpFile = txtExpFile.Text
        g_clsExpData.ptyFldInfo = g_clsConData.g_fldInfo
        g_clsExpData.ptyTblName = g_sTblName

        ' A disabled check box still reports its Checked value, so the defaults that setOptEnabled
        ' fixed for the format are passed on even when the user could not change them.
        g_clsExpData.ptyBTitle = chkOptTitle.Checked
        g_clsExpData.ptyBCrlf = chkOptCrlf.Checked
        g_clsExpData.ptyBSemi = chkOptSemi.Checked
        g_clsExpData.ptyBQuoChr = chkOptQuoChr.Checked
        g_clsExpData.ptyBLtrim = chkOptLtrim.Checked
        g_clsExpData.ptyBRtrim = chkOptRtrim.Checked
        g_clsExpData.ptyBQuoNum = chkOptQuoNum.Checked
        g_clsExpData.ptyBZerSet = chkOptZerSet.Checked
        g_clsExpData.ptyBZerCut = chkOptZerCut.Checked

        ' Validation runs before writing; its message is shown whether or not it passed.
        exeResult = g_clsExpData.ChkAllPropaty()
        lblMess.Text = g_clsExpData.ptyErrMess

        If exeResult = False Then
            Exit Function
        End If

        ' The progress bar is handed to the export object.
        exeResult = g_clsExpData.PutExpMain(proBar)
        lblMess.Text = g_clsExpData.ptyErrMess

        If exeResult = False Then
            Exit Function
        End If

        ' The view is disposed only after a successful export.
        addDataView.Dispose()
        addDataView = Nothing

        Return True
     
    End Function

    Private Sub rdoControl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoExpCsv.CheckedChanged, rdoExpDat.CheckedChanged, rdoExpXls.CheckedChanged, rdoExpIns.CheckedChanged, rdoExpSch.CheckedChanged, rdoExpCob.CheckedChanged
        ' The handler fires for both the button being unchecked and the one being checked; each
        ' time the checked button decides, so a switch computes the same result twice.
        If rdoExpCsv.Checked = True Then
            sExpType = "CSV"
        End If
        If rdoExpDat.Checked = True Then
            sExpType = "TXT"
        End If
        If rdoExpXls.Checked = True Then
            sExpType = "XLS"
        End If
        If rdoExpIns.Checked = True Then
            sExpType = "SQL"
        End If
        If rdoExpSch.Checked = True Then
            sExpType = "INI"
        End If
        If rdoExpCob.Checked = True Then
            sExpType = "COB"
        End If

        setOptEnabled(sExpType)
        ' Changing the format swaps the extension, so C:\work\emp.csv becomes C:\work\emp.xls for
        ' XLS. A blank name, or one whose folder does not exist, clears the text box.
        txtExpFile.Text = cnvTxtFile(txtExpFile.Text, sExpType)

    End Sub

    ''' <summary>
    ''' 出力形式オプション
    ''' </summary>
    Private Function setOptEnabled(ByVal h_sExpType As String) As Boolean

        ' All options are cleared first, and then the defaults for the format are checked; any
        ' choice the user made before switching formats is lost.
        chkOptTitle.Checked = False
        chkOptCrlf.Checked = False
        chkOptSemi.Checked = False
        chkOptQuoChr.Checked = False
        chkOptLtrim.Checked = False
        chkOptRtrim.Checked = False
        chkOptQuoNum.Checked = False
        chkOptZerSet.Checked = False
        chkOptZerCut.Checked = False

        Select Case h_sExpType
            Case "CSV"
                chkOptTitle.Checked = True
                chkOptCrlf.Checked = True
                chkOptQuoChr.Checked = True
                chkOptLtrim.Checked = True
                chkOptRtrim.Checked = True
                chkOptZerCut.Checked = True
            Case "TXT"
                chkOptZerSet.Checked = True
            Case "XLS"
                chkOptTitle.Checked = True
                chkOptCrlf.Checked = True
                chkOptLtrim.Checked = True
                chkOptRtrim.Checked = True
                chkOptZerCut.Checked = True
            Case "SQL"
                chkOptTitle.Checked = True
                chkOptSemi.Checked = True
                chkOptCrlf.Checked = True
                chkOptZerSet.Checked = True
            Case "INI"
                chkOptTitle.Checked = True
                chkOptCrlf.Checked = True
            Case "COB"
                chkOptTitle.Checked = True
                chkOptCrlf.Checked = True
        End Select

        ' The blocks below set only whether the user may change each option. For example, CSV
        ' checks Crlf but disables it, and TXT checks ZerSet but disables it, so those values are
        ' fixed for the format.
        Select Case h_sExpType
            Case "CSV", "XLS", "SQL"
                chkOptTitle.Enabled = True
            Case Else
                chkOptTitle.Enabled = False
        End Select

        Select Case h_sExpType
            Case "TXT"
                chkOptCrlf.Enabled = True
            Case Else
                chkOptCrlf.Enabled = False
        End Select

        Select Case h_sExpType
            Case "SQL"
                chkOptSemi.Enabled = True
            Case Else
                chkOptSemi.Enabled = False
        End Select

        Select Case h_sExpType
            Case "CSV"
                chkOptQuoChr.Enabled = True
            Case Else
                chkOptQuoChr.Enabled = False
        End Select

        Select Case h_sExpType
            Case "CSV", "XLS", "SQL"
                chkOptLtrim.Enabled = True
            Case Else
                chkOptLtrim.Enabled = False
        End Select

        Select Case h_sExpType
            Case "CSV", "XLS", "SQL"
                chkOptRtrim.Enabled = True
            Case Else
                chkOptRtrim.Enabled = False
        End Select

        Select Case h_sExpType
            Case "CSV"
                chkOptQuoNum.Enabled = True
            Case Else
                chkOptQuoNum.Enabled = False
        End Select

        Select Case h_sExpType
            Case "CSV", "XLS", "SQL"
                chkOptZerSet.Enabled = True
            Case Else
                chkOptZerSet.Enabled = False
        End Select

        Select Case h_sExpType
            Case "CSV", "XLS", "SQL"
                chkOptZerCut.Enabled = True
            Case Else
                chkOptZerCut.Enabled = False
        End Select

        ' The result is always True.
        setOptEnabled = True

    End Function

    ''' <summary>
    ''' 出力ファイル名変換処理
    ''' </summary>
    Private Function cnvTxtFile(ByVal h_sFileName As String, ByVal h_sExpType As String) As String
        Dim sBuff As String = ""

        ' An empty string is returned when the name is blank or its folder does not exist, and the
        ' caller writes that empty string into the text box.
        If h_sFileName.Trim = "" Then
            Return sBuff
        End If
        If g_clsCmnFile.ChkFNFolder(g_clsCmnFile.CnvFNFolderName(h_sFileName, False)) = False Then
            Return sBuff
        End If

        ' The path is rebuilt as folder, backslash, base name, a dot and the lowercased format
        ' code, so the type COB gives the extension .cob.
        sBuff = g_clsCmnFile.CnvFNFolderName(h_sFileName, False)

        sBuff = sBuff & "\" & g_clsCmnFile.CnvFNBaseName(h_sFileName, False)
        sBuff = sBuff & "." & h_sExpType.ToLower

        Return sBuff

    End Function


    Private Sub cmdExpFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExpFile.Click
        ' Any runtime error in this handler skips to L0 and is not reported.
        On Error GoTo L0

        CDlgSave.Title = "出力先ファイルの指定"

        ' Without a usable folder in the text box, the dialog starts in the application directory
        ' for mode 0, or otherwise in the folder of ParamFileName.
        If Trim(txtExpFile.Text) = "" Or g_clsCmnFile.ChkFNFolder(g_clsCmnFile.CnvFNFolderName(txtExpFile.Text, False)) = False Then
            If g_iConMode = 0 Then  'ACCESS
                CDlgSave.InitialDirectory = My.Application.Info.DirectoryPath
            Else
                CDlgSave.InitialDirectory = g_clsCmnFile.CnvFNFolderName(ParamFileName, False)
            End If
        Else
            CDlgSave.InitialDirectory = g_clsCmnFile.CnvFNFolderName(txtExpFile.Text, False)
        End If

        If txtExpFile.Text.Length > 0 Then
            ' The dialog is pre-filled with the current base name and the extension of the
            ' selected format.
            CDlgSave.FileName = g_clsCmnFile.CnvFNBaseName(txtExpFile.Text, False) & "." & sExpType.ToLower
        Else
            CDlgSave.FileName = ""
        End If

        CDlgSave.Filter = OUT_FILTER

        CDlgSave.FilterIndex = 1
        CDlgSave.RestoreDirectory = False
        CDlgSave.CheckFileExists = False
        CDlgSave.CheckPathExists = True
        CDlgSave.ShowDialog()

        ' The dialog result is not checked. The directory separator test accepts only a name that
        ' includes a folder, so a bare base name left in FileName does not replace the text box.
        If CDlgSave.FileName <> "" Then
            If InStrRev(CDlgSave.FileName, IO.Path.DirectorySeparatorChar) > 0 Then
                txtExpFile.Text = cnvTxtFile(CDlgSave.FileName, sExpType)
            End If
        End If

L0:
        ' The error handler is turned off before the handler returns.
        On Error GoTo 0

    End Sub

    Private Sub frmSQLCmdExp_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim iFor As Integer

        Select Case e.KeyCode
            Case Windows.Forms.Keys.Enter
                ' Ctrl+Enter starts the export only while the export button is enabled; a plain
                ' Enter inside a group box is turned into Tab, so it moves the focus to the next
                ' control.
                If e.Control And cmdExp.Enabled = True Then
                    p_iKeyCan = 1
                    cmdExp_Click(sender, e)
                Else
                    For iFor = 1 To Me.Controls.Count
                        ' Only the form's direct child controls are scanned, and the test is on
                        ' the first eight characters of the name, so any top-level control named
                        ' GroupBox… that holds the focus qualifies.
                        If Me.Controls(iFor - 1).ContainsFocus AndAlso Mid(Me.Controls(iFor - 1).Name, 1, 8) = "GroupBox" Then
                            p_iKeyCan = 1
                            SendKeys.Send("{TAB}")
                        End If
                    Next
                End If

            Case Windows.Forms.Keys.Space
                ' Space in the file name box opens the save dialog instead of typing a space.
                If txtExpFile.ContainsFocus = True Then
                    p_iKeyCan = 1
                    cmdExpFile_Click(sender, e)
                End If

            Case Windows.Forms.Keys.Escape
                e.Handled = True
                cmdEnd_Click(sender, e)

        End Select

    End Sub

    Private Sub frmSQLCmdExp_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' The key press that follows a key KeyDown acted on is swallowed once, and the flag is
        ' reset.
        If p_iKeyCan = 1 Then
            e.Handled = True
            p_iKeyCan = 0
        End If
    End Sub
End Class
