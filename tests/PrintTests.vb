''' <summary>
''' Drives the screen's print buttons end to end through the shell's wiring. PrintIDs and PrintFIs
''' pick entries, type a count and click the button, and Answering collects the text of each message
''' box the click opens. The tests then check four results: the numbers reserved, the pages sent to
''' a PreviewPrintController in place of a printer, the FIs held in the SystemAdminServer, and the
''' check files that CheckPrinter writes. Each test opens its own window from ShellData.xml,
''' sometimes editing the data first, and closes it at the end.
''' </summary>
Public Class PrintTests

    Private Shared Function PrintIDs(ByVal window As ShellWindow) As List(Of String)
        Dim view = window.View
        Choose(view.cboIDType, 1)
        ' 45 IDs at twenty a page need three pages, which the tests below count in the preview.
        view.txtNumberIDToPrint.Text = "45"
        Return Answering(AddressOf view.btnPrintID.PerformClick)
    End Function

    <Fact>
    Public Sub PrintingIDsReservesThemAndPrintsTwentyAPage()
        Dim window As ShellWindow = Open()
        Dim view = window.View
        Dim preview As New PreviewPrintController()
        ' With the document's PrintController swapped for a preview controller, pages are kept in
        ' memory where GetPreviewPageInfo can count them, and nothing reaches a printer.
        view._printDocument.PrintController = preview
        Assert.Equal({"Assigned 45 Person ID(s) to 01-001 Central WIC Clinic successfully."}, PrintIDs(window))
        Assert.Equal(3, preview.GetPreviewPageInfo().Length)
        ' NextID(n) gives the number of the n-th ID of the run: the first of 45 is 500000 and the
        ' last is 500044.
        Assert.Equal({500000, 500044}, {view.NextID(0), view.NextID(44)})
        PrintIDs(window)
        ' The second run starts at 500045, where the first ended, because Reserve in
        ' SystemAdminServer moves the counter on by the count it hands out.
        Assert.Equal(500045, view.NextID(0))
        window.Close()
    End Sub

    ''' <summary>
    ''' A printer that is not there the first time.
    ''' </summary>
    Private Class PrinterBackOnRetry
        Inherits PreviewPrintController

        ''' <summary>
        ''' Set on the first start only, so the retried print goes through to the preview.
        ''' </summary>
        Private _tried As Boolean

        Public Overrides Sub OnStartPrint(ByVal document As PrintDocument, ByVal e As PrintEventArgs)
            If Not _tried Then
                _tried = True
                ' The screen answers this exception with the server message box, and Answering
                ' clicks its first button that is not Cancel, which starts the print again.
                Throw New InvalidPrinterException(document.PrinterSettings)
            End If
            MyBase.OnStartPrint(document, e)
        End Sub
    End Class

    <Fact>
    Public Sub APrintFailureAsksToRetry()
        Dim window As ShellWindow = Open()
        Dim printer As New PrinterBackOnRetry()
        window.View._printDocument.PrintController = printer
        Dim texts As List(Of String) = PrintIDs(window)
        Assert.StartsWith("The workstation or application cannot communicate with the server.", texts(0))
        Assert.StartsWith("Assigned 45", texts(1))
        ' The failed attempt adds no pages, so the three counted are all from the retried run.
        Assert.Equal(3, printer.GetPreviewPageInfo().Length)
        window.Close()
    End Sub

    Private Shared Function PrintFIs(ByVal window As ShellWindow, Optional ByVal sets As Integer = 2) As List(Of String)
        Dim view = window.View
        ' The model chosen at index 1 holds three FIs, as the 3 * sets counts below rely on.
        Choose(view.cboParticipantProfile, 0)
        view.txtNumberFISets.Text = sets.ToString()
        Choose(view.cboModelFoodPackage, 1)
        Return Answering(AddressOf view.btnPrintFI.PerformClick)
    End Function

    ''' <summary>
    ''' 300 sets of a model with 3 FIs: more sets and more FIs than a Byte holds.
    ''' </summary>
    <Theory>
    <InlineData(2)>
    <InlineData(300)>
    Public Sub PrintingFIsSavesAndPrintsACheckPerFI(ByVal sets As Integer)
        ' A new folder for each run, so the file count below counts only this run's checks.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Environment.SetEnvironmentVariable("EMPREP_CHECK_FOLDER", folder)
        ' With next at 100000, raising last to 100999 leaves 1000 numbers, enough for the 900 that
        ' 300 sets of three FIs need, so GetFINumber does not return 0.
        Dim window As ShellWindow = Open(Sub(data) data.<fiNumbers>.@last = "100999")
        Assert.Equal({"Printed " & sets & " set(s) of Manual FI successfully."}, PrintFIs(window, sets))
        Dim saved = window.Server.SavedFIs.Values
        ' Each FI gets its own number, 3 * sets in a row from 100000; sorting them as strings
        ' gives numeric order only because every number has six digits.
        Assert.Equal(Enumerable.Range(100000, 3 * sets).Select(Function(n) n.ToString()), saved.Select(Function(fi) fi.FI_Nr).OrderBy(Function(n) n))
        Assert.All(saved, Sub(fi) Assert.Single(fi.cMFIGroupingList))
        Assert.Equal(3 * sets, Directory.GetFiles(folder).Length)
        ' A check file lists the check number, then the agency and clinic FFID pair, then one
        ' quantity and description line per item.
        Assert.Equal({"Check 100000", "Agency/Clinic 01-001", "1 Cereal, 36 oz", "1 Eggs, 1 dozen", "2 Milk, whole, 1 gallon"}, File.ReadAllLines(Path.Combine(folder, "check-100000.txt")))
        window.Close()
    End Sub

    <Fact>
    Public Sub AFailedCheckPrintDeletesTheSavedFIs()
        ' GetTempFileName creates a file, so a checks folder below it cannot be created;
        ' CheckPrinter catches the IOException and returns the data's error code.
        Dim blocker As String = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("EMPREP_CHECK_FOLDER", Path.Combine(blocker, "checks"))
        Dim window As ShellWindow = Open()
        Assert.Equal({"The check printer could not print the manual FIs."}, PrintFIs(window))
        ' The FIs were saved before the checks were sent, so this shows that the screen removes
        ' them again once the printer reports failure.
        Assert.Empty(window.Server.SavedFIs)
        window.Close()
    End Sub

    <Fact>
    Public Sub TooFewFINumbersPrintNothing()
        ' With next at 100000, a last of 100004 leaves five numbers. Two sets of three FIs need
        ' six (100000 + 6 - 1 = 100005, past 100004), so GetFINumber returns 0 and the screen
        ' saves nothing.
        Dim window As ShellWindow = Open(Sub(data) data.<fiNumbers>.@last = "100004")
        Assert.Equal({"No FI numbers are available. FIs can not be printed."}, PrintFIs(window))
        Assert.Empty(window.Server.SavedFIs)
        window.Close()
    End Sub

End Class
