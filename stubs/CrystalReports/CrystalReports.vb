' 代替部品 (stub): Crystal Reports はこの環境に無いレンダラのため、印刷画面 frmSQLCmdPrt が
' 作れるように、その画面が使う型とメンバーだけを持つ何もしない部品。帳票は描かない。

Namespace CrystalDecisions.CrystalReports.Engine
    ''' <summary>帳票文書の代わり。中身を持たない。</summary>
    Public Class ReportDocument
        Inherits System.ComponentModel.Component
    End Class
End Namespace

Namespace CrystalDecisions.Windows.Forms
    ''' <summary>帳票ビューアの代わり。空のコントロールとして置かれるだけ。</summary>
    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.UserControl

        Public Property ActiveViewIndex As Integer
        ''' <summary>
        ''' In this stub, setting ReportSource only stores the object, while the real viewer loads
        ''' and shows the report from it.
        ''' </summary>
        Public Property ReportSource As Object
    End Class
End Namespace
