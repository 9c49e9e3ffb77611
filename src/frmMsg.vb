''' <summary>A message with an OK button.</summary>
Public Class frmMsg
    Inherits System.Windows.Forms.Form

    Private lblMsg As Label = MsgLabel()
    ''' <summary>
    ''' DialogResult.OK on the button closes the modal dialog when it is clicked, with no Click
    ''' handler.
    ''' </summary>
    Private cmdOK As Button = NewButton("cmdOK", _T("確定"), 165, 130, DialogResult.OK)

    Public Sub New()
        InitDialog(Me, 420, 178, lblMsg, cmdOK)
        ' Enter and Esc both press the single button, so either key closes the message with OK.
        AcceptButton = cmdOK
        CancelButton = cmdOK
    End Sub

    ''' <summary>Shows psMsg until OK is pressed; pbX gives the title bar its close box.</summary>
    Public Sub ShowMsg(ByVal psMsg As String, Optional ByVal psTitle As String = "", Optional ByVal pbX As Boolean = False)
        ' The label's text is replaced on each call, so one instance can be shown again for each
        ' new message.
        lblMsg.Text = psMsg
        Text = If(psTitle = "", _T("訊息"), psTitle)
        ' With pbX False, the default, the title bar has no close box; Enter or Esc still close
        ' the dialog through cmdOK.
        ControlBox = pbX
        ' Blocks until the dialog closes, and its result is not used.
        ShowDialog()
    End Sub
End Class

''' <summary>What the small dialogs share: a fixed, centred frame, a large font and their buttons.</summary>
Friend Module bmDialog
    Public Sub InitDialog(ByVal poForm As Form, ByVal piWidth As Integer, ByVal piHeight As Integer, ByVal ParamArray paCtl() As Control)
        With poForm
            ' The controls added below have no font of their own, so they inherit this 12-point
            ' size in the form's own font family.
            .Font = New Font(.Font.FontFamily, 12)
            .FormBorderStyle = FormBorderStyle.FixedDialog
            .MaximizeBox = False
            .MinimizeBox = False
            .ShowInTaskbar = False
            .StartPosition = FormStartPosition.CenterScreen
            ' ClientSize leaves out the title bar and borders, so button positions are measured
            ' inside it. For example, frmMsg is 420x178 and its 90-wide OK button at x 165 is
            ' centred, because 165 + 45 = 210.
            .ClientSize = New Size(piWidth, piHeight)
            ' AddRange keeps the caller's order, which is also the z-order. Docking lays out the
            ' last-added control first, so a Fill control listed before a Bottom panel, as in
            ' frmSelect, gets only the space the panel leaves.
            .Controls.AddRange(paCtl)
        End With
    End Sub

    Public Function NewButton(ByVal psName As String, ByVal psText As String, ByVal piX As Integer, ByVal piY As Integer, Optional ByVal piResult As DialogResult = DialogResult.None) As Button
        ' Every button is 90x36 at (piX, piY); with the default DialogResult.None a click does not
        ' close the form.
        Return New Button With {.Name = psName, .Text = psText, .Bounds = New Rectangle(piX, piY, 90, 36), .DialogResult = piResult}
    End Function

    Public Function MsgLabel() As Label
        ' 12 + 396 + 12 fills a 420-wide client area, and the label ends at y 122, above buttons
        ' placed at y 130.
        Return New Label With {.Bounds = New Rectangle(12, 12, 396, 110), .TextAlign = ContentAlignment.MiddleCenter}
    End Function
End Module
