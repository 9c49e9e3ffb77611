''' <summary>Picks one row of a query, shown as its first two fields.</summary>
Public Class frmCombo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only one row can be selected, and the selection stays visible when the list loses focus.
    ''' </summary>
    Private WithEvents lstItems As New ListView With {.Name = "lstItems", .Bounds = New Rectangle(10, 10, 340, 300), .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
    Private cmdOK As Button = NewButton("cmdOK", _T("確定"), 80, 320, DialogResult.OK)
    Private cmdCancel As Button = NewButton("cmdCancel", _T("取消"), 190, 320, DialogResult.Cancel)

    Public Sub New()
        InitDialog(Me, 360, 366, lstItems, cmdOK, cmdCancel)
        lstItems.Columns.Add("", 120)
        lstItems.Columns.Add("", 200)
        Text = _T("請選擇")
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Private Sub lstItems_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstItems.DoubleClick
        ' A double-click closes with OK only when a row is selected.
        If lstItems.SelectedItems.Count > 0 Then DialogResult = DialogResult.OK
    End Sub

    ''' <summary>True when a row is picked; its first two fields come back. False when poRs is empty.</summary>
    Public Function PickRST(ByVal poRs As FitsRS, ByRef psField1 As String, ByRef psField2 As String, ByVal psTitle1 As String, ByVal psTitle2 As String) As Boolean
        On Error GoTo L1
        Dim loItem As ListViewItem

        PickRST = False
        lstItems.Items.Clear()
        lstItems.Columns(0).Text = psTitle1
        lstItems.Columns(1).Text = psTitle2
        ' Reads poRs through to EOF, so the caller gets it back consumed. A one-field query leaves
        ' the second column blank.
        Do While Not poRs.EOF
            loItem = lstItems.Items.Add(poRs(0))
            loItem.SubItems.Add(If(poRs.FieldCount > 1, poRs(1), ""))
            poRs.MoveNext()
        Loop
        ' An empty result returns False without showing the dialog.
        If lstItems.Items.Count = 0 Then Exit Function
        ' The first row is preselected, so Enter alone picks it.
        lstItems.Items(0).Selected = True
        ActiveControl = lstItems
        ' Cancel, or no row selected, returns False and leaves psField1 and psField2 unchanged.
        If ShowDialog() <> DialogResult.OK OrElse lstItems.SelectedItems.Count = 0 Then Exit Function
        loItem = lstItems.SelectedItems(0)
        psField1 = loItem.Text
        psField2 = loItem.SubItems(1).Text
        PickRST = True
        Exit Function
L1:
        ' An error is logged and PickRST returns False, the value set at its start.
        ErrorProc("frmCombo_PickRST")
    End Function

    Public Function PickSQL(ByVal psSQL As String, ByRef psField1 As String, ByRef psField2 As String, ByVal psTitle1 As String, ByVal psTitle2 As String) As Boolean
        On Error GoTo L1
        ' A failing query or pick logs psSQL along with the error and returns False.
        Return PickRST(goFC.Execute(psSQL), psField1, psField2, psTitle1, psTitle2)
L1:
        ErrorProc("frmCombo_PickSQL", psSQL)
        Return False
    End Function
End Class
