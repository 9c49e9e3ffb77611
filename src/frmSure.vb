''' <summary>A question answered Yes or No.</summary>
Public Class frmSure
    Inherits System.Windows.Forms.Form

    Private lblMsg As Label = MsgLabel()
    Private cmdYes As Button = NewButton("cmdYes", _T("是"), 110, 130, DialogResult.Yes)
    Private cmdNo As Button = NewButton("cmdNo", _T("否"), 220, 130, DialogResult.No)

    Public Sub New()
        InitDialog(Me, 420, 178, lblMsg, cmdYes, cmdNo)
        CancelButton = cmdNo
    End Sub

    ''' <summary>True when Yes is pressed; pbDefaultYes makes Yes, else No, the Enter button.</summary>
    Public Function ShowMsg(ByVal psMsg As String, Optional ByVal psTitle As String = "", Optional ByVal pbDefaultYes As Boolean = True) As Boolean
        lblMsg.Text = psMsg
        Text = If(psTitle = "", _T("確認"), psTitle)
        AcceptButton = If(pbDefaultYes, cmdYes, cmdNo)
        ActiveControl = AcceptButton
        Return ShowDialog() = DialogResult.Yes
    End Function
End Class
