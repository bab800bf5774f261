' Lets the user pick fields of a table and, on closing, inserts them as text into a shared text
' box. Changing the table reloads the field list, and Enter or Escape closes the form. Because
' FormClosing always runs SetFldStr, any way of closing inserts the current selection.
Option Strict Off
Option Explicit On
Friend Class frmSQLCmdFld
	Inherits System.Windows.Forms.Form

	Private Sub cmdEnd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEnd.Click

		Me.Close()

	End Sub

	Private Sub cmbTbl_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTbl.SelectedIndexChanged

		' The combo index is passed straight through as the table position within the loaded data
		' set.
		Call SetFldList(g_clsConData.ptyDatSet, cmbTbl.SelectedIndex)

	End Sub

	Private Sub frmSQLCmdFld_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Return Then
            eventArgs.Handled = True
            Call cmdEnd_Click(eventSender, eventArgs)
        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            eventArgs.Handled = True
            Call cmdEnd_Click(eventSender, eventArgs)
        End If

	End Sub
	Private Sub frmSQLCmdFld_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Call SetFldStr()
	End Sub
	''' <summary>
	''' When the title contains LINQ, each field becomes "(type) table["name"]". The type is read
	''' from field info at selection index plus one. Otherwise the output is a plain comma-separated
	''' list of names.
	''' </summary>
	Private Function SetFldStr() As Boolean
		Dim i As Integer
		Dim bLnq As Boolean
		Dim sLinq As String = ""
		Dim sTbl As String

		bLnq = Me.Text Like "*LINQ*"
		' Takes the text after "LINQ[" and drops the last two characters; for a title ending
		' "LINQ[dr])" this gives dr.
		sTbl = Mid(Text, (InStr(Text, "LINQ[", CompareMethod.Binary)) + 5)
		sTbl = Mid(sTbl, 1, sTbl.Length - 2)

		For i = 1 To lstFld.SelectedItems.Count
			If bLnq = True Then
				sLinq += IIf(i = 1, "", ",") _
					  & "(" & g_clsConData.g_fldInfo(lstFld.SelectedIndices(i - 1) + 1).g_sFldType & ") " _
					  & sTbl & "[" & Chr(34) & lstFld.SelectedItems(i - 1).ToString & Chr(34) & "] "
			Else
                sLinq += IIf(i = 1, "", ",") _
                            & lstFld.SelectedItems(i - 1).ToString
            End If
		Next

		Call SetInsTextBox(g_oTxtBox, sLinq)

		Return True

	End Function

End Class
