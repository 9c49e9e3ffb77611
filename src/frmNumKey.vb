''' <summary>A number keypad: 0-9, "." and clear, over a text box.</summary>
Public Class frmNumKey
    Inherits System.Windows.Forms.Form

    Private lblPrompt As New Label With {.Bounds = New Rectangle(10, 6, 232, 26)}
    Private txtInput As New TextBox With {.Name = "txtInput", .Bounds = New Rectangle(10, 34, 232, 30)}
    ''' <summary>
    ''' Both buttons sit at y 294, below the last keypad row, which ends at 72 + 3*54 + 48 = 282.
    ''' </summary>
    Private cmdOK As Button = NewButton("cmdOK", _T("確定"), 28, 294, DialogResult.OK)
    Private cmdCancel As Button = NewButton("cmdCancel", _T("取消"), 134, 294, DialogResult.Cancel)

    Public Sub New()
        ' One character per key, read row by row into a 3x4 pad: 7 8 9, 4 5 6, 1 2 3, then ., 0
        ' and C.
        Dim lsKeys As String = "789456123.0C"
        Dim loKey As Button
        Dim liI As Integer
        InitDialog(Me, 252, 340, lblPrompt, txtInput, cmdOK, cmdCancel)
        For liI = 0 To 11
            ' Column liI Mod 3 and row liI \ 3 place the key. For example, liI 10 takes "0" and
            ' lands in column 1, row 3, at (90, 234). Tag keeps the character for Key_Click.
            loKey = New Button With {.Tag = Mid(lsKeys, liI + 1, 1), .Bounds = New Rectangle(10 + (liI Mod 3) * 80, 72 + (liI \ 3) * 54, 72, 48)}
            ' InStr gives 0 for a digit, 1 for "." and 2 for "C", so Choose picks cmdKey plus the
            ' digit, cmdDot or cmdClear.
            loKey.Name = Choose(InStr(".C", loKey.Tag) + 1, "cmdKey" & loKey.Tag, "cmdDot", "cmdClear")
            loKey.Text = If(loKey.Tag = "C", _T("清除"), loKey.Tag)
            AddHandler loKey.Click, AddressOf Key_Click
            Controls.Add(loKey)
        Next
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Private Sub Key_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' sender.Tag is read late-bound: "C" empties the box, and every other key appends its
        ' character.
        If sender.Tag = "C" Then txtInput.Text = "" Else txtInput.Text &= sender.Tag
    End Sub

    ''' <summary>True on OK, with psValue the text typed; psValue is shown first.</summary>
    Public Function ShowInput(ByRef psValue As String, Optional ByVal psPrompt As String = "", Optional ByVal psX As String = "") As Boolean
        lblPrompt.Text = psPrompt
        ' An empty prompt gives the default title; any other prompt serves as both title and
        ' label.
        Text = If(psPrompt = "", _T("請輸入數字"), psPrompt)
        txtInput.Text = psValue
        ' Focus starts in the box, so digits can also be typed from the keyboard.
        ActiveControl = txtInput
        ' Cancel, Esc or the close box return False and leave psValue as it was.
        If ShowDialog() <> DialogResult.OK Then Return False
        psValue = txtInput.Text
        Return True
    End Function
End Class
