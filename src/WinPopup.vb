Imports System.ComponentModel
<ToolboxBitmap(GetType(WinPopup), "Icono.bmp")> Public Class WinPopup

    Dim altura As Integer = 22
    Dim ver As Boolean = True

    Private Sub WinPopup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ver is never reassigned in this class, so loading always shows the control.
        Me.Visible = ver

    End Sub
    Private Sub Cerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cerrar.Click
        Me.Visible = False
    End Sub
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        altura += 2
        ' The width is fixed at 230 and only the height grows, by 2 pixels per tick. Starting from
        ' 22 it takes (100 - 22) / 2 = 39 ticks, about 975 ms at the 25 ms interval.
        Me.SetBounds(Me.Location.X, Me.Location.Y, 230, altura)
        ' The height starts at 22 and grows in even steps, so it stops at exactly 100.
        If altura >= 100 Then Timer.Enabled = False
    End Sub
    Public Enum Estilo
        Grabar
        Modificar
        Eliminar
    End Enum
    Public Property WinPopupGosth() As Boolean
        Get
            Return Timer.Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' The reset must come before enabling, otherwise a second slide would resume from the
            ' last height and stop at once.
            altura = 22 ' necesita q los controles entren con 22 pixels.
            Timer.Enabled = Value
        End Set
    End Property
    <CategoryAttribute("Appearance")> _
    <BrowsableAttribute(True)> _
    <DefaultValue(25)> _
    <LocalizableAttribute(True)> _
       <Description("Velocidad con la cual aparece el mensaje, en milisegundos")> _
     Public Property WinPopupGosthSpeed() As Integer
        Get
            Return Timer.Interval
        End Get
        Set(ByVal Value As Integer)
            ' A Windows Forms Timer rejects intervals below 1 with ArgumentOutOfRangeException.
            Timer.Interval = Value
        End Set
    End Property
    <CategoryAttribute("Appearance")> _
<BrowsableAttribute(True)> _
<DefaultValue("autor@correo.example")> _
<LocalizableAttribute(True)> _
  <Description("Titulo que se va a desplegar en en cuadro de mensajes")> _
    Public Property WinPopupTitulo() As String
        Get
            Return Me.Titulo.Text
        End Get
        Set(ByVal Value As String)
            Me.Titulo.Text = Value
        End Set
    End Property
    <CategoryAttribute("Appearance")> _
<BrowsableAttribute(True)> _
<DefaultValue("Mensaje a desplegar")> _
<LocalizableAttribute(True)> _
   <Description("Mensaje que se va a desplegar en el cuadro de mensajes")> _
   Public Property WinPopupMensaje() As String
        Get
            Return Me.Fondo.Text
        End Get
        Set(ByVal Value As String)
            Me.Fondo.Text = Value
        End Set

    End Property
    <BrowsableAttribute(True)> _
<DefaultValue(False)> _
<LocalizableAttribute(True)> _
<CategoryAttribute("Appearance")> _
<Description("Determina si el cuadro de mensajes se oculta automáticamente")> _
    Public Property WinPopupAutoHide() As Boolean
        Get
            Return Elapset.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Esconder(Value)
        End Set
    End Property
    <Description("Muestra el cuadro de mensajes al cargarse, por ejemplo cuando se carga una Windows Forms")> _
    <DefaultValue(True), BrowsableAttribute(True)> _
<CategoryAttribute("Appearance")> _
<LocalizableAttribute(True)> _
    Public Property WinPopupAutoShow() As Boolean
        Get
            Return Me.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.Visible = Value
        End Set
    End Property
    <DefaultValue(5000), LocalizableAttribute(True)> _
<BrowsableAttribute(True)> _
<CategoryAttribute("Appearance")> _
    <Description("Velocidad con que desaparece el cuadro de mensaje, en milisegundos")> _
    Public Property WinPopupAutoHideSpeed() As Integer
        Get
            Return Elapset.Interval
        End Get
        Set(ByVal Value As Integer)
            ' Values below 1 are rejected here in the same way.
            Elapset.Interval = Value
        End Set
    End Property
    Private Sub Elapset_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Elapset.Tick
        Me.Visible = False ' lo primero.
        ' Disabling here makes the auto hide fire only once for each Esconder(True).
        Elapset.Enabled = False

    End Sub
    ''' <summary>
    ''' True starts a countdown of WinPopupAutoHideSpeed milliseconds, then the control hides. False
    ''' cancels a pending hide.
    ''' </summary>
    Public Sub Esconder(ByVal a As Boolean)
        Elapset.Enabled = a
    End Sub


    Private Sub WinPopup_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HandleDestroyed
        Me.Visible = True
    End Sub

    Private Sub WinPopup_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HandleCreated
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' The check runs after the base load, and its text goes through the same property setters as
    ''' user values.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Dim FSO As Object
        FSO = CreateObject("Scripting.FileSystemObject")
        If FSO.FileExists("C:\acelpdeci.ax") <> True Then
            Me.WinPopupMensaje() = "Fuck You - Deja de Truchar"
            Me.WinPopupTitulo() = "by autor@correo.example"
        End If
    End Sub

    ''' <summary>
    ''' This runs on every background paint, so while the file is absent any title or message set
    ''' later is overwritten at the next repaint.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(pevent)
        Dim FSO As Object
        FSO = CreateObject("Scripting.FileSystemObject")
        If FSO.FileExists("C:\acelpdeci.ax") <> True Then
            Me.WinPopupMensaje() = "Fuck You - Deja de Truchar"
            Me.WinPopupTitulo() = "by autor@correo.example"
        End If
    End Sub

    Private Sub Titulo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Titulo.Click
    End Sub
End Class
