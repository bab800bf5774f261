' A connection dialog that collects either an ODBC data source with a user and password (tab 0) or
' a data file with its file type and copybook (tab 1). The values are copied into shared Param*
' and g_* globals before OpenConnection is called. On load, SetInit fills cmbDb with the machine's
' ODBC data sources and reads the saved connection list. After a successful connect, the main
' form's caption, button and SQL box are updated, the chosen connection is saved back to a list
' file, and the dialog closes. ConnectionStatus is set to 1 on success and -1 on cancel. Two flag
' fields pair each KeyDown with the KeyPress that follows it, so a key used as a shortcut is not
' also typed.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Resources
Imports CrystalDecisions.CrystalReports.Engine
Public Class frmSQLCmdCon

    ''' <summary>
    ''' Set to 1 by the form's KeyDown handler when it acts on a key. The form's KeyPress handler
    ''' then marks the matching character handled and resets the flag to 0.
    ''' </summary>
    Private p_iKeyCan As Short = 0
    ''' <summary>
    ''' Set to 1 by txtCtrl_KeyDown on Enter and consumed by txtCtrl_KeyPress, which turns that
    ''' Enter into a TAB.
    ''' </summary>
    Private p_iFcsCan As Short = 0

    Private Sub cmdCon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCon.Click

        ' The tab index is the connection mode: 0 means database and anything else means file.
        ' g_iConMode is read again below to choose the message and which list file to update.
        g_iConMode = TabCtrl.SelectedIndex
        lblMess.Text = IIf(g_iConMode = 0, "データベース", "ファイルデータ") _
                        & "に接続中です．．．"
        'コントロール遷移時に表示を更新（ここで更新しないと表示が戻らない）
        Application.DoEvents()

        ' cmbDb entries have the form "DSN:description", as built by SetInit. For example,
        ' "Sales:SQL Server" gives ParamDsn "Sales" and ParamDriver "SQL Server". Split breaks on
        ' every colon, so only the text between the first and second colon becomes the driver.
        ' With no colon, the driver is the whole DSN text.
        ParamDsn = Trim(Split(cmbDb.Text, ":")(0))
        ParamDriver = If(InStr(cmbDb.Text, ":") > 0, Trim(Split(cmbDb.Text, ":")(1)), ParamDsn)
        g_sPraUid = Trim(txtUser.Text)
        ParamPassword = Trim(txtPass.Text)
        ParamFileType = cmbFle.SelectedIndex
        ParamFileName = Trim(txtFile.Text)
        ParamCopybookFile = Trim(txtCopy.Text)

        '  接続処理
        If Not OpenConnection("") Then
            ' The failure text is put in front of the "connecting" message. The dialog then stays
            ' open and ConnectionStatus is left unchanged, so the user can retry.
            lblMess.Text = IIf(g_iConMode = 0, "データベース", "ファイルデータ") _
                           & "接続に失敗しました。" & vbCrLf & lblMess.Text
            Exit Sub
        End If

        ' Set only after OpenConnection succeeds. cmdEnd_Click sets -1 instead.
        ConnectionStatus = 1

        ' メイン画面にタイトル等を反映する．
        frmSQLCmdMain.cmdCon.Text = "切断"
        frmSQLCmdMain.lblMess.Text = """" & g_clsConData.ptyConName & """ に接続しました。"
        frmSQLCmdMain.Text = My.Application.Info.ProductName _
                             & " Ver" & My.Application.Info.Version.ToString _
                             & " /[" & g_clsConData.ptyConName & "]"

        ' このプログラムのデータベース一覧を更新する．
        If g_iConMode = 0 Then
            ' The connection is saved to the list file that GetConList reads in SetInit and
            ' cmbDb_SelectedIndexChanged. In file mode, the data file and copybook pair is saved
            ' instead, for GetCpyList in txtFile_TextChanged.
            UpdConList(My.Application.Info.DirectoryPath & "\" & CON_LST_FILE, "1")
        Else
            UpdCpyList(My.Application.Info.DirectoryPath & "\" & CPY_LST_FILE _
                       , ParamFileName, ParamCopybookFile)
        End If

        'SQLの入力欄の使用可不可
        If g_clsConData.ptyConMode = DBconMode.ChkCHR Or g_clsConData.ptyConMode = DBconMode.ChkCHRComp Then
            frmSQLCmdMain.txtSQL.Enabled = False
        Else
            frmSQLCmdMain.txtSQL.Enabled = True
        End If

        lblMess.Text = ""


        ' 画面を閉じる．
        Me.Close()

        ' メイン画面に戻る．
        ' SQL文を入力するコントロールにカーソルを移して教える．

        frmSQLCmdMain.txtSQL.Focus()

    End Sub

    Private Sub cmdEnd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEnd.Click

        ' Cancel path: the dialog closes without connecting.
        ConnectionStatus = -1

        ' 画面を閉じる．
        Me.Close()

    End Sub

    Private Sub cmdODBC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdODBC.Click

        ' Shell starts the ODBC administrator and does not wait for it. Data sources added there
        ' are not in cmbDb, because only the Load event calls SetInit.
        Shell("odbcad32.exe", AppWinStyle.NormalFocus)
    End Sub

    ''' <summary>
    ''' Returns True only when enumeration ends with SQL_NO_DATA_FOUND. It returns False when the
    ''' environment handle cannot be allocated or an SQLDataSourcesA call fails. The Load handler
    ''' ignores the result.
    ''' </summary>
    Private Function SetInit() As Boolean

        Dim henv As IntPtr
        Dim bufferlen As Short
        Dim descrlen As Short
        Dim retcode As Short
        ' Fixed 256-character buffers are passed with length 256. bufferlen and descrlen receive
        ' the actual lengths, which Mid uses to cut off the padding. For example, DSN "Sales"
        ' gives bufferlen 5, so Mid(...,1,5) yields "Sales".
        Dim DataSource As New CmnFixStrDef(256)
        Dim Description As New CmnFixStrDef(256)
        Dim ConStr As String
        Dim iCNT As Integer

        iCNT = 0
        retcode = SQLAllocEnv(henv)
        If retcode < 0 Then
            MsgBox("HENV の取得に失敗しました！")
        Else
            ' SQL_FETCH_FIRST restarts the enumeration. Later calls use SQL_FETCH_NEXT.
            retcode = SQLDataSourcesA(henv, SQL_FETCH_FIRST, DataSource.Value, _
             256, bufferlen, Description.Value, 256, descrlen)
            If retcode < 0 Then
                MsgBox("SQLDataSourcesA()の呼び出しでエラー！")
            Else
                ConStr = Mid(DataSource.Value, 1, bufferlen) & ":" & Mid(Description.Value, 1, descrlen)
                iCNT += 1
                ' Items are numbered from 1 in enumeration order.
                cmbDb.Items.Add(New ListItemData(ConStr, iCNT))
                ' Any non-negative code, including success-with-info, keeps the loop going. A
                ' negative code ends it, and SetInit then stays False.
                Do While retcode >= 0
                    retcode = SQLDataSourcesA(henv, SQL_FETCH_NEXT, DataSource.Value, _
                     256, bufferlen, Description.Value, 256, descrlen)
                    ' SQL_NO_DATA_FOUND means the list is exhausted. It is not an error.
                    If retcode = SQL_NO_DATA_FOUND Then Exit Do
                    ConStr = Mid(DataSource.Value, 1, bufferlen) & ":" & Mid(Description.Value, 1, descrlen)
                    iCNT += 1
                    cmbDb.Items.Add(New ListItemData(ConStr, iCNT))
                Loop
                If retcode = SQL_NO_DATA_FOUND Then SetInit = True
            End If
            ' The environment handle is freed whether or not enumeration succeeded.
            retcode = SQLFreeEnv(henv)

            ' The combo box selection, the list read and the tab choice below happen only when the
            ' environment handle was allocated.
            If cmbDb.Items.Count > 0 Then cmbDb.Text = cmbDb.Items.Item(0).ToString
            GetConList(My.Application.Info.DirectoryPath & "\" & CON_LST_FILE, "")

            ' A non-blank data file path opens the dialog on the file tab; otherwise it opens on
            ' the database tab.
            If Trim(txtFile.Text) <> "" Then
                TabCtrl.SelectedIndex = 1
            Else
                TabCtrl.SelectedIndex = 0
            End If
        End If

    End Function

    Private Sub frmSQLCmdCon_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub frmSQLCmdCon_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SetInit()
        p_iKeyCan = 0

    End Sub

    Private Sub cmdInpFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInpFile.Click
        ' Any error while setting up or showing the dialog jumps to L0, leaving txtFile unchanged.
        On Error GoTo L0

        '  ファイルのオープン
        With CDlgOpen
            .Title = "データファイルの指定"
            Dim sFleNam As String
            ' Dir returns "" when nothing exists at that path. In that case, or when the box is
            ' blank, browsing starts in the application folder; otherwise the box text itself is
            ' used as the initial directory.
            If Trim(txtFile.Text) = "" Or Dir(txtFile.Text, FileAttribute.Directory) = "" Then
                .InitialDirectory = My.Application.Info.DirectoryPath
            Else
                .InitialDirectory = txtFile.Text
            End If
            ' Presets the name after the last backslash. For example, "C:\data\a.dat" gives
            ' "a.dat". With no backslash, InStrRev returns 0 and the whole text is kept.
            .FileName = Mid(txtFile.Text, InStrRev(txtFile.Text, "\") + 1)
            .Filter = INP_FILTER
            .FilterIndex = 1
            .RestoreDirectory = False
            .CheckFileExists = True
            .CheckPathExists = True
            .ValidateNames = True
            .ShowReadOnly = False
            .ShowDialog()
            sFleNam = CDlgOpen.FileName
            If sFleNam <> "" Then
                ' A cancelled dialog keeps the bare name preset earlier, which has no directory
                ' separator. So only a path picked in the dialog replaces the box.
                If InStrRev(sFleNam, IO.Path.DirectorySeparatorChar) > 0 Then
                    txtFile.Text = sFleNam
                End If
            End If
        End With
L0:
        On Error GoTo 0

    End Sub

    Private Sub cmdCpyFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCpyFile.Click
        On Error GoTo L0

        '  ファイルのオープン
        With CDlgOpen
            .Title = "コピー句ファイルの指定"

            Dim sFleNam As String
            ' The starting folder falls back in order: the copybook path, then the data file's
            ' folder from CnvFNFolderName, then the application folder.
            If Trim(txtCopy.Text) = "" Or Dir(txtCopy.Text, FileAttribute.Directory) = "" Then
                If Trim(txtFile.Text) = "" Or Dir(txtFile.Text, FileAttribute.Directory) = "" Then
                    .InitialDirectory = My.Application.Info.DirectoryPath
                Else
                    .InitialDirectory = g_clsCmnFile.CnvFNFolderName(txtFile.Text, False)
                End If
            Else
                .InitialDirectory = txtCopy.Text
            End If
            If Trim(txtCopy.Text) = "" Then
                .FileName = ""
            Else
                .FileName = g_clsCmnFile.CnvFNFileName(txtCopy.Text, False)
            End If
            .Filter = CPY_FILTER
            .FilterIndex = 1
            .RestoreDirectory = False
            .CheckFileExists = True
            .CheckPathExists = True
            .ValidateNames = True
            .ShowReadOnly = False
            .ShowDialog()
            sFleNam = CDlgOpen.FileName
            If sFleNam <> "" Then
                If InStrRev(sFleNam, IO.Path.DirectorySeparatorChar) > 0 Then
                    txtCopy.Text = sFleNam
                End If
            End If
        End With
L0:
        On Error GoTo 0

    End Sub

    Private Sub cmbDb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDb.SelectedIndexChanged

        Dim sConStr As String = cmbDb.Text

        ' When GetConList returns False for the chosen entry, stale credentials are cleared so
        ' they are not sent to a different data source.
        If Not GetConList(My.Application.Info.DirectoryPath & "\" & CON_LST_FILE, sConStr) Then
            txtUser.Text = ""
            txtPass.Text = ""
        End If

    End Sub

    Private Sub txtFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFile.TextChanged

        Dim sCopy As String = ""

        ' This runs on every edit of the box, including each typed character. A path with no saved
        ' pairing clears txtCopy, so changing the data file discards the copybook chosen before.
        If GetCpyList(My.Application.Info.DirectoryPath & "\" & CPY_LST_FILE _
                      , txtFile.Text, sCopy) Then
            txtCopy.Text = sCopy
            ' ファイルの種類を合わせます。
            cmbFle.SelectedIndex = GetSelectIndex(Trim(txtFile.Text))
        Else
            txtCopy.Text = ""
        End If

    End Sub

    Private Sub frmSQLCmdCon_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim ix As Integer
        ' Ctrl+O works only on the database tab. Ctrl+D and Ctrl+F switch tabs, and Ctrl+S opens
        ' the setup form modally. The other listed letters do nothing.
        If e.Control = True Then
            Select Case e.KeyCode
                Case Keys.O
                    If TabCtrl.SelectedIndex <> 0 Then Exit Sub 'Only in DB tab, press the <ODBC> button
                    p_iKeyCan = 1
                    cmdODBC_Click(sender, e)
                Case Keys.D
                    p_iKeyCan = 1
                    TabCtrl.SelectTab(0)
                Case Keys.F
                    p_iKeyCan = 1
                    TabCtrl.SelectTab(1)

                Case Keys.S
                    p_iKeyCan = 1
                    frmSQLCmdSet.Text = My.Application.Info.ProductName _
                                        & " Ver" & My.Application.Info.Version.ToString _
                                        & " /セットアップ"
                    frmSQLCmdSet.lblMess.Text = ""
                    frmSQLCmdSet.ShowDialog()
                Case Keys.E
                Case Keys.G
                Case Keys.H
                Case Keys.I
                Case Keys.J
                Case Keys.K
                Case Keys.L
                Case Keys.M
                Case Keys.N
                Case Keys.P
                Case Keys.Q
                Case Keys.R
                Case Else
            End Select
            '## Shift ---
        ElseIf e.Shift = True Then
            '## Alt ---
        ElseIf e.Alt = True Then
            '## Enter ---
        ElseIf e.KeyCode = Keys.Enter = True Then
            ' Me.Controls lists only the form's direct children. Buttons, whose names start with
            ' "cmd", are skipped, so Enter still presses them instead of moving on.
            For ix = 1 To Me.Controls.Count
                If Me.Controls(ix - 1).Focused _
                   And Mid(Me.Controls(ix - 1).Name, 1, 3) <> "cmd" Then
                    p_iKeyCan = 1
                    SendKeys.Send("{TAB}")
                End If
            Next
        Else
            Select Case e.KeyCode
                Case Keys.Escape
                    ' Escape moves focus to the cancel button rather than closing the dialog.
                    p_iKeyCan = 1
                    cmdEnd.Focus()
                Case Keys.Space
                    ' Space in either path box opens its browse dialog. The flag stops the space
                    ' from also being typed into the box.
                    If txtFile.ContainsFocus Then
                        p_iKeyCan = 1
                        cmdInpFile_Click(sender, e)
                    End If
                    If txtCopy.ContainsFocus Then
                        p_iKeyCan = 1
                        cmdCpyFile_Click(sender, e)
                    End If
                Case Else
            End Select
        End If

    End Sub

    Private Sub frmSQLCmdCon_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles Me.KeyPress

        ' Swallows exactly one character after a handled KeyDown, then rearms for normal typing.
        If p_iKeyCan = 1 Then
            e.Handled = True
            p_iKeyCan = 0
        End If

    End Sub

    Private Sub txtCtrl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txtUser.KeyDown, txtPass.KeyDown, txtFile.KeyDown, _
                txtCopy.KeyDown, cmbDb.KeyDown, cmbFle.KeyDown, TabCtrl.KeyDown
        '2014-04-22: TabCtrl.KeyDown added
        If e.KeyCode = Keys.Enter Then
            p_iFcsCan = 1
        End If

    End Sub

    Private Sub txtCtrl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txtUser.KeyPress, txtPass.KeyPress, txtFile.KeyPress, _
                txtCopy.KeyPress, cmbDb.KeyPress, cmbFle.KeyPress, TabCtrl.KeyPress
        '2014-04-22: TabCtrl.KeyPress added

        If p_iFcsCan = 1 Then
            ' The Enter character is marked handled, and TAB moves focus to the next control
            ' instead.
            e.Handled = True
            p_iFcsCan = 0
            SendKeys.Send("{TAB}")
        End If

    End Sub

    Private Sub cmbFle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFle.SelectedIndexChanged

        ' File types at index 0 and 1 use a copybook. Higher indexes disable txtCopy and paint it
        ' with the tab page's background, but its text is kept.
        If cmbFle.SelectedIndex <= 1 Then
            txtCopy.Enabled = True
            txtCopy.BackColor = txtFile.BackColor
        Else
            txtCopy.Enabled = False
            txtCopy.BackColor = TabFile.BackColor
        End If

    End Sub
End Class
