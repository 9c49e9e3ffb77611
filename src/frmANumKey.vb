''' <summary>Free text input.</summary>
Public Class frmANumKey
    Inherits System.Windows.Forms.Form

    Private lblPrompt As New Label With {.Bounds = New Rectangle(12, 8, 396, 26)}
    Private txtInput As New TextBox With {.Name = "txtInput", .Bounds = New Rectangle(12, 38, 396, 30)}
    ''' <summary>
    ''' Each button closes the dialog with its DialogResult, which ShowInput2 checks.
    ''' </summary>
    Private cmdOK As Button = NewButton("cmdOK", _T("確定"), 110, 84, DialogResult.OK)
    Private cmdCancel As Button = NewButton("cmdCancel", _T("取消"), 220, 84, DialogResult.Cancel)

    Public Sub New()
        InitDialog(Me, 420, 132, lblPrompt, txtInput, cmdOK, cmdCancel)
        ' Enter triggers OK and Esc triggers Cancel.
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    ''' <summary>True on OK, with psValue the text typed; psValue is shown first.</summary>
    Public Function ShowInput2(ByRef psValue As String, Optional ByVal psPrompt As String = "") As Boolean
        lblPrompt.Text = psPrompt
        ' With no prompt, the title falls back to the default input caption.
        Text = If(psPrompt = "", _T("請輸入"), psPrompt)
        txtInput.Text = psValue
        ActiveControl = txtInput
        ' On cancel, psValue keeps the value the caller passed in.
        If ShowDialog() <> DialogResult.OK Then Return False
        psValue = txtInput.Text
        Return True
    End Function
End Class
