Option Explicit On

Imports System.IO
Imports System.Text

''' <summary>
''' COBOL のコピー句から Jet テキストドライバ用の schema.ini を作る。
''' 設定値(ptySch*)と ptyRecSize は Clear で消えず、次の作成にも使われる。
''' 結果とエラーは ptyErrMess に置き、例外は上げない。
''' </summary>
Public Class clsCreSche

    ' *********************************************************************************
    ' **  機能      :スキーマーファイル作成クラス
    ' *********************************************************************************

    Private Const ECD_STR As String = "shift_jis"
    ''' <summary>
    ''' 固定長(110)で Jet が読む改行付き複写ファイルの添字 (clsConData.CnvFileName と同じ)
    ''' </summary>
    Private Const DEF_CRLF_FLE As String = "_cl"

    Private clsCmnFile As clsCmnFile.clsCmnFile
    ''' <summary>
    ''' Both helpers are created once in New and reused on every call. clsGetCopy keeps the field
    ''' list from its last GetCpyInfo, and CreScheFile reads that list right afterwards.
    ''' </summary>
    Private clsGetCopy As clsGetCopy.clsGetCopy

    ' ***   作成ごとの値
    Private iConMode As Integer              ' ***   接続モード 110:固定長 111:改行付き
    ''' <summary>
    ''' The three file names are used as given. Relative names resolve against the current directory
    ''' when the schema is written and when the folder is checked.
    ''' </summary>
    Private sCpyFile As String               ' ***   コピー句ファイル名称
    Private sDatFile As String               ' ***   データファイル名称
    Private sSchFile As String               ' ***   スキーマファイル名称
    Private sErrMess As String               ' ***   エラーメッセージ
    ' ***   設定値 (Clear で消さない)
    Private sSchHed As String = "False"      ' ***   ColNameHeader
    Private sSchFmt As String = "FixedLength"    ' ***   Format
    Private sSchFix As String = "RaggedEdge"     ' ***   FixedFormat
    Private sSchChr As String = "OEM"        ' ***   CharacterSet
    Private sSchRow As String = "0"          ' ***   MaxScanRows
    ''' <summary>
    ''' This holds the total width from the last successful CreScheFile. It changes only after a
    ''' write succeeds, and Clear does not reset it.
    ''' </summary>
    Private iRecSize As Integer              ' ***   レコード長(バイト)

    Public Sub New()
        clsCmnFile = New clsCmnFile.clsCmnFile
        clsGetCopy = New clsGetCopy.clsGetCopy
        ' Clear sets the mode to 0, so ChkAllPropaty fails until ptyConMode is set to 110 or 111.
        Call Clear()
    End Sub

    Public Property ptyConMode() As Integer
        Get
            ptyConMode = iConMode
        End Get
        Set(ByVal h_iValue As Integer)
            iConMode = h_iValue
        End Set
    End Property

    Public Property ptyCpyFile() As String
        Get
            ptyCpyFile = sCpyFile
        End Get
        Set(ByVal h_sValue As String)
            sCpyFile = h_sValue
        End Set
    End Property

    Public Property ptyDatFile() As String
        Get
            ptyDatFile = sDatFile
        End Get
        Set(ByVal h_sValue As String)
            sDatFile = h_sValue
        End Set
    End Property

    Public Property ptySchFile() As String
        Get
            ptySchFile = sSchFile
        End Get
        Set(ByVal h_sValue As String)
            sSchFile = h_sValue
        End Set
    End Property

    Public Property ptySchHed() As String
        Get
            ptySchHed = sSchHed
        End Get
        Set(ByVal h_sValue As String)
            sSchHed = h_sValue
        End Set
    End Property

    Public Property ptySchFmt() As String
        Get
            ptySchFmt = sSchFmt
        End Get
        Set(ByVal h_sValue As String)
            sSchFmt = h_sValue
        End Set
    End Property

    Public Property ptySchFix() As String
        Get
            ptySchFix = sSchFix
        End Get
        Set(ByVal h_sValue As String)
            sSchFix = h_sValue
        End Set
    End Property

    Public Property ptySchChr() As String
        Get
            ptySchChr = sSchChr
        End Get
        Set(ByVal h_sValue As String)
            sSchChr = h_sValue
        End Set
    End Property

    Public Property ptySchRow() As String
        Get
            ptySchRow = sSchRow
        End Get
        Set(ByVal h_sValue As String)
            sSchRow = h_sValue
        End Set
    End Property

    Public ReadOnly Property ptyRecSize() As Integer
        Get
            ptyRecSize = iRecSize
        End Get
    End Property

    Public ReadOnly Property ptyErrMess() As String
        Get
            ptyErrMess = sErrMess
        End Get
    End Property

    ' *********************************************************************************************
    ' ***   Public Sub Clear()      作成ごとの値だけを消す (設定値とレコード長は残す)
    ' *********************************************************************************************
    Public Sub Clear()
        iConMode = 0
        sCpyFile = ""
        sDatFile = ""
        sSchFile = ""
        sErrMess = ""
    End Sub

    ' *********************************************************************************************
    ' ***   Public Function ChkAllPropaty() As Boolean
    ' ***
    ' ***   機能        : モード、コピー句、データファイル、スキーマファイルのフォルダを確かめる。
    ' *********************************************************************************************
    Public Function ChkAllPropaty() As Boolean
        ' Only 110 and 111 pass. The mode is not checked again in CreScheFile.
        If iConMode <> 110 And iConMode <> 111 Then
            sErrMess = "パラメータチェックが未定義。(ファイルの種類を選択してください)"
            Exit Function
        End If
        ' The copy-book name is pushed into clsGetCopy first, so its check runs on the current
        ' file rather than an earlier one.
        clsGetCopy.ptyCpyFile = sCpyFile
        If clsGetCopy.ChkAllPropaty() = False Then
            sErrMess = clsGetCopy.ptyErrMess
            Exit Function
        End If
        ' Or evaluates both sides. A blank name also fails ChkFNFile, so both cases give the same
        ' message.
        If Trim(sDatFile) = "" Or clsCmnFile.ChkFNFile(sDatFile) = False Then
            sErrMess = "指定されたデータファイルが見つかりません。 /" & sDatFile
            Exit Function
        End If
        ' Only the schema's folder has to exist, since CreScheFile creates or replaces the file
        ' itself. For "C:\data\schema.ini" the folder checked is "C:\data".
        If Trim(sSchFile) = "" Or clsCmnFile.ChkFNFolder(clsCmnFile.CnvFNFolderName(sSchFile, False)) = False Then
            sErrMess = "指定されたスキーマフォルダが見つかりません。 /" & sSchFile
            Exit Function
        End If
        Return True
    End Function

    ' *********************************************************************************************
    ' ***   Public Function CreScheFile() As Boolean
    ' ***
    ' ***   機能        : コピー句の基本項目から schema.ini を作る(置き換え)。
    ' ***                 例: [REC_cl.DAT] … Col1=CODE Char Width 5
    ' *********************************************************************************************
    Public Function CreScheFile() As Boolean
        Dim sbText As New StringBuilder
        Dim sSection As String
        Dim iSize As Integer = 0

        Try
            clsGetCopy.ptyCpyFile = sCpyFile
            ' GetCpyInfo clears the old list and checks the copy-book file on its own, so this
            ' method does not depend on ChkAllPropaty having run first.
            If clsGetCopy.GetCpyInfo() = False Then
                sErrMess = clsGetCopy.ptyErrMess
                Exit Function
            End If

            ' Any mode other than 110, including 0, takes the Else branch and names the data file
            ' itself.
            If iConMode = 110 Then
                ' The suffix goes between the base name and the extension. For example, data
                ' "C:\data\REC.DAT" with mode 110 gives the section [REC_cl.DAT].
                sSection = clsCmnFile.CnvFNBaseName(sDatFile, False) & DEF_CRLF_FLE & "." & clsCmnFile.CnvFNExtensionName(sDatFile, False)
            Else
                ' With mode 111, "C:\data\REC.DAT" gives [REC.DAT], without its folder.
                sSection = clsCmnFile.CnvFNFileName(sDatFile, False)
            End If

            sbText.AppendLine("[" & sSection & "]")
            sbText.AppendLine("ColNameHeader=" & sSchHed)
            sbText.AppendLine("Format=" & sSchFmt)
            sbText.AppendLine("FixedFormat=" & sSchFix)
            sbText.AppendLine("CharacterSet=" & sSchChr)
            sbText.AppendLine("MaxScanRows=" & sSchRow)
            ' g_cpyInfo is used from slot 1, so slot 0 is skipped. GetCpyInfo returned True, so
            ' there is at least one field and UBound is at least 1.
            For iCtr As Integer = 1 To UBound(clsGetCopy.g_cpyInfo)
                With clsGetCopy.g_cpyInfo(iCtr)
                    ' 数字項目(ゾーン)は Integer、それ以外(文字・日本語・パック)は Char
                    sbText.AppendLine("Col" & CStr(iCtr) & "=" & .g_sFldName & " " & IIf(.g_sFldTypX = "9", "Integer", "Char") & " Width " & CStr(.g_iFldSize))
                    ' The record length is the sum of the byte widths. For example, CODE X(5) and
                    ' AMT S9(7) COMP-3 give 5 + 4 = 9.
                    iSize += .g_iFldSize
                End With
            Next

            ' The whole file is replaced and written in Shift_JIS. If CnvFNFullPathName returns ""
            ' for a bad name, WriteAllText throws and the Catch reports the failure.
            File.WriteAllText(clsCmnFile.CnvFNFullPathName(sSchFile, False), sbText.ToString, Encoding.GetEncoding(ECD_STR))
            ' This is set only after the write succeeds, so a failure keeps the previous record
            ' length.
            iRecSize = iSize

            sErrMess = "スキーマファイル" & sSchFile & "を作成しました。 (" & CStr(iRecSize) & "ﾊﾞｲﾄ/ﾚｺｰﾄﾞ)"
            Return True

        Catch
            ' Every exception ends here. The function returns False, and the error text becomes
            ' ptyErrMess.
            sErrMess = "clsCreSche.CreScheFile() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
                    & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source
        End Try

    End Function

End Class
