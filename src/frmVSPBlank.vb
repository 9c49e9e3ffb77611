''' <summary>The print preview of a VSPrinter document, with a close button.</summary>
Public Class frmVSPBlank
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Public so the caller can lay out the document in vsp before showing the form.
    ''' </summary>
    Public vsp As New VSPrinter8Lib.VSPrinter With {.Name = "vsp", .Dock = DockStyle.Fill}
    ''' <summary>
    ''' fvHeader and fvProgID are read in OnLoad, so they must be set before the form is shown to
    ''' reach its title.
    ''' </summary>
    Public fvHeader As String = ""
    Public fvProgID As String = ""
    Private pnlButton As New Panel With {.Dock = DockStyle.Bottom, .Height = 52}
    Private cmdClose As Button = NewButton("cmdClose", _T("關閉"), 10, 8, DialogResult.Cancel)

    Public Sub New()
        pnlButton.Controls.Add(cmdClose)
        InitDialog(Me, 760, 560, vsp, pnlButton)
        ' Replaces the FixedDialog border set by InitDialog, so the preview can be resized.
        FormBorderStyle = FormBorderStyle.Sizable
        CancelButton = cmdClose
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Trim drops the joining space when one part is empty; when both are empty the default
        ' caption is used.
        Text = Trim(fvHeader & " " & fvProgID)
        If Text = "" Then Text = _T("預覽列印")
        ActiveControl = cmdClose
        ' The base OnLoad runs last, so Load handlers see the caption and focus already set.
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>True when psName is one of the installed printers, matched without regard to case.</summary>
    Public Function IsPrinterInstalled(ByVal psName As String) As Boolean
        On Error GoTo L1
        Dim lsPrinter As String
        IsPrinterInstalled = False
        ' An empty name is never looked up and gives False.
        If psName = "" Then Exit Function
        For Each lsPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            If String.Compare(lsPrinter, psName, True) = 0 Then Return True
        Next
        Exit Function
L1:
        ' On any error the name is passed to ErrorSave, and the function returns False.
        ErrorSave("frmVSPBlank_IsPrinterInstalled", psName)
    End Function
End Class
