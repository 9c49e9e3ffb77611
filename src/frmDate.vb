''' <summary>Picks a date on a calendar.</summary>
Public Class frmDate
    Inherits System.Windows.Forms.Form

    ''' <summary>The date picked last, in gCalendar format.</summary>
    Public DatePicked As String = ""

    Private calDate As New MonthCalendar With {.Name = "calDate", .Location = New Point(10, 10), .MaxSelectionCount = 1}
    Private cmdOK As Button = NewButton("cmdOK", _T("確定"), 0, 0, DialogResult.OK)
    Private cmdCancel As Button = NewButton("cmdCancel", _T("取消"), 0, 0, DialogResult.Cancel)

    Public Sub New()
        InitDialog(Me, 100, 100, calDate, cmdOK, cmdCancel)
        ClientSize = New Size(calDate.Width + 20, calDate.Height + 66)
        cmdOK.Location = New Point(ClientSize.Width \ 2 - 96, calDate.Bottom + 12)
        cmdCancel.Location = New Point(ClientSize.Width \ 2 + 6, calDate.Bottom + 12)
        Text = _T("請選擇日期")
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    ''' <summary>True on OK, with DatePicked set; the calendar opens on the last date picked, else today.</summary>
    Public Function PickDate() As Boolean
        calDate.SetDate(If(IsDate(DatePicked), CDate(DatePicked), Today))
        If ShowDialog() <> DialogResult.OK Then Return False
        DatePicked = Format(calDate.SelectionStart, gCalendar)
        Return True
    End Function
End Class
