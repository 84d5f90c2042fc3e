' Stand-in for the application's shell, which is not to be had: it signs in the staff member of the
' data file, hands the screen's presenter its services as the builder would, and shows the screen
' in a window.
Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.EmPrep
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.LoginController.Services
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports TALMEBEX.UIOutputImageController.Interface.Services

Public Class ShellWindow
    Inherits Form

    Public ReadOnly Server As SystemAdminServer
    Public ReadOnly Presenter As New EmPrepPresenter()
    Public ReadOnly View As New EmPrep()
    Public ReadOnly lblMessages As New Label() With {.Dock = DockStyle.Bottom, .Height = 60, .ForeColor = Color.Red}

    Public Shared Sub Main()
        Application.Run(New ShellWindow(XElement.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ShellData.xml"))))
    End Sub

    Public Sub New(ByVal data As XElement)
        Dim staff As XElement = data.<staff>.First()
        LoginService.SignIn(New Guid(staff.@id), New Guid(staff.@la), New Guid(staff.@clinic))

        Dim lookups As New LookupServices(data)
        Server = New SystemAdminServer(data)
        Presenter.WorkItem = New WorkItem()
        Presenter.WorkItem.Services.Add(Of ISecurityService)(lookups)
        Presenter.WorkItem.Services.Add(Of IErrorMessageService)(lookups)
        Presenter.WorkItem.Services.Add(Of ISystemParameterService)(lookups)
        Presenter.WorkItem.Services.Add(Of IUIOutputImageService)(lookups)
        Presenter.PrintChkService = New CheckPrinter(data)
        Presenter.SAService = Server
        Presenter.SACSService = Server
        Presenter.FFIDService = Server
        Presenter.TranslatorService = New EntityTranslator()
        Presenter.LAService = lookups
        Presenter.LoginService = New LoginService()
        Presenter.FoodRuleService = lookups
        Presenter.SysParmService = lookups
        Presenter.CodeService = lookups
        View.Presenter = Presenter

        ' What the event broker would do: "ShowMessages" goes to this window, and the window goes
        ' once the screen is closed.
        AddHandler Presenter.SendMessages, Sub(sender, e) lblMessages.Text = String.Join(vbCrLf, e.Data.Select(Function(m) m.PublicErrorDc))
        AddHandler View.Disposed, Sub() BeginInvoke(New MethodInvoker(AddressOf Close))

        ' Arial 8.25 as Windows' dialog font: Mono's stand-in for Microsoft Sans Serif is taller than
        ' the screen's 13-pixel labels, which then show no text.
        Font = New Font("Arial", 8.25F)
        Text = View.HeaderText
        ClientSize = New Size(800, 560)
        Controls.Add(lblMessages)
    End Sub

    ''' <summary>
    ''' EmPrep is not a top-level window: added and shown once this window is up, it gets OnLoad
    ''' before OnShown.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        View.FormBorderStyle = FormBorderStyle.None
        View.Dock = DockStyle.Fill
        Controls.Add(View)
        View.BringToFront()
        View.Show()
    End Sub

    ''' <summary>
    ''' The screen is asked to close first ("Close" with True); its view's end closes the window.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If Not View.IsDisposed Then
            e.Cancel = True
            Presenter.OnClose(Me, New EventArgs(Of Boolean)(True))
        End If
        MyBase.OnFormClosing(e)
    End Sub

End Class
