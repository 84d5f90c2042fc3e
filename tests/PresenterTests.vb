Imports TALMEBEX.EmPrep
Imports TALMEBEX.EmPrep.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface

Public Class PresenterTests

    ''' <summary>
    ''' Item A is in F1 only, item B in F1 and F2; F3 holds no item.
    ''' </summary>
    <Fact>
    Public Sub AModelDataSetGivesAnFIPerFColumn()
        ' The table has the shape that GetModelRx in the shell's lookups builds: an ItemID column
        ' and one Short column per FI named F<seq>, with DBNull where the FI holds none of that
        ' item.
        Dim table As New DataTable()
        table.Columns.Add("ItemID", GetType(Guid))
        For Each column As String In {"F1", "F2", "F3"}
            table.Columns.Add(column, GetType(Short))
        Next
        Dim itemA As Guid = Guid.NewGuid(), itemB As Guid = Guid.NewGuid()
        table.Rows.Add(itemA, 2, DBNull.Value, DBNull.Value)
        table.Rows.Add(itemB, 1, 3, DBNull.Value)
        Dim rx As New DataSet()
        rx.Tables.Add(table)

        Dim presenter As New EmPrepPresenter()
        Dim stateRx As New ClientList(Of cStateRx)()
        ' The method adds to the list it is given; one model data set gives one state Rx, with one
        ' contents entry per F column.
        presenter.ParseModelFoodPackageDataSet(rx, stateRx)
        Dim contents As cSRxContents() = stateRx.Single().cSRxContentsList.ToArray()
        ' Each contents entry takes its FISeqNr from the number in its column name, in column
        ' order.
        Assert.Equal(New Byte() {1, 2, 3}, contents.Select(Function(c) c.FISeqNr))
        Dim items = contents.Select(Function(c) c.cStateFIList.Single().cSFIContentsList.Select(Function(i) i.PCon_ID.ToString() & "x" & i.ItemQt)).ToArray()
        Assert.Equal({itemA.ToString() & "x2", itemB.ToString() & "x1"}, items(0))
        Assert.Equal({itemB.ToString() & "x3"}, items(1))
        ' F3 still gives a contents entry, whose item list is empty.
        Assert.Empty(items(2))

        presenter.Data = New cEmergencyPrepDataSetEntity() With {.cStateRxList = stateRx}
        ' Two sets of a model with three FIs give 6 FIs; F3 counts even though it holds no item.
        Assert.Equal(6, presenter.GetTotalFICount(2))
    End Sub

    ''' <summary>
    ''' At twenty IDs a page the count is rounded up: 40 gives 2 pages, 45 gives 3, and 0 gives
    ''' none.
    ''' </summary>
    <Theory>
    <InlineData(0, 0)>
    <InlineData(40, 2)>
    <InlineData(45, 3)>
    Public Sub TwentyIDsFillAPage(ByVal ids As Short, ByVal pages As Integer)
        Dim window As ShellWindow = Open()
        ' The count goes straight into the presenter's first entry, not through the text box;
        ' TotalPages reads it from there.
        window.Presenter.EmPrepList.cEmPrepList(0).IDCount = ids
        Assert.Equal(pages, window.View.TotalPages())
        window.Close()
    End Sub

    <Fact>
    Public Sub TheIDSheetHeadsWithTheClinicsAddressAndPhone()
        Dim window As ShellWindow = Open()
        Dim presenter As EmPrepPresenter = window.Presenter
        ' These IDs and the expected strings match clinics in the ShellData.xml that Open loads.
        Dim central As New Guid("c1000000-0000-0000-0000-000000000001")
        Dim east As New Guid("c1000000-0000-0000-0000-000000000002")
        Assert.Equal({"Central WIC Clinic", "100 Congress Ave", "Building A", "Suite 200", "Austin, TX 78701-1234", "(512) 555-1234"},
                     {presenter.GetName(central), presenter.GetAddr1(central, "P"), presenter.GetAddr2(central, "P"), presenter.GetAddr3(central, "P"), presenter.GetAddr4(central, "P"), presenter.GetBusPhone(central)})
        ' For this clinic the test expects empty second and third lines and a ZIP with no
        ' plus-four part.
        Assert.Equal({"", "", "Austin, TX 78702", "(512) 555-9876"},
                     {presenter.GetAddr2(east, "P"), presenter.GetAddr3(east, "P"), presenter.GetAddr4(east, "P"), presenter.GetBusPhone(east)})
        ' With no clinic, the name and phone fall back to "NA", but the address choice is empty.
        Assert.Equal({"NA", "NA", ""}, {presenter.GetName(Guid.Empty), presenter.GetBusPhone(Guid.Empty), presenter.AddressToUse(Guid.Empty)})
        window.Close()
    End Sub

End Class
