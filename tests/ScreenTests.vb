Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities

''' <summary>
''' Each test opens its own ShellWindow and closes it at the end, so no screen state carries from
''' one test to the next.
''' </summary>
Public Class ScreenTests

    <Fact>
    Public Sub AClinicWithoutRightsDisablesTheInputs()
        Dim window As ShellWindow = Open()
        Dim view = window.View
        ' Agency index 1 disables the ID type and profile inputs, and index 0 enables them again,
        ' so both directions are checked.
        Choose(view.cboLocalAgency, 1)
        Assert.False(view.cboIDType.Enabled)
        Assert.False(view.cboParticipantProfile.Enabled)
        Choose(view.cboLocalAgency, 0)
        Assert.True(view.cboIDType.Enabled)
        Assert.True(view.cboParticipantProfile.Enabled)
        window.Close()
    End Sub

    <Fact>
    Public Sub AProfileListsItsModelsByName()
        Dim window As ShellWindow = Open()
        Choose(window.View.cboParticipantProfile, 0)
        Assert.Equal({"Family Basic", "Family Standard"}, window.View.cboModelFoodPackage.Items.Cast(Of cMRxReadOnly)().Select(Function(m) m.Name).ToArray())
        window.Close()
    End Sub

    <Fact>
    Public Sub TheNumberOfIDsIsRequiredWithAnIDType()
        Dim window As ShellWindow = Open()
        Dim view = window.View
        ' ID type index 1 makes the count required: its label gains an asterisk and the message
        ' label reports it missing.
        Choose(view.cboIDType, 1)
        Assert.Equal("*Number of IDs to Print", view.lblNumberIDToPrint.Text)
        Assert.True(view.txtNumberIDToPrint.Enabled)
        Assert.Equal("Number of IDs to Print is required.", window.lblMessages.Text)
        ' "45" enables ID printing and clears the message; emptying the box brings back the
        ' disabled button and the message.
        view.txtNumberIDToPrint.Text = "45"
        Assert.True(view.btnPrintID.Enabled)
        Assert.Equal("", window.lblMessages.Text)
        view.txtNumberIDToPrint.Text = ""
        Assert.False(view.btnPrintID.Enabled)
        Assert.Equal("Number of IDs to Print is required.", window.lblMessages.Text)
        window.Close()
    End Sub

    <Fact>
    Public Sub TheFIPrintNeedsAModelAndTheNumberOfSets()
        Dim window As ShellWindow = Open()
        Dim view = window.View
        ' The profile goes to -1 before 0, so index 0 is reached from no selection.
        Choose(view.cboParticipantProfile, -1)
        Choose(view.cboParticipantProfile, 0)
        Assert.Equal("*Model Food Package", view.lblModelFoodPackage.Text)
        Assert.Equal("*Number of FI Sets", view.lblNumberFISets.Text)
        ' A set count alone leaves FI printing disabled until model index 1 is chosen, so both
        ' inputs are needed.
        view.txtNumberFISets.Text = "2"
        Assert.False(view.btnPrintFI.Enabled)
        Choose(view.cboModelFoodPackage, 1)
        Assert.True(view.btnPrintFI.Enabled)
        window.Close()
    End Sub

    <Fact>
    Public Sub ClosingTheWindowClosesTheScreen()
        Dim window As ShellWindow = Open()
        Dim view = window.View
        ' The presenter's close request alone leaves the view undisposed; disposal and the cleared
        ' references follow only after window.Close() and Pump().
        window.Presenter.OnCloseMyView(window, New EventArgs(Of Boolean)(False))
        Assert.False(view.IsDisposed)
        window.Close()
        Pump()
        Assert.True(view.IsDisposed)
        Assert.Null(view.bsEmPrep)
        Assert.Null(view.extBase)
        Assert.Null(window.Presenter.View)
        Assert.True(window.IsDisposed)
    End Sub

End Class
