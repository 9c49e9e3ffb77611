''' <summary>
''' Opens the main window on a freshly reset store with one DD file in DAT, and checks that it takes
''' the saved folder, lists that file under the header row, shows the user from the globals and
''' raises no dialog.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensOnStoreDatabase()
        TestEnv.Reset()
        IO.File.WriteAllText(DatDir & "/DD20261215_001.txt", "x")
        Using New Dialogs()
            Dim loForm As New fmAPSendHQ
            loForm.Show()
            Application.DoEvents()
            Assert.Equal(DatDir, loForm.txtDir.Text)
            Assert.Equal(2, loForm.fgList.Rows)
            Assert.Equal("DD20261215_001.txt", loForm.fgList(1, 0))
            Assert.Equal("tester", loForm.lblMode.Text)
            Assert.Empty(Dialogs.Shown)
            loForm.Close()
        End Using
    End Sub
End Class
