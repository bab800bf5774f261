Option Explicit On

Imports System.IO

''' <summary>
''' ファイル名の分解とファイル操作をまとめた汎用ファイルアクセス・クラス。
''' パスは "\" と "/" のどちらで区切ってもよく、空白のパスには "" を返し、例外は上げない。
''' </summary>
Public Class clsCmnFile

    ' *********************************************************************************
    ' **  機能      :汎用ファイルアクセスクラス
    ' *********************************************************************************

    ' *********************************************************************************************
    ' ***   パス区切りをこの環境の区切り文字にそろえる
    ' *********************************************************************************************
    Private Function CnvFNPath(ByVal h_sFileName As String) As String
        ' A Nothing path becomes "", which File.Exists and Directory.Exists answer with False and
        ' which the empty checks in the methods below catch before GetFullPath is reached.
        If h_sFileName Is Nothing Then Return ""
        ' Trim removes surrounding spaces first, then both separators map to the platform's own.
        ' For example, on Unix "C:\data\rec.txt" becomes "C:/data/rec.txt", and on Windows "a/b"
        ' becomes "a\b".
        Return Trim(h_sFileName).Replace("\"c, Path.DirectorySeparatorChar).Replace("/"c, Path.DirectorySeparatorChar)
    End Function

    ' *********************************************************************************************
    ' ***   ファイル名(拡張子なし)       例: C:\data\rec.txt → rec
    ' ***   h_bMode     : 呼び出し元互換の引き数 (常に False)
    ' *********************************************************************************************
    Public Function CnvFNBaseName(ByVal h_sFileName As String, Optional ByVal h_bMode As Boolean = False) As String
        Try
            ' Only the last extension is removed, so "rec.tar.gz" gives "rec.tar". A path that
            ' ends in a separator gives "".
            Return Path.GetFileNameWithoutExtension(CnvFNPath(h_sFileName))
        Catch
            Return ""
        End Try
    End Function

    ' *********************************************************************************************
    ' ***   拡張子(ドットなし)           例: C:\data\rec.txt → txt
    ' *********************************************************************************************
    Public Function CnvFNExtensionName(ByVal h_sFileName As String, Optional ByVal h_bMode As Boolean = False) As String
        Try
            ' GetExtension gives ".txt" with its dot, and TrimStart strips it to "txt". A name
            ' with no extension gives "".
            Return Path.GetExtension(CnvFNPath(h_sFileName)).TrimStart("."c)
        Catch
            Return ""
        End Try
    End Function

    ' *********************************************************************************************
    ' ***   ドライブ名(フルパスのルート)  例: C:\data\rec.txt → C: / Unix では /
    ' *********************************************************************************************
    Public Function CnvFNDriveName(ByVal h_sFileName As String, Optional ByVal h_bMode As Boolean = False) As String
        Try
            ' The empty check returns "" before GetFullPath, which throws on an empty path.
            If CnvFNPath(h_sFileName) = "" Then Return ""
            ' GetFullPath resolves a relative name against the current directory, so "rec.txt"
            ' still gets the current drive's root, such as "C:\".
            Dim sRoot As String = Path.GetPathRoot(Path.GetFullPath(CnvFNPath(h_sFileName)))
            ' The root is trimmed only when it is longer than one character, so "C:\" becomes "C:"
            ' while the Unix root "/" stays "/".
            If sRoot.Length > 1 Then sRoot = sRoot.TrimEnd(Path.DirectorySeparatorChar)
            Return sRoot
        Catch
            Return ""
        End Try
    End Function

    ' *********************************************************************************************
    ' ***   フォルダ名(末尾の区切りなし)  例: C:\data\rec.txt → C:\data
    ' *********************************************************************************************
    Public Function CnvFNFolderName(ByVal h_sFileName As String, Optional ByVal h_bMode As Boolean = False) As String
        Try
            If CnvFNPath(h_sFileName) = "" Then Return ""
            ' GetDirectoryName returns Nothing when the full path is itself a root, and the next
            ' line turns that into "".
            Dim sFolder As String = Path.GetDirectoryName(Path.GetFullPath(CnvFNPath(h_sFileName)))
            If sFolder Is Nothing Then Return ""
            ' A folder directly under a drive comes back as "C:\" and is trimmed here to "C:". A
            ' deeper folder such as "C:\data" has no trailing separator to trim.
            Return sFolder.TrimEnd(Path.DirectorySeparatorChar)
        Catch
            Return ""
        End Try
    End Function

    ' *********************************************************************************************
    ' ***   フルパス名
    ' *********************************************************************************************
    Public Function CnvFNFullPathName(ByVal h_sFileName As String, Optional ByVal h_bMode As Boolean = False) As String
        Try
            If CnvFNPath(h_sFileName) = "" Then Return ""
            ' A relative name becomes absolute against the current directory. A path that
            ' GetFullPath rejects ends in the Catch and gives "".
            Return Path.GetFullPath(CnvFNPath(h_sFileName))
        Catch
            Return ""
        End Try
    End Function

    ' *********************************************************************************************
    ' ***   ファイル名(拡張子付き)       例: C:\data\rec.txt → rec.txt
    ' *********************************************************************************************
    Public Function CnvFNFileName(ByVal h_sFileName As String, Optional ByVal h_bMode As Boolean = False) As String
        Try
            ' For example, "C:\data\rec.txt" gives "rec.txt", and a path ending in a separator
            ' gives "".
            Return Path.GetFileName(CnvFNPath(h_sFileName))
        Catch
            Return ""
        End Try
    End Function

    ' *********************************************************************************************
    ' ***   ファイルの存在チェック        TRUE 存在する
    ' *********************************************************************************************
    Public Function ChkFNFile(ByVal h_sFileName As String) As Boolean
        ' There is no Try here. File.Exists gives False for a blank or invalid path, or for a path
        ' it cannot check, instead of throwing.
        Return File.Exists(CnvFNPath(h_sFileName))
    End Function

    ' *********************************************************************************************
    ' ***   フォルダの存在チェック        TRUE 存在する
    ' *********************************************************************************************
    Public Function ChkFNFolder(ByVal h_sFolderName As String) As Boolean
        ' As with ChkFNFile, a blank or invalid folder name gives False rather than an exception.
        Return Directory.Exists(CnvFNPath(h_sFolderName))
    End Function

    ' *********************************************************************************************
    ' ***   ファイル複写(上書き)          複写元が無いときは何もしない
    ' *********************************************************************************************
    Public Function PrcFCCopy(ByVal h_sFmFile As String, ByVal h_sToFile As String) As Boolean
        ' The Catch is empty, so any failure falls through to the end of the function and returns
        ' the Boolean default, False.
        Try
            ' Exit Function also returns False, so a caller cannot tell a missing source from a
            ' failed copy.
            If ChkFNFile(h_sFmFile) = False Then Exit Function
            ' The True argument replaces an existing target file. If the target folder is missing,
            ' Copy throws and the result is False.
            File.Copy(CnvFNPath(h_sFmFile), CnvFNPath(h_sToFile), True)
            Return True
        Catch
        End Try
    End Function

    ' *********************************************************************************************
    ' ***   ファイル削除                  ファイルが無いときは何もしない
    ' *********************************************************************************************
    Public Function PrcFCDelete(ByVal h_sFileName As String) As Boolean
        Try
            ' A missing file gives False, the same result as a failed delete.
            If ChkFNFile(h_sFileName) = False Then Exit Function
            File.Delete(CnvFNPath(h_sFileName))
            Return True
        Catch
        End Try
    End Function

End Class
