Imports TALMEBEX.Infrastructure.Interface
Imports System.Drawing.Printing
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.EmPrep.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports Microsoft.Practices.ObjectBuilder


<SmartPart()> _
Public Class EmPrep
    Inherits Infrastructure.Layout.BaseClass_Form
    Implements IEmPrep

#Region "Data Members"
    Private _presenter As EmPrepPresenter = Nothing
    ''' <summary>
    ''' True only while bsEmPrep is bound to the presenter's list.
    ''' </summary>
    Private _dataBind As Boolean = False
    ''' <summary>
    ''' Clinic to reselect after rebinding; Guid.Empty means none.
    ''' </summary>
    Private _currCln_ID As Guid = Guid.Empty


#End Region

#Region "Constructors"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.TopLevel = False
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Sets the presenter of the view
    ''' </summary>
    <CreateNew()> _
    Public WriteOnly Property Presenter() As EmPrepPresenter
        Set(ByVal value As EmPrepPresenter)
            _presenter = value
            ' CreateNew makes ObjectBuilder supply a new presenter, which is linked back to this
            ' view.
            _presenter.View = Me
        End Set
    End Property

    ''' <summary>
    ''' Returns the CurrentEMPrep mapped to the current item in the binding source
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 	3/18/2008	Created
    ''' </history>
    Private ReadOnly Property CurrentEMPrep() As cEmPrep
        Get
            ' Nothing when the binding source is empty. TotalPages and the print handlers use the
            ' result without checking.
            If bsEmPrep.Current IsNot Nothing Then
                Return DirectCast(bsEmPrep.Current, cEmPrep)
            End If
            Return Nothing
        End Get
    End Property

#End Region

#Region "Overrides"
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The presenter loads its data before the base class load runs.
        _presenter.OnViewReady()
        MyBase.OnLoad(e)
    End Sub

#End Region

#Region "Implements IEmPrep"
    ''' <summary>
    ''' Binds the View to the Model
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	12/14/2007	Modifed; Moved all methods to Load methods.
    ''' </history>
    Public Sub BindData() Implements IEmPrep.BindData
        ' Kept False while the combo boxes are rebound. This way list changes do no validation,
        ' and SetSecurity, which runs when the agency selection changes, skips the access lookup
        ' and leaves _canExecute False.
        _dataBind = False

        LoadLocalAgencies()
        LoadComboBoxes()

        'If there are no Local Agencies, do not allow anything to be done.
        If _presenter.ClinicData.Count = 0 Then
            ' With no agencies, bsEmPrep gets no data and CurrentEMPrep stays Nothing, so
            ' SetButtons disables both print buttons.
            cboLocalAgency.ReadOnly = True
            cboLocalAgency.TabStop = False
        Else
            bsEmPrep.DataSource = _presenter.EmPrepList
            ' Set only after the binding source has data; SetSecurity and the ListChanged handler
            ' depend on it.
            _dataBind = True
            'Set the current Clinic ID
            If Not _currCln_ID.Equals(Guid.Empty) Then
                ' Restores a previously chosen clinic. The selection change reruns SetSecurity and
                ' SetButtons.
                cboLocalAgency.SelectedValue = _currCln_ID
            End If
        End If

        SetButtons()
    End Sub

    ''' <summary>
    ''' Sets the buttons
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	6/13/2007	Created
    ''' 	6/22/2007	Modified for finisar #316
    ''' 	3/28/2008	Modified (code review)
    ''' </history>
    Private Sub SetButtons()

        ' _canExecute comes from SetSecurity, and every input and button below requires it.
        cboLocalAgency.TabStop = _canExecute

        cboIDType.Enabled = _canExecute
        cboIDType.TabStop = _canExecute
        cboParticipantProfile.Enabled = _canExecute
        cboParticipantProfile.TabStop = _canExecute


        If CurrentEMPrep IsNot Nothing Then


            btnPrintID.Enabled = _canExecute AndAlso CurrentEMPrep.PrintIDButtonEnable
            btnPrintID.TabStop = _canExecute AndAlso CurrentEMPrep.PrintIDButtonEnable

            btnPrintFI.Enabled = _canExecute AndAlso CurrentEMPrep.PrintFIButtonEnable
            btnPrintFI.TabStop = _canExecute AndAlso CurrentEMPrep.PrintFIButtonEnable


            ' The ID count is only editable once an ID type is chosen.
            If Not String.IsNullOrEmpty(CurrentEMPrep.IDType) Then
                extBase.SetRequired(lblNumberIDToPrint, _canExecute)
                txtNumberIDToPrint.Enabled = _canExecute
                txtNumberIDToPrint.TabStop = _canExecute

            Else
                extBase.SetRequired(lblNumberIDToPrint, False)
                ' Clearing the box when no type is chosen keeps no count for a missing type.
                txtNumberIDToPrint.Text = String.Empty
                txtNumberIDToPrint.Enabled = False
                txtNumberIDToPrint.TabStop = False
            End If

            ' The food package and number of sets are only editable once a participant profile is
            ' chosen.
            If Not String.IsNullOrEmpty(CurrentEMPrep.PartProCd) Then
                extBase.SetRequired(lblModelFoodPackage, _canExecute)
                extBase.SetRequired(lblNumberFISets, _canExecute)
                cboModelFoodPackage.Enabled = _canExecute
                cboModelFoodPackage.TabStop = _canExecute
                txtNumberFISets.Enabled = _canExecute
                txtNumberFISets.TabStop = _canExecute
            Else
                extBase.SetRequired(lblModelFoodPackage, False)
                extBase.SetRequired(lblNumberFISets, False)
                cboModelFoodPackage.Enabled = False
                cboModelFoodPackage.TabStop = False
                txtNumberFISets.Text = String.Empty
                txtNumberFISets.Enabled = False
                txtNumberFISets.TabStop = False

            End If

        Else
            btnPrintID.Enabled = False
            btnPrintID.TabStop = False

            btnPrintFI.Enabled = False
            btnPrintFI.TabStop = False
            extBase.SetRequired(lblNumberIDToPrint, False)
            extBase.SetRequired(lblModelFoodPackage, False)
            extBase.SetRequired(lblNumberFISets, False)

        End If

    End Sub

    ''' <summary>
    ''' Set Focus on the Form
    ''' </summary>
    ''' <remarks>
    ''' Simulates SetFocus event that is common to the other forms
    ''' </remarks>
    ''' <history>
    ''' 	12/14/2007	Modified
    ''' </history>
    Public Sub SetFocus() Implements IEmPrep.SetFocus
        Me.txtFocus.Focus()

    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Load and Bind the Local Agency Combobox entries
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	12/14/2007	Created
    ''' </history>
    Private Sub LoadLocalAgencies()
        'Load Combobox with the local Agencies belonging to the County
        With Me.cboLocalAgency
            ' This display name is also used in the confirmation message after IDs are printed.
            .DisplayMember = "AgencyFFID_ClinicFFID_ClinicName"
            .ValueMember = "ID"
            .DataSource = _presenter.ClinicData
        End With
    End Sub

    ''' <summary>
    ''' Loads combo boxes by calling the presenter otherwise shows an error message
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' 	5/16/2007	Created
    ''' 	3/14/2008	Modified for TrackingItem#3645
    ''' </history>
    Private Sub LoadComboBoxes()

        With Me.cboIDType
            .DisplayMember = "LongDc"
            .ValueMember = "AssignedCd"
            'Modified for Tracking Item # 3616
            .DataSource = _presenter.IDList()
        End With

        With Me.cboParticipantProfile
            .DisplayMember = "LongDc"
            .ValueMember = "AssignedCd"
            'Modified for Tracking Item # 3616
            .DataSource = _presenter.PartProList()
        End With

        LoadModelFoodSelector()


    End Sub

    ''' <summary>
    ''' Loads model food packages selector
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	5/16/2007	Created
    ''' </history>
    Private Sub LoadModelFoodSelector()
        ' The food package list depends on the selected profile code. With no profile it is
        ' emptied.
        If cboParticipantProfile.SelectedItem IsNot Nothing Then
            'whenever participant profile changes reload the model food

            With Me.cboModelFoodPackage
                .DisplayMember = "Name"
                .ValueMember = "ID"
                .DataSource = _presenter.ModelRXList(DirectCast(cboParticipantProfile.SelectedValue, String))

            End With

        Else
            With Me.cboModelFoodPackage
                .DisplayMember = "Name"
                .ValueMember = "ID"
                .DataSource = Nothing
            End With
        End If

    End Sub

    ''' <summary>
    ''' Sets the process, view startups for the form
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	3/14/2008	Created
    ''' </history>
    Protected Overrides Sub SetSecurity()
        Dim selClinic As cClinicList
        Dim ua As Infrastructure.Interface.IUnitAccess = Nothing

        'If there are no Local Agencies, the following code is not executed
        If _dataBind AndAlso cboLocalAgency.SelectedValue IsNot Nothing Then
            selClinic = CType(cboLocalAgency.SelectedItem, cClinicList)
            _currCln_ID = selClinic.ID
            ' Rights are looked up per view, local agency and clinic, so changing the clinic can
            ' change what the user may do.
            ua = _presenter.GetAccess(ViewName, selClinic.LA_ID, selClinic.ID)
        End If

        If ua IsNot Nothing Then
            _canExecute = ua.CanExecute
        Else
            _canExecute = False
        End If

        MyBase.SetSecurity()
    End Sub


    Public Function TotalPages() As Integer
        Dim dblPageTot As Double

        dblPageTot = Convert.ToDouble(CurrentEMPrep.IDCount)
        Dim PageCount As Integer

        ' Twenty IDs fit on a page, so the count is rounded up. 45 IDs give 2 full pages plus a
        ' remainder of 5, so 3 pages; 40 IDs give exactly 2; 0 IDs give 0.
        PageCount = CType(Math.Floor(dblPageTot / 20), Integer)
        Dim AddPage As Integer
        AddPage = CType(dblPageTot Mod 20, Integer)

        If AddPage > 0 Then
            PageCount += 1
        End If

        Return PageCount
    End Function


    ''' <summary>
    ''' First of the consecutive IDs reserved by the last Print click; NextID reads it while pages
    ''' are drawn.
    ''' </summary>
    Dim _firstReservedID As Integer


    ''' <summary>
    ''' Zero-based index of the next page to print.
    ''' </summary>
    Private _currentPage As Integer = 0

    Public Function NextID(ByVal idx As Integer) As Integer


        ' Reserved IDs are consecutive. Index 0 is the first reserved ID, and index 44 is the
        ' first plus 44.
        Return _firstReservedID + idx

    End Function
#End Region

#Region "Event Handlers"

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        ' Security must be set before SetButtons, which reads _canExecute.
        SetSecurity()
        MyBase.OnShown(e)
        SetButtons()
    End Sub
    ''' <summary>
    ''' When changing to another clinic Local Agency
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	12/14/2007	Created
    ''' </history>
    Private Sub cboLocalAgency_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLocalAgency.SelectedIndexChanged
        ' Same order as OnShown: rights for the new clinic first, then the controls.
        SetSecurity()
        SetButtons()

    End Sub

    ''' <summary>
    ''' reloads model food packages when the participant profile changes
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 	5/16/2007	Created
    ''' </history>
    Private Sub cboParticipantProfile_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboParticipantProfile.SelectedValueChanged
        LoadModelFoodSelector()
    End Sub

    ''' <summary>
    ''' Handles when the data on the screen has been changed for bound fields
    ''' </summary>
    ''' <param name="sender">Binding source</param>
    ''' <param name="e">Arguments for list changed event</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 	5/16/2007	Created
    ''' 	6/14/2007	Modified the sequence of calling the presenter
    '''     6/19/2007   commented MessageBox.Show
    ''' </history>
    Private Sub bsEmPrep_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles bsEmPrep.ListChanged
        ' Skipped while rebinding. After each edit the entity is validated and the buttons are
        ' refreshed, so their state follows it.
        If _dataBind Then
            If bsEmPrep.Current IsNot Nothing Then
                _presenter.Validate(DirectCast(bsEmPrep.Current, cEmPrep))
            End If
            SetButtons()
        End If
    End Sub


    ''' <summary>
    ''' handles the Click event of the btnPrintID button.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	3/25/2008	Created
    ''' </history>
    Private Sub btnPrintID_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrintID.Click
        Dim idcnt As Integer
        Dim agcy_idtype As String
        Dim clinic As cClinicList
        Dim agcy_clnk_id As Guid
        Dim strMsgBoxText As String


        ' The count box takes at most three digits and no negatives, so the value fits Int16.
        idcnt = CType(CurrentEMPrep.IDCount, Int16)
        agcy_idtype = CType(cboIDType.SelectedValue, String)

        clinic = CType(cboLocalAgency.SelectedItem, cClinicList)
        agcy_clnk_id = clinic.ID
        ' The IDs are reserved before printing because the page handler reads them through NextID.
        ' A Retry in PrintEmergencyIds reprints the same block without reserving again.
        _firstReservedID = _presenter.ReserveIDs(agcy_clnk_id, agcy_idtype, CType(idcnt, Int16))
        _currentPage = 0

        Dim ppd As New PrintPreviewDialog()
        ppd.Document = _printDocument


        'Printing
        PrintEmergencyIds()

        strMsgBoxText = "Assigned " & CurrentEMPrep.IDCount.ToString & " "
        strMsgBoxText = strMsgBoxText + DirectCast(cboIDType.SelectedItem, cCode).LongDc
        strMsgBoxText = strMsgBoxText + " ID(s) to " & DirectCast(cboLocalAgency.SelectedItem, cClinicList).AgencyFFID_ClinicFFID_ClinicName
        strMsgBoxText = strMsgBoxText + " successfully."
        MessageBox.Show(strMsgBoxText, _
                        "Emergency IDs", _
                        MessageBoxButtons.OK)


    End Sub
    ''' <summary>
    ''' Prints the pages by invoking print_Page method in the inner loop
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	12/14/2007	Created
    ''' </history>
    Private Sub PrintEmergencyIds()
        ' Any exception from printing is reported as a connectivity problem. Retry calls this
        ' method again; Cancel ends the whole process.
        Try
            _printDocument.Print()
        Catch ex As Exception
            Dim mbxResult As MsgBoxResult
            mbxResult = ReThrowException(ex)
            If Not mbxResult.Equals(Nothing) Then
                If mbxResult.Equals(MsgBoxResult.Retry) Then
                    PrintEmergencyIds()
                Else
                    CloseApplication()
                End If
            End If
        Finally


        End Try
    End Sub


    Private Sub IEmPrep_PrepareToClose() Implements IEmPrep.PrepareToClose
        If bsEmPrep IsNot Nothing Then
            ' List change events are stopped first, so releasing the binding source does not run
            ' validation and button updates during close.
            bsEmPrep.RaiseListChangedEvents = False
            bsEmPrep = Nothing
        End If

        If extBase IsNot Nothing Then
            extBase.CleanUp()
            extBase.Dispose()
            extBase = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Closes the application
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	12/14/2007	Created
    ''' </history>
    Private Sub CloseApplication()
        ' Environment.Exit ends the process with exit code 0, not just this screen. Nothing after
        ' this call runs.
        Environment.Exit(0)
    End Sub

    '''<summary>
    '''Throws the exception to the user.
    '''</summary>
    '''<param name="ex">The exception</param>
    '''<remarks>
    '''</remarks>
    '''<history>
    '''     12/14/2007   Created
    '''</history>
    Private Function ReThrowException(ByVal ex As Exception) As MsgBoxResult
        Dim mbx As MsgBoxResult = Nothing

        ' The DialogResult is cast to MsgBoxResult. The two enumerations use the same numbers for
        ' Retry and Cancel, so the caller's Retry test holds.
        mbx = CType(MessageBox.Show("The workstation or application cannot communicate with the server." + vbCrLf + _
                        "When the connectivity problem has been resolved, press Retry;" + vbCrLf + _
                        "otherwise, press Cancel to close the application.", _
                        "Connectivity Problem", _
                        MessageBoxButtons.RetryCancel, _
                        MessageBoxIcon.Question), MsgBoxResult)

        Return mbx
    End Function

    ' ---BEGIN---code added for SIR #1564---06/12/2007----------------
    '''<summary>
    '''Prints a page in the document
    '''</summary>
    '''<param name="sender">Invokes the print method in the Document dialog class</param>
    '''<param name="e">PrintPageEvent arguments take the attributes and deliver it to the Graphics 
    ''' 			    class instance</param>
    '''<remarks>
    '''Deciding text, font and location. According to the places that needs to be printed next, 
    '''routines adjusts itself and find the correct values for the x, y coordinated.
    '''</remarks>
    '''<history>
    ''' 	6/12/2007   Created
    ''' 	06/14/2007  Deleted unused statements
    '''     06/18/2007  modified ID position. 
    '''                 created "do-until" loop and modified the margin settings
    '''     6/20/2007   modified loop conditions and code in print preview and printing in code 
    '''                 same for this.
    ''' </history>
    Private Sub PrintDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles _printDocument.PrintPage
        Dim g As Graphics
        Dim strText As String
        Dim pbrush As System.Drawing.Brush

        pbrush = Brushes.Black

        ' set graphic unit to inch
        g = e.Graphics
        ' MarginBounds values below are in hundredths of an inch, so they are divided by 100 to
        ' match this unit.
        g.PageUnit = GraphicsUnit.Inch

        ' define font sizes
        Dim fntRegular As Font
        fntRegular = New Font("Arial", 10, FontStyle.Regular)
        Dim fntBold As Font
        fntBold = New Font("Arial", 10, FontStyle.Bold)
        Dim fntHead As Font
        fntHead = New Font("Arial", 12, FontStyle.Bold)

        'values in the EBMargins()() are very small. Doing the calculations with e.Margin values 
        ' and well deciding what starting point is exactly.
        'page margins off from the real size.
        Dim dblMarginTop As Single = CType(e.MarginBounds.Top / 100, Single)
        Dim dblMarginLeft As Single = CType(e.MarginBounds.Left / 100, Single)
        Dim dblMarginBottom As Single = CType(e.MarginBounds.Bottom / 100, Single)
        Dim dblMarginRight As Single = CType(e.MarginBounds.Right / 100, Single)

        'define all margins of the page printed. 
        Dim dblMarginWidth As Single = 6.5F
        Dim dblMarginLine As Single = 0.75

        'Define tab space.
        Dim dblTab1 As Single = 0.75
        Dim dblTab2 As Single = 0.5
        Dim dblTab3 As Single = 2.0

        'definitions for actual page marginals. 
        Dim dblPageTopStart As Single = 1.0

        Dim dblPageBottomEnd As Single = CType(dblMarginTop + (e.MarginBounds.Height / 100) - 1, Single)
        ' The page number line sits 0.75 inch below the margin height. With 1-inch margins on an
        ' 11-inch page, MarginBounds.Height is 900, so this is 9.75 inches.
        Dim dblDownThere As Single = CType(e.MarginBounds.Height / 100 + 0.75, Single)
        Dim dblPageLeftStart As Single = 3
        Dim dblPageLeftSign As Single = CType(dblDownThere - 0.5, Single)
        Dim intPartial As Integer = 0

        'Define top of the page.
        Dim yVal As Single = dblPageTopStart

        g.DrawString("WIC Program-Emergency WIC ID Numbers", fntHead, pbrush, CType(dblMarginLeft + dblTab1 + 1.0, Single), CType(dblMarginTop + 0.3, Single))

        'Print date.
        yVal += 1
        g.DrawString(Date.Now.ToString("MM/dd/yyyy"), fntRegular, pbrush, dblMarginLeft, yVal)

        'Print Local Agency name.
        yVal += 2 * fntRegular.GetHeight(e.Graphics)
        g.DrawString(_presenter.GetName(CType(cboLocalAgency.SelectedItem, cClinicList).ID), fntRegular, pbrush, dblMarginLeft, yVal)

        'Print address at this point.
        yVal += fntRegular.GetHeight(e.Graphics)
        strText = _presenter.AddressToUse(CType(cboLocalAgency.SelectedItem, cClinicList).ID)
        Dim _strAddress As String = String.Empty

        _strAddress = _presenter.GetAddr1(CType(cboLocalAgency.SelectedItem, cClinicList).ID, strText)
        If Not String.IsNullOrEmpty(_strAddress) Then
            g.DrawString(_strAddress, fntRegular, pbrush, dblMarginLeft, yVal)
            yVal += fntRegular.GetHeight(e.Graphics)
            intPartial += 1

        End If

        _strAddress = _presenter.GetAddr2(CType(cboLocalAgency.SelectedItem, cClinicList).ID, strText)
        If Not String.IsNullOrEmpty(_strAddress) Then
            g.DrawString(_strAddress, fntRegular, pbrush, dblMarginLeft, yVal)
            yVal += fntRegular.GetHeight(e.Graphics)
            intPartial += 1
        End If

        _strAddress = _presenter.GetAddr3(CType(cboLocalAgency.SelectedItem, cClinicList).ID, strText)
        If Not String.IsNullOrEmpty(_strAddress) Then
            g.DrawString(_strAddress, fntRegular, pbrush, dblMarginLeft, yVal)
            yVal += fntRegular.GetHeight(e.Graphics)
            intPartial += 1
        End If

        _strAddress = _presenter.GetAddr4(CType(cboLocalAgency.SelectedItem, cClinicList).ID, strText)
        If Not String.IsNullOrEmpty(_strAddress) Then
            g.DrawString(_strAddress, fntRegular, pbrush, dblMarginLeft, yVal)
            yVal += fntRegular.GetHeight(e.Graphics)
            intPartial += 1
        End If

        _strAddress = _presenter.GetBusPhone(CType(cboLocalAgency.SelectedItem, cClinicList).ID)
        If Not String.IsNullOrEmpty(_strAddress) Then
            g.DrawString(_strAddress, fntRegular, pbrush, dblMarginLeft, yVal)
            ' The phone number is followed by a blank line before the body text.
            yVal += 2 * fntRegular.GetHeight(e.Graphics)
            intPartial += 1
        End If

        'Print body at this point.
        strText = "The following " & DirectCast(cboIDType.SelectedItem, cCode).LongDc.Trim() & " ID numbers have been reserved by your clinic in case the WIC"
        g.DrawString(strText, fntRegular, pbrush, dblMarginLeft, yVal)
        yVal += fntRegular.GetHeight(e.Graphics)
        strText = "System is unavailable:"
        g.DrawString(strText, fntRegular, pbrush, dblMarginLeft, yVal)

        '---BEGIN--- modified code for SIR #1715 of 209 ---06/14/2007------------
        'Draw rectangles.
        Dim rec As New Rectangle()
        Dim p As New System.Drawing.Pen(Color.Black)

        ' The table starts at a fixed 3 inches plus a quarter inch per address or phone line
        ' printed above it, not at the running position. With three address lines and a phone
        ' number, intPartial is 4 and the header row sits at 4 inches.
        yVal = CType(3 + (intPartial * 0.25), Single)
        ' From here coordinates are in points, 72 to the inch, so inch values are multiplied by
        ' 72. The 180-point box is 2.5 inches wide, which is why the second column starts at
        ' margin plus 2.5 inches. 252 points is 3.5 inches, and the 18-point height equals the
        ' 0.25-inch row step.
        g.PageUnit = GraphicsUnit.Point

        'Draw marginals
        g.DrawString("Indicate when Assigned", fntBold, pbrush, CType((dblMarginLeft + 0.05) * 72, Single), yVal * 72 + 3)
        g.DrawString(DirectCast(cboIDType.SelectedItem, cCode).LongDc.Trim() & " ID", fntBold, pbrush, CType((dblMarginLeft + 2.55) * 72, Single), yVal * 72 + 3)

        'Draw rectangles
        rec.X = CType(dblMarginLeft * 72, Integer)
        rec.Y = CType(yVal * 72, Integer)
        rec.Width = 180
        rec.Height = 18
        g.DrawRectangle(p, rec)

        rec.X = CType((dblMarginLeft + 2.5) * 72, Integer)
        rec.Width = 252
        g.DrawRectangle(p, rec)

        yVal = CType(yVal + 0.25, Single)

        'Measure the pages of report.
        Dim intCurr As Integer = 0
        Dim intPage As Integer = 0
        ' Each page prints the slice of 20 indices starting at page times 20, cut off at IDCount.
        ' With 45 IDs the third page (_currentPage 2) prints indices 40 through 44.
        intCurr = _currentPage * 20
        intPage = intCurr + 20

        If intPage > CType(CurrentEMPrep.IDCount, Int16) Then
            intPage = CType(CurrentEMPrep.IDCount, Int16)
        End If

        While (intCurr < intPage)

            'Draw rectangles.
            rec.X = CType(dblMarginLeft * 72, Integer)
            rec.Y = CType(yVal * 72, Integer)
            rec.Width = 180
            rec.Height = 18
            g.DrawRectangle(p, rec)
            rec.X = CType((dblMarginLeft + 2.5) * 72, Integer)
            rec.Width = 252
            g.DrawRectangle(p, rec)

            'Print Reserved ID Number
            g.DrawString(NextID(intCurr).ToString, fntRegular, pbrush, CType((dblMarginLeft + 2.55) * 72, Single), yVal * 72 + 3)
            yVal = CType(yVal + 0.25, Single)

            intCurr = intCurr + 1

        End While
        '---END--- modified code for SIR #1715 of 209 ---06/14/2007--------------

        'Print page number.
        g.PageUnit = GraphicsUnit.Inch
        ' Incremented before drawing, so the printed number is one-based. The HasMorePages test
        ' below compares this number to the total.
        _currentPage += 1
        g.DrawString("Page " & _currentPage.ToString & " of " & TotalPages().ToString(), fntRegular, pbrush, CType(dblMarginLeft + 5.5, Single), dblDownThere)

        '---BEGIN--- code added for SIR #1715 of 209 ---06/20/2007------------
        If _currentPage < TotalPages() Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
        '---END--- code added for SIR #1715 of 209 ---06/20/2007--------------
        fntRegular.Dispose()
        fntBold.Dispose()
        fntHead.Dispose()
        p.Dispose()
        g = Nothing

    End Sub

    Private Sub PrintDocument_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles _printDocument.BeginPrint
        ' Reset for each print job, so a Retry after a failed print starts again at page 1.
        _currentPage = 0
    End Sub
    ' ---END-----06/12/2007--------------------------------------------

    ''' <summary>
    ''' handles the Click event of the btnPrintFI button.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	12/14/2007	Created
    ''' </history>
    Private Sub btnPrintFI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintFI.Click
        Dim fi_nr As Integer
        Dim mfr As cMRxReadOnly
        Dim fiqty As Integer
        Dim selpr As cClinicList
        Dim agcy_clnk_id As Guid
        Dim ok As Boolean

        'Identify clinic
        mfr = CType(Me.cboModelFoodPackage.SelectedItem, cMRxReadOnly)
        selpr = CType(Me.cboLocalAgency.SelectedItem, cClinicList)
        agcy_clnk_id = selpr.ID

        'Generate Rx details in the rx_state table
        _presenter.GenerateStateRxRecords(mfr)


        'Generate Manual FIs for the participant.
        fiqty = _presenter.GetTotalFICount(CInt(CurrentEMPrep.FICount))
        fi_nr = _presenter.GetFirstFINr(fiqty)

        ' Nothing for an Integer is 0, so a first FI number of 0 is taken to mean none are
        ' available.
        If fi_nr = Nothing Then
            MessageBox.Show("No FI numbers are available. FIs can not be printed.", "Print FIs", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Else
            ' One set of FI records is generated per requested set; a count of 0 generates none.
            For i As Integer = 0 To CInt(CurrentEMPrep.FICount) - 1
                _presenter.GenerateFIRecords(agcy_clnk_id, mfr.ID)
            Next

            ' Records are saved before printing. If printing fails, the saved changes are rolled
            ' back.
            _presenter.SaveAndUpdate()

            ok = True
            While (ok)
                If _presenter.PrintFIs() Then
                    MessageBox.Show("Printed " & CurrentEMPrep.FICount.ToString & " set(s) of Manual FI successfully.", _
                                    "Manual FI", _
                                    MessageBoxButtons.OK)
                    ok = False
                Else
                    _presenter.RollBackDBChanges()
                    ok = False
                End If
            End While

        End If

        ' Generated data is cleared on every path, including when no FI numbers are available.
        _presenter.ClearGeneratedData()

    End Sub

#End Region

End Class
