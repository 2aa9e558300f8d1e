Public Class WinPopupTests

    Private Const LicenceTitle As String = "by autor@correo.example"

    ' Puts a new WinPopup on a Form and shows it, as a host program does.
    Private Shared Function Shown(ByRef form As Form) As WinPopup.WinPopup
        form = New Form()
        Dim popup As New WinPopup.WinPopup()
        form.Controls.Add(popup)
        form.Show()
        Application.DoEvents()
        Return popup
    End Function

    <Fact>
    Public Sub ShowsOnAFormBehindTheLicenceCheck()
        Dim form As Form = Nothing
        Dim popup = Shown(form)
        Try
            Assert.True(popup.Visible)
            Assert.Equal(New Size(230, 100), popup.Size)
            Assert.True(popup.Controls("Cerrar").Enabled)
            Assert.Equal(LicenceTitle, popup.WinPopupTitulo)
            Assert.Equal("Fuck You - Deja de Truchar", popup.WinPopupMensaje)
            popup.WinPopupTitulo = "otro"
            popup.Refresh()
            Application.DoEvents()
            Assert.Equal(LicenceTitle, popup.WinPopupTitulo)
        Finally
            form.Dispose()
        End Try
    End Sub

End Class
