Imports C1.Win.C1FlexGrid.Classic

''' <summary>Lists the rows of a query in a grid, where several can be picked.</summary>
Public Class frmSelect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Friend WithEvents lets the caller read IsSelected after PickList returns.
    ''' </summary>
    Friend WithEvents fgList As New C1FlexGridClassic With {.Name = "fgList", .Dock = DockStyle.Fill, .ExtendLastCol = True}
    Private pnlButton As New Panel With {.Dock = DockStyle.Bottom, .Height = 52}
    Private cmdOK As Button = NewButton("cmdOK", _T("確定"), 10, 8, DialogResult.OK)
    Private cmdCancel As Button = NewButton("cmdCancel", _T("取消"), 110, 8, DialogResult.Cancel)

    Public Sub New()
        ' The buttons go into the bottom panel. Because fgList is listed before pnlButton, the
        ' Fill grid takes only the space above the panel.
        pnlButton.Controls.AddRange({cmdOK, cmdCancel})
        InitDialog(Me, 820, 480, fgList, pnlButton)
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    ''' <summary>Shows psSQL's rows under the "|"-separated psTitles; True on OK, the picked rows then IsSelected in fgList.</summary>
    Public Function PickList(ByVal psSQL As String, ByVal psTitles As String, ByVal psCaption As String) As Boolean
        ' Any error jumps to L1, where the function keeps its False result, so a failed query
        ' looks like a cancel to the caller.
        On Error GoTo L1
        Dim lrsList As FitsRS
        Dim lsLine As String
        Dim liI As Integer

        PickList = False
        Text = psCaption
        lrsList = goFC.Execute(psSQL)
        ' Setting Rows to 1 drops the rows of an earlier call and keeps one fixed header row for
        ' the titles.
        fgList.Rows = 1
        fgList.FixedRows = 1
        ' One grid column for each query field.
        fgList.Cols = lrsList.FieldCount
        ' In list-box mode each click toggles one row's selection without clearing the others.
        fgList.SelectionMode = SelModeSettings.flexSelectionListBox
        FGSetHeader(fgList, psTitles)
        Do While Not lrsList.EOF
            ' Fields are joined with tabs so AddItem spreads them over the columns. For example,
            ' fields A1 and Pizza become "A1" & vbTab & "Pizza".
            lsLine = lrsList(0)
            For liI = 1 To lrsList.FieldCount - 1
                lsLine = lsLine & vbTab & lrsList(liI)
            Next
            fgList.AddItem(lsLine)
            lrsList.MoveNext()
        Loop
        ' Only a close through OK returns True; the picked rows are then read from
        ' fgList.IsSelected.
        PickList = (ShowDialog() = DialogResult.OK)
        Exit Function
L1:
        ErrorProc("frmSelect_PickList", psSQL)
    End Function
End Class
