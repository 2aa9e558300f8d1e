''' <summary>
''' xUnit tests that drive a WinPopup the way a host program would: OnShownForm places it on a shown
''' Form, and Pump runs messages and timers until a condition holds or time runs out. The timing
''' tests wait on what the control shows, such as WinPopupGosth turning back to False or Visible
''' turning False, instead of sleeping for fixed times. Private timers are read through reflection,
''' and the protected WndProc is called directly to fake mouse clicks. The tests cover the
''' licence-check text, slide heights, timer intervals, auto-hide, the close button, plain strings,
''' auto-show and the toolbox icon.
''' </summary>
Public Class WinPopupTests

    ''' <summary>
    ''' Once the control is shown, its title reads as this value whatever the host set.
    ''' </summary>
    Private Const LicenceTitle As String = "by autor@correo.example"

    ' Puts a new WinPopup on a Form and shows it, as a host program does, then runs the test on it.
    Private Shared Sub OnShownForm(ByVal test As Action(Of WinPopup.WinPopup))
        Using form As New Form()
            Dim popup As New WinPopup.WinPopup()
            form.Controls.Add(popup)
            form.Show()
            ' Lets pending messages run, so the form and control have finished showing before the
            ' test body sees them.
            Application.DoEvents()
            test(popup)
        End Using
    End Sub

    ' Lets the form's messages and timers run until done() holds or the milliseconds pass.
    Private Shared Function Pump(ByVal done As Func(Of Boolean), ByVal milliseconds As Integer) As Boolean
        Dim clock = Diagnostics.Stopwatch.StartNew()
        Do Until done()
            ' On timeout it returns False instead of throwing, so the callers wrap it in
            ' Assert.True.
            If clock.ElapsedMilliseconds > milliseconds Then Return False
            Application.DoEvents()
            ' Sleeping keeps the loop from spinning flat out between timer ticks.
            Threading.Thread.Sleep(1)
        Loop
        Return True
    End Function

    <Fact>
    Public Sub ShowsOnAFormBehindTheLicenceCheck()
        OnShownForm(Sub(popup)
            Assert.True(popup.Visible)
            Assert.Equal(New Size(230, 100), popup.Size)
            Assert.True(popup.Controls("Cerrar").Enabled)
            Assert.Equal(LicenceTitle, popup.WinPopupTitulo)
            Assert.Equal("Fuck You - Deja de Truchar", popup.WinPopupMensaje)
            ' Setting another title after showing does not stick: after a refresh the licence
            ' title comes back.
            popup.WinPopupTitulo = "otro"
            popup.Refresh()
            Application.DoEvents()
            Assert.Equal(LicenceTitle, popup.WinPopupTitulo)
        End Sub)
    End Sub

    <Fact>
    Public Sub SlidesInFrom22To100AndAgain()
        OnShownForm(Sub(popup)
            Dim heights As New List(Of Integer)
            AddHandler popup.SizeChanged, Sub() heights.Add(popup.Height)
            For slide = 1 To 2
                ' Cleared on each pass, so the second slide is checked alone and shows that the
                ' slide restarts from the start.
                heights.Clear()
                popup.WinPopupGosth = True
                Assert.True(popup.WinPopupGosth)
                ' WinPopupGosth reads True while sliding and drops to False when the slide ends.
                Assert.True(Pump(Function() Not popup.WinPopupGosth, 5000))
                ' Range(12, 39) doubled gives 24, 26, … 100, meaning 39 size changes of 2 pixels
                ' each, from one step above 22 up to 100.
                Assert.Equal(Enumerable.Range(12, 39).Select(Function(i) i * 2), heights)
                Assert.Equal(New Size(230, 100), popup.Size)
            Next
        End Sub)
    End Sub

    <Fact>
    Public Sub SpeedsAreTheTimersIntervalsAndRejectValuesBelowOne()
        Dim popup As New WinPopup.WinPopup()
        popup.WinPopupGosthSpeed = 7
        popup.WinPopupAutoHideSpeed = 300
        ' Looks up the private fields _Timer and _Elapset by name. If either is renamed, GetField
        ' returns Nothing and the next call throws.
        Dim timers = {"Timer", "Elapset"}.Select(Function(name) CType(GetType(WinPopup.WinPopup).GetField("_" & name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(popup), Timer).Interval)
        Assert.Equal({7, 300}, timers)
        ' Timer.Interval throws ArgumentOutOfRangeException for values below 1.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() popup.WinPopupGosthSpeed = 0)
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() popup.WinPopupAutoHideSpeed = 0)
    End Sub

    <Fact>
    Public Sub AutoHideHidesOnceAfterItsSpeedAndCanBeCancelled()
        OnShownForm(Sub(popup)
            popup.WinPopupAutoHideSpeed = 300
            Dim clock = Diagnostics.Stopwatch.StartNew()
            popup.WinPopupAutoHide = True
            ' The designer would write the property to code while it is True.
            Assert.True(ComponentModel.TypeDescriptor.GetProperties(popup)("WinPopupAutoHide").ShouldSerializeValue(popup))
            Assert.True(Pump(Function() Not popup.Visible, 3000))
            ' The lower bound of 250 gives room for timer slack around the 300 ms interval.
            Assert.InRange(clock.ElapsedMilliseconds, 250, 3000)
            ' Auto-hide turns itself off after one hide, so making the popup visible again keeps
            ' it shown.
            Assert.False(popup.WinPopupAutoHide)
            popup.Visible = True
            Pump(Function() False, 600)
            Assert.True(popup.Visible)

            ' Esconder(False) right after Esconder(True) cancels the hide that was started.
            popup.Esconder(True)
            popup.Esconder(False)
            Pump(Function() False, 600)
            Assert.True(popup.Visible)
        End Sub)
    End Sub

    <Fact>
    Public Sub ClickOnCerrarHides()
        OnShownForm(Sub(popup)
            Dim cerrar = popup.Controls("Cerrar")
            Dim wndProc = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
            For Each code In {&H201, &H202} ' WM_LBUTTONDOWN, WM_LBUTTONUP
                ' WndProc is protected, so it is invoked through reflection. lParam &H50005 packs
                ' x = 5 in the low word and y = 5 in the high word, and the down/up pair makes the
                ' button raise Click.
                wndProc.Invoke(cerrar, {Message.Create(cerrar.Handle, code, New IntPtr(1), New IntPtr(&H50005))})
            Next
            Assert.False(popup.Visible)
        End Sub)
    End Sub

    <Fact>
    Public Sub TitleAndMessageKeepBackslashesAndQuotes()
        Dim popup As New WinPopup.WinPopup()
        ' With VB's doubled quotes, the stored text is C:\a "b". Backslashes and quotes must come
        ' back unchanged.
        popup.WinPopupTitulo = "C:\a ""b"""
        popup.WinPopupMensaje = "\"""
        Assert.Equal("C:\a ""b""", popup.WinPopupTitulo)
        Assert.Equal("\""", popup.WinPopupMensaje)
    End Sub

    <Fact>
    Public Sub AutoShowHidesAndShows()
        OnShownForm(Sub(popup)
            popup.WinPopupAutoShow = False
            Assert.False(popup.Visible)
            Assert.False(popup.WinPopupAutoShow)
            popup.WinPopupAutoShow = True
            Assert.True(popup.Visible)
            Assert.True(popup.WinPopupAutoShow)
        End Sub)
    End Sub

    <Fact>
    Public Sub ToolboxBitmapIsTheEmbeddedIcono()
        Dim attribute = CType(System.Attribute.GetCustomAttribute(GetType(WinPopup.WinPopup), GetType(ToolboxBitmapAttribute)), ToolboxBitmapAttribute)
        Dim image = CType(attribute.GetImage(GetType(WinPopup.WinPopup)), Bitmap)
        Assert.Equal(New Size(16, 16), image.Size)
        ' The centre pixel of the icon is white.
        Assert.Equal(Color.White.ToArgb(), image.GetPixel(8, 8).ToArgb())
    End Sub

End Class
