Imports System.Net
Imports System.Windows.Forms
Imports Microsoft.Win32

Public Class StartTests

    <Fact>
    Public Sub MainWindowOpensWithMenusAndListensOnTheConfiguredAddress()
        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrIP", "127.0.0.1")
        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrSubn", "255.0.0.0")
        Dim form As GaltaLio.Mainform = GaltaLio.My.MyProject.Forms.Mainform
        form.Show()
        Application.DoEvents()
        Try
            Assert.True(form.Visible)
            Assert.Equal(New IPEndPoint(IPAddress.Loopback, 6454), form.ListenSocket(0).Client.LocalEndPoint)
            Assert.True(form.MenuStrip1.Visible)
            Assert.Equal(7, form.MenuStrip1.Items.Count)
            Assert.True(form.TreeView1.Visible)
        Finally
            ' Closing would dispose the form, and its Disposed handler ends the process.
            form.Hide()
        End Try
    End Sub

End Class
