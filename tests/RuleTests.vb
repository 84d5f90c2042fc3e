Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.EmPrep.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface

Public Class RuleTests

    ''' <summary>
    ''' Each row gives an ID type, ID count, profile, whether a model is chosen and an FI set count.
    ''' It then gives the broken fields joined by "|" and whether each print button is enabled. A
    ''' profile needs both a model and a set count before Print FI is enabled.
    ''' </summary>
    <Theory>
    <InlineData(Nothing, Nothing, Nothing, False, Nothing, "", False, False)>
    <InlineData("PART", Nothing, Nothing, False, Nothing, "Number of IDs to Print", False, False)>
    <InlineData("PART", 45, Nothing, False, Nothing, "", True, False)>
    <InlineData(Nothing, Nothing, "FAM ", False, Nothing, "Model Food Package|Number of FI Sets", False, False)>
    <InlineData(Nothing, Nothing, "FAM ", True, Nothing, "Number of FI Sets", False, False)>
    <InlineData(Nothing, Nothing, "FAM ", True, 2, "", False, True)>
    Public Sub TheRulesAndButtonsFollowTheEntries(ByVal idType As String, ByVal idCount As Integer?, ByVal profile As String, ByVal model As Boolean, ByVal fiCount As Integer?, ByVal fields As String, ByVal printID As Boolean, ByVal printFI As Boolean)
        Dim entry As New cEmPrep() With {.IDType = idType, .IDCount = CType(idCount, Short?), .PartProCd = profile, .FICount = CType(fiCount, Short?)}
        If model Then entry.ModelRxId = Guid.NewGuid()
        ' Validate runs the SelfValidation methods of cEmPrep; each broken rule is a
        ' WICValidationResult whose first parameter names the field.
        Dim broken As WICValidationResult() = Validation.Validate(entry).Cast(Of WICValidationResult)().ToArray()
        Assert.Equal(fields, String.Join("|", broken.Select(Function(r) r.Parameters(0))))
        Assert.All(broken, Sub(r) Assert.Equal(cEmPrep.RequiredFieldError, r.Message))
        Assert.Equal(printID, entry.PrintIDButtonEnable)
        Assert.Equal(printFI, entry.PrintFIButtonEnable)
    End Sub

    <Fact>
    Public Sub AClientListSortsFindsAndReportsItemChanges()
        Dim list As New ClientList(Of cEmPrep)()
        For Each code As String In {"PART", "FAM ", "BABY"}
            list.Add(New cEmPrep() With {.IDType = code, .IDCount = 1})
        Next
        ' SortList sorts the list in place by the named property; "FAM " keeps its trailing space
        ' and sorts between BABY and PART.
        list.SortList("IDType", ListSortDirection.Ascending)
        Assert.Equal({"BABY", "FAM ", "PART"}, list.Select(Function(e) e.IDType))
        list.SortList("IDType", ListSortDirection.Descending)
        Assert.Equal({"PART", "FAM ", "BABY"}, list.Select(Function(e) e.IDType))

        ' Every key in the table must match the property of that name. After the descending sort,
        ' list(1) is "FAM ", and IDCount is given as a Short to match the property's type.
        Assert.Same(list(1), list.FindFirstInTheList(New Hashtable() From {{"IDType", "FAM "}, {"IDCount", CShort(1)}}))
        ' One key that does not match is enough to find nothing.
        Assert.Null(list.FindFirstInTheList(New Hashtable() From {{"IDType", "FAM "}, {"IDCount", CShort(2)}}))

        Dim changes As New List(Of ListChangedEventArgs)()
        AddHandler list.ListChanged, Sub(sender, e) changes.Add(e)
        ' Changing a property of an item in the list raises ItemChanged with that item's index: 2,
        ' which is "BABY" after the descending sort.
        list(2).IDCount = 5
        Assert.Equal(ListChangedType.ItemChanged, changes.Single().ListChangedType)
        Assert.Equal(2, changes.Single().NewIndex)
    End Sub

    <Fact>
    Public Sub ARequiredLabelIsMarkedOnceAndUnmarked()
        Dim extender As New WICExtender()
        Dim label As New Label() With {.Text = "Number of FI Sets"}
        extender.SetRequired(label, True)
        ' Marking a label that is already marked adds no second asterisk.
        extender.SetRequired(label, True)
        Assert.Equal("*Number of FI Sets", label.Text)
        Assert.Equal(Color.Red, label.ForeColor)
        ' Unmarking takes the asterisk off and gives back the default color.
        extender.SetRequired(label, False)
        Assert.Equal("Number of FI Sets", label.Text)
        Assert.Equal(Control.DefaultForeColor, label.ForeColor)
    End Sub

    <Theory>
    <InlineData("4"c, False)>
    <InlineData(ChrW(8), False)>
    <InlineData("a"c, True)>
    <InlineData("-"c, True)>
    Public Sub ANumericBoxTakesDigitsOnly(ByVal typed As Char, ByVal refused As Boolean)
        Dim extender As New WICExtender()
        Dim box As New TextBox()
        ' With negatives refused, "-" is turned away like a letter, while backspace (ChrW(8))
        ' passes so digits can still be erased.
        extender.SetCanBeNegative(box, False)
        extender.SetValueType(box, AcceptedType.Numeric)
        Dim key As New KeyPressEventArgs(typed)
        ' OnKeyPress is protected, so it is called by reflection to raise KeyPress as a keystroke
        ' would, with no window shown.
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {key})
        Assert.Equal(refused, key.Handled)
    End Sub

    <Fact>
    Public Sub AReadOnlyComboBoxKeepsItsChoice()
        Dim box As New WICComboBox()
        box.Items.AddRange({"Person", "Family"})
        box.SelectedIndex = 0
        ' ReadOnly is set after index 0 is chosen, so the later change to 1 is undone.
        box.ReadOnly = True
        box.SelectedIndex = 1
        Assert.Equal(0, box.SelectedIndex)
    End Sub

End Class
