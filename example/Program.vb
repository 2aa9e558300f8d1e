''' <summary>
''' Puts one WinPopup on a new form, sets its title and message, turns on slide-in and auto-hide,
''' then runs the form.
''' </summary>
Module Program
    Sub Main()
        Dim form As New Form()
        Dim popup As New WinPopup.WinPopup()
        form.Controls.Add(popup)
        popup.WinPopupTitulo = "Ejemplo"
        popup.WinPopupMensaje = "Hola desde WinPopup"
        popup.WinPopupGosth = True
        popup.WinPopupAutoHide = True
        Application.Run(form)
    End Sub
End Module
