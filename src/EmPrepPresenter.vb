' Presenter for an emergency preparation screen. It loads the clinics the user may see, based on
' their permission level. It turns a chosen model Rx into state Rx records, reserves a block of FI
' numbers, and builds one FI record and one printed check for each state FI. It then saves through
' the system admin clinic service and prints the checks. The expected order of calls is
' GenerateStateRxRecords, GetTotalFICount, GetFirstFINr, GenerateFIRecords, then SaveAndUpdate and
' PrintFIs; RollBackDBChanges undoes a saved run. Shared state is held in _emPrepEntity, AllChecks
' and _fiNr, plus several lists and values that are loaded once and cached.
Imports System.Collections.Generic
Imports System.Collections
Imports System.ComponentModel
Imports System.Linq
Imports System.Text
Imports System.Windows.Forms
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.SecurityController.Interface
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.CodeController.Interface
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.FoodRuleController.Interface
Imports TALMEBEX.FoodRuleController.Interface.Services
Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.PrintCheckController.Interface
Imports TALMEBEX.PrintCheckController.Interface.Services
Imports TALMEBEX.PrintCheckController.Interface.BusinessEntities
Imports TALMEBEX.SystemParameterController.Interface
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports TALMEBEX.ForwardFacingIDController.Interface
Imports TALMEBEX.ForwardFacingIDController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.EmPrep.Interface
Imports TALMEBEX.LoginController.Interface
Imports TALMEBEX.LoginController.Interface.Services
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports BusEntity = TALMEBEX.EmPrep.Interface.BusinessEntities
Imports TALMEBEX.UIOutputImageController.Interface.Services
Imports TALMEBEX.UIOutputImageController.Interface.BusinessEntities
Imports System.Drawing
Imports System.IO
Public Class EmPrepPresenter
	Inherits Presenter(Of IEmPrep)

	''' <summary>
	''' Most of the service fields here are filled by the ServiceDependency setters further down
	''' when CompositeUI builds the presenter, not by code in this class.
	''' </summary>
	Private _printCheckService As IPrintCheckService
	Private _systemParamService As ISystemParameterService
	Private _systemAdminCSService As SystemAdminCSProxyService.ISystemAdminClinicService
	Private _systemAdminService As SystemAdminProxyService.ISystemAdminProxyService
	Private _ffIDService As IForwardFacingIDService
	Private _errorService As IErrorMessageService
	Private _translator As IEntityTranslatorService
	''' <summary>
	''' Holds the text of the messages from the most recent Validate call; it is emptied at the
	''' start of each call.
	''' </summary>
	Private _strErrorMsg As New StringBuilder
	Private _laservice As TALMEBEX.LAClinicCountiesController.Interface.Services.ILocalAgencyService
	Private _loginservice As TALMEBEX.LoginController.Interface.Services.ILoginService
	Private _foodRuleService As IFoodRuleService
	Private _codeService As ICodeService
	Private _UIOutputImagesService As IUIOutputImageService
	''' <summary>
	''' Holds the translated result of the last clinic lookup made by CurrentClinic.
	''' </summary>
	Private _clinicDatasetEntity As BusEntity.cClinicsDatasetEntity
	''' <summary>
	''' Checks collected by GenerateFIRecords and printed together by PrintFIs; it is created on
	''' demand through AllChecks.
	''' </summary>
	Private _allChecks As cPrintedChecksEntity
	''' <summary>
	''' Loaded on first use by ProdContainerList and kept for the life of the presenter.
	''' </summary>
	Private _prodContainerList As ClientList(Of cProdContainerReadOnly) = Nothing
	''' <summary>
	''' The working dataset. GenerateStateRxRecords fills cStateRxList, GenerateFIRecords fills
	''' cFIList, and SaveAndUpdate replaces the whole object with the translated service response.
	''' </summary>
	Private _emPrepEntity As BusEntity.cEmergencyPrepDataSetEntity
	Private _headerImage As cUIOutputImage
	Private _footerImage As cUIOutputImage
	''' <summary>
	''' Built once by ClinicData according to the user's permission level.
	''' </summary>
	Private _clinicList As ClientList(Of cClinicList) = Nothing
	Private _idList As ClientList(Of cCode)
	''' <summary>
	''' Starts empty; EmPrepList adds one blank entry the first time it is read.
	''' </summary>
	Private _emPrepList As BusEntity.cEmPrepList = New BusEntity.cEmPrepList()
	''' <summary>
	''' Single-clinic cache used by CurrentClinic, compared by ID on each read.
	''' </summary>
	Private _curClinic As BusEntity.cClinic = Nothing
	''' <summary>
	''' Guid.Empty means the staff ID has not been fetched yet.
	''' </summary>
	Private _loggedInUserID As Guid = Guid.Empty

	''' <summary>
	''' Stays Nothing until FIExpireDT first computes it; after that the date is fixed.
	''' </summary>
	Dim _expireDate As Date?
	''' <summary>
	''' Next FI number to hand out. GetFirstFINr sets it, and GenerateFIRecords increments it once
	''' per FI.
	''' </summary>
	Dim _fiNr As Integer = 0

	<ServiceDependency()> _
	Public WriteOnly Property PrintChkService() As IPrintCheckService
		Set(ByVal value As IPrintCheckService)
			_printCheckService = value
		End Set
	End Property


	<ServiceDependency()> _
	Public WriteOnly Property SAService() As SystemAdminProxyService.ISystemAdminProxyService
		Set(ByVal value As SystemAdminProxyService.ISystemAdminProxyService)
			_systemAdminService = value
		End Set
	End Property

	<ServiceDependency()> _
	Public WriteOnly Property FFIDService() As IForwardFacingIDService
		Set(ByVal value As IForwardFacingIDService)
			_ffIDService = value
		End Set
	End Property

	<ServiceDependency()> _
	   Public WriteOnly Property SACSService() As SystemAdminCSProxyService.ISystemAdminClinicService
		Set(ByVal value As SystemAdminCSProxyService.ISystemAdminClinicService)
			_systemAdminCSService = value
		End Set
	End Property

	<ServiceDependency()> _
	Public WriteOnly Property TranslatorService() As IEntityTranslatorService
		Set(ByVal value As IEntityTranslatorService)
			_translator = value
		End Set
	End Property

	<ServiceDependency()> _
	Public WriteOnly Property LAService() As TALMEBEX.LAClinicCountiesController.Interface.Services.ILocalAgencyService
		Set(ByVal value As TALMEBEX.LAClinicCountiesController.Interface.Services.ILocalAgencyService)
			_laservice = value
		End Set
	End Property

	<ServiceDependency()> _
	Public WriteOnly Property LoginService() As TALMEBEX.LoginController.Interface.Services.ILoginService
		Set(ByVal value As TALMEBEX.LoginController.Interface.Services.ILoginService)
			_loginservice = value
		End Set
	End Property

	''' <summary>
	''' Replacing this object changes what generation, rollback and save operate on.
	''' </summary>
	Public Property Data() As BusEntity.cEmergencyPrepDataSetEntity
		Get
			Return _emPrepEntity
		End Get
		Set(ByVal value As BusEntity.cEmergencyPrepDataSetEntity)
			_emPrepEntity = value
		End Set
	End Property

	<ServiceDependency()> _
	Public WriteOnly Property FoodRuleService() As IFoodRuleService
		Set(ByVal value As IFoodRuleService)
			_foodRuleService = value
		End Set
	End Property

	<ServiceDependency()> _
	Public WriteOnly Property SysParmService() As ISystemParameterService
		Set(ByVal value As ISystemParameterService)
			_systemParamService = value
		End Set
	End Property

	<ServiceDependency()> _
	Public WriteOnly Property CodeService() As ICodeService
		Set(ByVal value As ICodeService)
			_codeService = value
		End Set
	End Property

	''' <summary>
	''' The list is built once from the permission level for "Emergency Preparation" and then
	''' cached. A level not named in the Select leaves _clinicList Nothing, so the getter returns
	''' Nothing and tries again on the next read.
	''' </summary>
	Public ReadOnly Property ClinicData() As ClientList(Of cClinicList)
		Get
			If (_clinicList Is Nothing) Then

				Dim _securityService As ISecurityService = Me.WorkItem.Services.Get(Of ISecurityService)(True)
				Dim _accessLevel As Level = _securityService.GetExecutePermissionLevel("Emergency Preparation")

				Select Case _accessLevel
					Case Level.None
						_clinicList = New ClientList(Of cClinicList)()

					Case Level.MyClnc
						Dim newclnc As New ClientList(Of cClinicList)()
						' Fetches only the user's own clinic, using the LAID and ClinicID from the
						' application settings. A Nothing result gives an empty list.
						Dim myclnc As cClinicList = _laservice.GetClinic(_loginservice.GetUserApplicationSetting().LAID, _loginservice.GetUserApplicationSetting().ClinicID)
						If myclnc IsNot Nothing Then
							newclnc.Add(myclnc)
						End If
						_clinicList = newclnc

					Case Level.OtherSts
						Dim newclnc As New ClientList(Of cClinicList)()
						' Fetches the clinics and keeps only those whose LA_ID matches the user's
						' own LAID.
						Dim locclnclist As ClientList(Of cClinicList) = _laservice.GetMyClinics(False)
						For Each c As cClinicList In locclnclist
							If c.LA_ID = _loginservice.GetUserApplicationSetting().LAID Then
								newclnc.Add(c)
							End If
						Next c
						_clinicList = newclnc
					Case Level.AllSts
						' The full list is returned without filtering.
						_clinicList = _laservice.GetMyClinics(False)
				End Select
			End If
			Return _clinicList
		End Get
	End Property

	Public ReadOnly Property EmPrepList() As BusEntity.cEmPrepList
		Get
			' Guarantees at least one entry, so a view bound to the list always has a row.
			If _emPrepList.cEmPrepList.Count = 0 Then
				Dim curEmPrep As New BusEntity.cEmPrep()
				_emPrepList.cEmPrepList.Add(curEmPrep)
			End If
			Return _emPrepList
		End Get
	End Property

	''' <summary>
	''' The first read creates a LoginService directly and caches the staff ID. If that returns
	''' Guid.Empty, the next read asks again.
	''' </summary>
	Private ReadOnly Property GetUserID() As Guid
		Get
			If Guid.Empty.Equals(_loggedInUserID) Then
				Dim oLoginService As ILoginService = New TALMEBEX.LoginController.Services.LoginService()
				_loggedInUserID = oLoginService.GetStfpID()
			End If
			Return _loggedInUserID

		End Get
	End Property

	''' <summary>
	''' Computed once from the "FI.NumberofDaystoExpireManualFI" parameter. For example, a value of
	''' 30 read first at time T gives T plus 30 days, and every later FI gets that same date. A
	''' missing value gives the current time.
	''' </summary>
	Private ReadOnly Property FIExpireDT() As Date
		Get
			If _expireDate Is Nothing Then

				Dim paramService As ISystemParameterService = WorkItem.Services.Get(Of ISystemParameterService)(True)
				Dim param As TALMEBEX.SystemParameterController.Interface.BusinessEntities.cSystemParameter = paramService.GetSystemParameter("FI.NumberofDaystoExpireManualFI")


				If param.IntegerValue IsNot Nothing Then
					'5326
					_expireDate = Date.Now().AddDays(param.IntegerValue)
				Else
					_expireDate = Date.Now().AddDays(0)
				End If
			End If
			Return _expireDate
		End Get
	End Property

	''' <summary>
	''' Created on demand, so GenerateFIRecords, ClearGeneratedData and PrintFIs never see Nothing.
	''' </summary>
	Private Property AllChecks() As cPrintedChecksEntity
		Get
			If _allChecks Is Nothing Then
				_allChecks = New cPrintedChecksEntity()
			End If
			Return _allChecks
		End Get
		Set(ByVal value As cPrintedChecksEntity)
			_allChecks = value
		End Set
	End Property

	''' <summary>
	''' Fetched once with both flags False. GetItemDescription searches it for every check line
	''' item.
	''' </summary>
	Private ReadOnly Property ProdContainerList() As ClientList(Of cProdContainerReadOnly)
		Get
			If _prodContainerList Is Nothing Then
				_prodContainerList = _foodRuleService.GetContainers(False, False)
			End If
			Return _prodContainerList
		End Get
	End Property

	Public Overrides Sub OnViewReady()
		'make the service calls here...setup your entity here
		MyBase.OnViewReady()
		' The images are fetched before the view binds, so HeaderImage and FooterImage have data
		' if the view reads them during binding.
		GetUIOutputImages()
		Me.View.BindData()
		ShowSystemMessage()
	End Sub

	''' <summary>
	''' Runs Enterprise Library validation on the entity. Each result's Message must be a numeric
	''' error code; it is looked up, and its PublicErrorDc is formatted with the result's
	''' Parameters. All messages are published through SendMessages, and the function returns True
	''' only when there are none.
	''' </summary>
	Public Function Validate(ByVal emprep As BusEntity.cEmPrep) As Boolean
		Dim _errorService As IErrorMessageService = Me.WorkItem.Services.Get(Of IErrorMessageService)(True)
		Dim errorList As New ClientList(Of cErrorMessage)()

		errorList.Clear()

		If _strErrorMsg Is Nothing Then
			_strErrorMsg = New StringBuilder()
		Else
			' Setting Length to zero reuses the buffer and drops the text from the previous run.
			_strErrorMsg.Length = 0
		End If

		Dim errorResults As ValidationResults = Validation.Validate(Of BusEntity.cEmPrep)(emprep)
		Dim errorMessage As cErrorMessage
		For Each Result As WICValidationResult In errorResults
			' Convert.ToInt32 throws if the validator message is not a number.
			errorMessage = _errorService.GetErrorMessage(Convert.ToInt32(Result.Message))
			errorMessage.PublicErrorDc = String.Format(errorMessage.PublicErrorDc, Result.Parameters)
			_strErrorMsg.Append(errorMessage.PublicErrorDc & vbCrLf)
			errorList.Add(errorMessage)
		Next

		'call event to send messages to the user
		RaiseEvent SendMessages(Me, New EventArgs(Of ClientList(Of cErrorMessage))(errorList))

		Return (errorList.Count = 0)
	End Function

	''' <summary>
	''' A pass-through to the service; note that it takes the ID type first and the clinic ID
	''' second.
	''' </summary>
	Public Function ReserveIDs(ByVal cln_ID As Guid, ByVal IDType As String, ByVal IDCnt As Short) As Integer
		'Service call to reserve IDs
		Return _systemAdminCSService.GetClinicRosterIds(IDType, cln_ID, IDCnt)
	End Function

	Public Function PartProList() As ClientList(Of cCode)
		Return _codeService.GetCodeList(List.PartProdTypes, True).cCodeList
	End Function

	''' <summary>
	''' Trims the participant type code before the lookup and sorts the result by Name, ascending. A
	''' Nothing code throws on Trim.
	''' </summary>
	Public Function ModelRXList(ByVal ParticipantTypeCd As String) As ClientList(Of cMRxReadOnly)
		Dim MRxList As ClientList(Of cMRxReadOnly) = _foodRuleService.GetModelRxsForParticipantType(ParticipantTypeCd.Trim(), True, True)
		'6153
		MRxList.SortList("Name", ListSortDirection.Ascending)
		Return MRxList

	End Function

	''' <summary>
	''' Built once with three entries: a blank one, "PART"/Person and "FAM "/Family. The trailing
	''' space in "FAM " is part of the code value, so any match on AssignedCd must include it.
	''' </summary>
	Public Function IDList() As ClientList(Of cCode)
		If _idList Is Nothing Then
			_idList = New ClientList(Of cCode)()
			Dim _null_Id As New cCode()
			_null_Id.AssignedCd = ""
			_null_Id.LongDc = ""
			_idList.Add(_null_Id)
			Dim _per_id As New cCode()
			_per_id.AssignedCd = "PART"
			_per_id.LongDc = "Person"
			_idList.Add(_per_id)

			Dim _fam_id As New cCode()
			_fam_id.AssignedCd = "FAM "
			_fam_id.LongDc = "Family"
			_idList.Add(_fam_id)

		End If

		Return _idList
	End Function

	Protected Overrides Sub PrepareToClose()
		' The base class prepares first, then the view gets its own chance before closing.
		MyBase.PrepareToClose()
		'sometimes the view may want to preform more tasks before it closes. Otherwise, don't override this method
		Me.View.PrepareToClose()
	End Sub


	''' <summary>
	''' Closes only when the event flag is True, because the same topics can be raised for other
	''' views.
	''' </summary>
	Private Sub CloseMyView(ByVal e As EventArgs(Of Boolean))
		'do not remove the check of the boolean flag from the event args, until you are sure that 
		'only you are intended to handle this event...otherwise bad things will happen
		If e.Data Then 'only handle the event you need return close the current view.
			OnCloseView()
		End If
	End Sub

	''' <summary>
	''' Order matters: base close first, then removal of the save task and system message, then
	''' disposal of the view, then disposal of the presenter itself.
	''' </summary>
	Public Sub OnCloseView()
		'do any closing operations here
		MyBase.CloseView()
		removeSaveTask()
		RemoveSystemMessage()

		'clean up the View that was created during Start
		If TypeOf Me.View Is IDisposable Then
			DirectCast(Me.View, IDisposable).Dispose()
		End If

		'terminate yourself---> calls Dispose()
		Dispose()
	End Sub

	''' <summary>
	''' Returns whatever the security service reports for the given unit, agency and clinic.
	''' </summary>
	Public Overridable Function GetAccess(ByVal unitName As String, ByVal localAgencyId As Guid, ByVal clinicId As Guid) As IUnitAccess
		Dim securityService As ISecurityService = Me.WorkItem.Services.Get(Of ISecurityService)(True)
		Return securityService.GetUnitPermission(unitName, localAgencyId, clinicId)
	End Function
	Public Sub PrintIDReport()
	End Sub

	Public ReadOnly Property HeaderImage() As Image
		Get
			' A new Image is made on each read. The MemoryStream is left open because
			' Image.FromStream needs its stream for as long as the image is used.
			Dim ms As New MemoryStream(_headerImage.OutputImage)
			Return Image.FromStream(ms)
		End Get
	End Property

	Public ReadOnly Property FooterImage() As Image

		Get
			Dim ms As New MemoryStream(_footerImage.OutputImage)
			Return Image.FromStream(ms)
		End Get

	End Property

	''' <summary>
	''' Takes the first image with ImageTypeCd "CLNS" as the header and the first with "BRST" as the
	''' footer. If the service returns Nothing, both fields stay unset.
	''' </summary>
	Private Sub GetUIOutputImages()

		'service call to retrieve ViewTab and WorkTab headers
		Dim _uiOutputIMageService As IUIOutputImageService = Me.WorkItem.Services.Get(Of IUIOutputImageService)(True)
		Dim images As ClientList(Of cUIOutputImage) = _uiOutputIMageService.GetUIOutputImages()
		' use a hashtable to extract the proper header
		Dim imageLookup As New Hashtable()
		If images IsNot Nothing Then
			imageLookup.Add("ImageTypeCd", "CLNS")
			_headerImage = images.FindFirstInTheList(imageLookup)
			' The lookup table is cleared so the second search matches only on the new type code.
			imageLookup.Clear()
			imageLookup.Add("ImageTypeCd", "BRST")
			_footerImage = images.FindFirstInTheList(imageLookup)
		End If
	End Sub

	''' <summary>
	''' Caches one clinic. A read with the cached ID returns it directly. A read with another ID
	''' clears the cache and calls itself once, which then takes the fetch branch. Only the first
	''' row of the returned clinic list is used. If no clinic is found, the cache stays Nothing and
	''' the next read fetches again.
	''' </summary>
	Default Public ReadOnly Property CurrentClinic(ByVal cid As Guid) As BusEntity.cClinic
		Get
			If _curClinic Is Nothing Then
				Dim _clinicDataset As TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicsDatasetEntity = _systemAdminService.GetClinics(cid)
				If _clinicDataset IsNot Nothing Then
					_clinicDatasetEntity = _translator.Translate(Of BusEntity.cClinicsDatasetEntity)(_clinicDataset)
					If Not _clinicDatasetEntity.cClinicList.Count = 0 Then
						_curClinic = _clinicDatasetEntity.cClinicList(0)
					End If
				End If
			Else
				If Not _curClinic.ID.Equals(cid) Then
					_curClinic = Nothing
					_curClinic = CurrentClinic(cid)
				End If
			End If

			Return _curClinic
		End Get
	End Property

	''' <summary>
	''' Returns "NA" when there is no clinic or its name is blank.
	''' </summary>
	Public Function GetName(ByVal cid As Guid) As String
		Dim clinicName As String = String.Empty
		Dim _curClinic As BusEntity.cClinic = CurrentClinic(cid)
		If _curClinic IsNot Nothing Then clinicName = _curClinic.Name

		If clinicName.Trim() = String.Empty Then clinicName = "NA"
		Return clinicName
	End Function

	''' <summary>
	''' Returns "P" when the clinic exists and an empty string otherwise; the GetAddr methods below
	''' read only the physical address fields.
	''' </summary>
	Public Function AddressToUse(ByVal cid As Guid) As String
		Dim addrUse As String = String.Empty
		Dim _curClinic As BusEntity.cClinic = CurrentClinic(cid)
		If _curClinic IsNot Nothing Then addrUse = "P"
		Return addrUse
	End Function

	''' <summary>
	''' Returns an empty string when there is no clinic or no first address line.
	''' </summary>
	Public Function GetAddr1(ByVal cid As Guid, ByVal addrType As String) As String
		Dim addr1 As String = String.Empty
		Dim _curClinic As BusEntity.cClinic = CurrentClinic(cid)
		If _curClinic IsNot Nothing AndAlso Not String.IsNullOrEmpty(_curClinic.PhysicalStreetAddrLine1) Then
			addr1 = _curClinic.PhysicalStreetAddrLine1
		End If
		Return addr1
	End Function

	Public Function GetAddr2(ByVal cid As Guid, ByVal addrType As String) As String
		Dim addr2 As String = String.Empty
		Dim _curClinic As BusEntity.cClinic = CurrentClinic(cid)
		If _curClinic IsNot Nothing AndAlso Not String.IsNullOrEmpty(_curClinic.PhysicalStreetAddrLine2) Then
			addr2 = _curClinic.PhysicalStreetAddrLine2
		End If
		Return addr2
	End Function

	''' <summary>
	''' Prefixes "Suite " only when a suite value is present.
	''' </summary>
	Public Function GetAddr3(ByVal cid As Guid, ByVal addrType As String) As String
		Dim addr3 As String = String.Empty
		Dim _curClinic As BusEntity.cClinic = CurrentClinic(cid)
		If Not _curClinic Is Nothing AndAlso Not String.IsNullOrEmpty(_curClinic.PhysicalSuite) Then
			addr3 = "Suite " & _curClinic.PhysicalSuite
		End If
		Return addr3
	End Function

	''' <summary>
	''' Builds "City, ST Zip-Plus4". For example, Springfield, IL, 62701 and 1234 give "Springfield,
	''' IL 62701-1234". With no city or state the result starts with a space, as in " 62701". Plus4
	''' is added only when a zip code is present.
	''' </summary>
	Public Function GetAddr4(ByVal cid As Guid, ByVal addrType As String) As String
		Dim addr4 As String = String.Empty
		Dim _curClinic As BusEntity.cClinic = CurrentClinic(cid)
		If Not _curClinic Is Nothing Then
			If Not String.IsNullOrEmpty(_curClinic.PhysicalCity) Then
				addr4 = _curClinic.PhysicalCity
			End If
			If Not String.IsNullOrEmpty(_curClinic.PhysicalState) Then
				If Not String.IsNullOrEmpty(addr4) Then
					addr4 = addr4 & ", " & _curClinic.PhysicalState
				Else
					addr4 = _curClinic.PhysicalState
				End If
			End If
			If Not String.IsNullOrEmpty(_curClinic.PhysicalZipCode) Then
				'see if we need the space
				addr4 = addr4 & " " & _curClinic.PhysicalZipCode
				If Not String.IsNullOrEmpty(_curClinic.PhysicalZipPlus4) Then
					addr4 = addr4 & "-" & _curClinic.PhysicalZipPlus4
				End If
			End If
		End If
		Return addr4
	End Function

	''' <summary>
	''' Area code "217" and PhoneNr "5551234" give "(217) 555-1234". PhoneNr must have at least
	''' seven characters or Substring throws. An empty result becomes "NA".
	''' </summary>
	Public Function GetBusPhone(ByVal cid As Guid) As String
		Dim clncPhone As String = String.Empty
		Dim _curClinic As BusEntity.cClinic = CurrentClinic(cid)
		If Not _curClinic Is Nothing Then
			If Not String.IsNullOrEmpty(_curClinic.PhoneAreaCode) Then
				clncPhone = "(" & _curClinic.PhoneAreaCode & ") "
			End If
			If Not String.IsNullOrEmpty(_curClinic.PhoneNr) Then
				clncPhone = clncPhone & _curClinic.PhoneNr.Substring(0, 3) & "-" & _curClinic.PhoneNr.Substring(3, 4)
			End If
		End If
		If clncPhone.Trim() = String.Empty Then clncPhone = "NA"
		Return clncPhone
	End Function

	''' <summary>
	''' Searches ClinicData, so a clinic outside the user's permitted list gives "NA". The value
	''' found becomes the AgencyClinicID on every printed check.
	''' </summary>
	Public Function GetClinicLongName(ByVal cid As Guid) As String
		Dim clncLongName As String = String.Empty
		Dim clncItem As cClinicList = Nothing
		Dim clinicList As ClientList(Of cClinicList) = ClinicData
		Dim locHash As New Hashtable()
		locHash.Add("ID", cid)
		clncItem = clinicList.FindFirstInTheList(locHash)

		If clncItem IsNot Nothing Then
			clncLongName = clncItem.AgencyFFID_ClinicFFID
		End If
		If clncLongName.Trim() = String.Empty Then clncLongName = "NA"

		Return clncLongName
	End Function

	''' <summary>
	''' Returns the container's FIDc, or an empty string when the ID is not in ProdContainerList.
	''' </summary>
	Public Function GetItemDescription(ByVal PconID As Guid) As String
		Dim pConDesc As String = String.Empty
		Dim PconItem As cProdContainerReadOnly = Nothing
		Dim itemlookup As New Hashtable()
		itemlookup.Add("ID", PconID)
		PconItem = Me.ProdContainerList.FindFirstInTheList(itemlookup)

		If PconItem IsNot Nothing Then
			pConDesc = PconItem.FIDc
		End If
		Return pConDesc
	End Function

	''' <summary>
	''' Fetches the full model. The dataset is created if it does not exist; otherwise earlier FIs,
	''' state Rx records and checks are cleared, so repeated generation does not pile up.
	''' </summary>
	Public Sub GenerateStateRxRecords(ByRef model As cMRxReadOnly)
		Dim modelProfile As cModelForProfile = _foodRuleService.GetModelRx(model.ID)

		If _emPrepEntity Is Nothing Then
			_emPrepEntity = New BusEntity.cEmergencyPrepDataSetEntity()
		Else
			ClearGeneratedData()
		End If
		ParseModelFoodPackageDataSet(modelProfile.FullRxDataset, _emPrepEntity.cStateRxList)
	End Sub

	''' <summary>
	''' Counts every state FI under every content of every state Rx, then multiplies by the package
	''' count. For example, three contents with one FI each and five packages give 15.
	''' </summary>
	Public Function GetTotalFICount(ByVal totPackages As Integer) As Integer
		Dim totFICount As Integer = 0
		If Not _emPrepEntity Is Nothing Then
			For Each staterx As BusEntity.cStateRx In _emPrepEntity.cStateRxList
				For Each srxContent As BusEntity.cSRxContents In staterx.cSRxContentsList
					For Each sFI As BusEntity.cStateFI In srxContent.cStateFIList
						totFICount += 1
					Next
				Next
			Next
		End If
		Return totPackages * totFICount
	End Function

	''' <summary>
	''' Reserves the whole count in one block and gives its first number.
	''' </summary>
	Public Function GetFirstFINr(ByVal totFICount As Integer) As Integer
		' Must run before GenerateFIRecords, which numbers FIs upward from the value stored here.
		_fiNr = _ffIDService.GetFINumber(totFICount)
		Return _fiNr 'Will bring the first number in the "block" of reserved FINrs
	End Function

	''' <summary>
	''' Creates one FI, one grouping and one printed check for each state FI. For example, with
	''' _fiNr at 1000 and three state FIs, the FI numbers are "1000", "1001" and "1002", the
	''' groupings get SequenceNR 0, 1 and 2 under one GroupID, and _fiNr ends at 1003.
	''' </summary>
	Public Sub GenerateFIRecords(ByVal cln_ID As Guid, ByVal modelID As Guid)
		Dim FF_ID As String = GetClinicLongName(cln_ID)
		' Generated once per call, so all FIs from this run share one group.
		Dim grpID As Guid = Guid.NewGuid()
		Dim seqCount As Integer = 0
		If Not _emPrepEntity Is Nothing Then
			For Each staterx As BusEntity.cStateRx In _emPrepEntity.cStateRxList
				For Each srxContent As BusEntity.cSRxContents In staterx.cSRxContentsList
					'5542
					Dim seqFI As Integer = srxContent.FISeqNr
					For Each sFI As BusEntity.cStateFI In srxContent.cStateFIList
						'Generate the FI
						Dim reportFI As New BusEntity.cFI()
						reportFI.ID = Guid.NewGuid()
						reportFI.FI_Nr = _fiNr.ToString()
						_fiNr = _fiNr + 1
						reportFI.Cln_ID = cln_ID
						reportFI.SFI_ID = sFI.ID
						reportFI.Vend_ID = Nothing
						reportFI.Part_ID = Nothing
						reportFI.Stfp_ID = GetUserID
						reportFI.PRX_ID = Nothing
						reportFI.CreateDt = DateTimeOffset.Now
						' Every FI uses the same expiration date, fixed the first time FIExpireDT
						' was read.
						reportFI.ExpirationDt = New DateTimeOffset(FIExpireDT)
						reportFI.FirstUseDt = Nothing
						reportFI.LastUseDt = Nothing
						reportFI.RebateProcDt = Nothing
						reportFI.RedemptionAmt = Nothing
						reportFI.NotToExceedAmt = Nothing
						reportFI.AvgPriceAmt = Nothing
						reportFI.VoidReasonCd = String.Empty
						reportFI.VoidDt = Nothing
						reportFI.ReissuedFIIn = False
						reportFI.ComplianceBuyIn = False
						reportFI.BankExtractIn = False
						reportFI.BankExtractCtr = 0
						reportFI.BankExtractDt = Nothing
						reportFI.OriginalFINr = Nothing
						reportFI.MailedIn = False
						reportFI.BankRejectDt = Nothing
						reportFI.BankRejectAmt = Nothing
						reportFI.BankRejectCd = String.Empty
						reportFI.BankPayRequestDt = Nothing
						reportFI.RebateProcDt = Nothing
						reportFI.DBSource = Nothing
						reportFI.ReissuedToVendorIn = False
						reportFI.CheckMailedRsnCd = String.Empty
						reportFI.FISeqNr = Convert.ToByte(seqFI)
						reportFI.ProrationCd = String.Empty
						reportFI.ProrationOverrideCd = String.Empty
						reportFI.DirectShipIn = False
						'InsertedByStaffID
						reportFI.InsertStfpID = GetUserID
						reportFI.InsertDt = DateTime.UtcNow
						'Add the FI to the list
						_emPrepEntity.cFIList.Add(reportFI)

						'Generate MFI Grouping 
						Dim grouping As New BusEntity.cMFIGrouping()
						grouping.ID = Guid.NewGuid()
						grouping.InsertDt = DateTime.UtcNow
						grouping.InsertStfpID = GetUserID  'Required to be set in the program in the absence of login ID
						grouping.FI_ID = reportFI.ID
						grouping.GroupID = grpID
						grouping.MRx_ID = modelID
						' seqCount runs across all contents in this call; Convert.ToByte throws
						' once it passes 255.
						grouping.SequenceNR = Convert.ToByte(seqCount)
						reportFI.cMFIGroupingList.Add(grouping)
						'Generate the Checks for each FI
						Dim check As New PrintCheckController.Interface.BusinessEntities.cPrintedCheck()
						check.AgencyClinicID = FF_ID
						check.Number = reportFI.FI_Nr
						'Generate the LineItems per check
						For Each itemContent As BusEntity.cSFIContents In sFI.cSFIContentsList
							' One line item for each state FI content, holding its quantity and
							' the container description.
							Dim check_LineItem As New PrintCheckController.Interface.BusinessEntities.cPrintedCheckLineItem(itemContent.ItemQt, GetItemDescription(itemContent.PCon_ID))
							check.LineItems.Add(check_LineItem)
						Next
						' Sorting by description makes the printed order independent of the source
						' row order.
						check.LineItems.SortList("ItemDescription", ListSortDirection.Ascending)
						seqCount = seqCount + 1
						AllChecks.PrintedChecks.Add(check) 'Keeps track of all the FIs that were generated and must be printed
					Next
				Next
			Next
		End If

	End Sub

	Public Sub SaveAndUpdate()
		' Translates the working dataset to the service entity, saves it, and translates the
		' response back.
		Dim dbResponse As TALMEBEX.Services.SystemAdministration.BusinessObjects.EmergencyPrepDataSetEntity = _systemAdminCSService.SaveEmergencyPrep(_translator.Translate(Of TALMEBEX.Services.SystemAdministration.BusinessObjects.EmergencyPrepDataSetEntity)(_emPrepEntity))

		' ServiceMessages is replaced with an empty array before the response is translated back
		' into the client entity.
		dbResponse.ServiceMessages = (New List(Of String)()).ToArray()
		_emPrepEntity = _translator.Translate(Of BusEntity.cEmergencyPrepDataSetEntity)(dbResponse)
	End Sub

	''' <summary>
	''' Marks the first grouping of each FI and each FI itself as deleted, clears the live lists,
	''' then saves, so the service receives only deletions. Each FI needs at least one grouping;
	''' GenerateFIRecords adds exactly one.
	''' </summary>
	Public Sub RollBackDBChanges()
		If _emPrepEntity IsNot Nothing Then
			For idx As Integer = 0 To _emPrepEntity.cFIList.Count - 1
				Dim grouping As BusEntity.cMFIGrouping = _emPrepEntity.cFIList(idx).cMFIGroupingList(0)
				_emPrepEntity.cFIList(idx).cMFIGroupingDeletedList.Add(grouping)
			Next
			For idx As Integer = 0 To _emPrepEntity.cFIList.Count - 1
				_emPrepEntity.cFIDeletedList.Add(_emPrepEntity.cFIList(idx))
			Next
			'Update Database and Local data
			ClearGeneratedData()
			SaveAndUpdate()
		End If
	End Sub

	''' <summary>
	''' Requires _emPrepEntity to be set. It clears FIs, state Rx records and checks, but leaves the
	''' deleted lists alone.
	''' </summary>
	Public Sub ClearGeneratedData()
		_emPrepEntity.cFIList.Clear()
		_emPrepEntity.cStateRxList.Clear()
		AllChecks.PrintedChecks.Clear()
	End Sub

	Public Function PrintFIs() As Boolean

		Dim isPrinted As Boolean = False
		' A result code of 0 means success. Any other code is looked up as an error message,
		' formatted with the code and shown in a message box. The checks stay in AllChecks either
		' way.
		Dim resultCode As Integer = _printCheckService.PrintManualChecks(AllChecks)
		If resultCode = 0 Then
			isPrinted = True
		Else
			Dim _errorService As IErrorMessageService = Me.WorkItem.Services.Get(Of IErrorMessageService)(True)
			Dim _ErrorMessage As cErrorMessage
			_ErrorMessage = _errorService.GetErrorMessage(resultCode)
			_ErrorMessage.PublicErrorDc = String.Format(_ErrorMessage.PublicErrorDc, resultCode)
			MessageBox.Show(_ErrorMessage.PublicErrorDc, "Print Manual FIs", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End If
		Return isPrinted

	End Function


	''' <summary>
	''' Reads only the first table and adds one state Rx per call. Each column whose name starts
	''' with "F" becomes one content with one state FI, and the rest of the name is its sequence
	''' number. Each row with a value in that column becomes an item, with ItemID as the container
	''' and the cell as the quantity. For example, columns ItemID, F1 and F2 with the row (X, 2,
	''' null) give F1 one item of quantity 2 and F2 an empty state FI.
	''' </summary>
	Public Sub ParseModelFoodPackageDataSet(ByVal rxFoodPackage As DataSet, ByRef stateRxList As ClientList(Of BusEntity.cStateRx))
		Dim curSRx As BusEntity.cStateRx

		Dim seqFI As Byte
		Dim curSFI As BusEntity.cStateFI
		Dim curSRxContents As BusEntity.cSRxContents
		' AndAlso prevents reading Tables(0) when the dataset is Nothing. A dataset with no rows
		' produces nothing.
		If Not rxFoodPackage Is Nothing AndAlso rxFoodPackage.Tables(0).Rows.Count > 0 Then
			curSRx = New BusEntity.cStateRx
			curSRx.ID = Guid.NewGuid()
			curSRx.InsertDt = DateTime.UtcNow
			'Check if this one has a ID already use the login service
			curSRx.InsertStfpID = GetUserID

			stateRxList.Add(curSRx)

			For Each dtcol As DataColumn In rxFoodPackage.Tables(0).Columns
				'find the FIs
				If dtcol.ColumnName.StartsWith("F") Then
					' we have a seq FI, find out the seq #
					seqFI = Convert.ToByte(dtcol.ColumnName.Substring(1, dtcol.ColumnName.Length - 1))
					'create the srx contents
					curSRxContents = New BusEntity.cSRxContents
					curSRxContents.ID = Guid.NewGuid()
					curSRxContents.SRx_ID = curSRx.ID
					curSRxContents.FISeqNr = seqFI
					curSRxContents.InsertDt = DateTime.UtcNow
					curSRxContents.InsertStfpID = GetUserID

					curSRx.cSRxContentsList.Add(curSRxContents)

					curSFI = New BusEntity.cStateFI
					curSFI.ID = Guid.NewGuid()
					curSFI.ReportingFINr = 0
					curSFI.InsertDt = DateTime.UtcNow
					curSFI.InsertStfpID = GetUserID

					curSRxContents.cStateFIList.Add(curSFI)
					' Links the content to its single state FI.
					curSRxContents.SFI_ID = curSFI.ID
					'now, do the SFI contents
					For Each dtRw As DataRow In rxFoodPackage.Tables(0).Rows
						If Not DBNull.Value.Equals(dtRw(dtcol.ColumnName)) Then
							Dim curSFIContents As New BusEntity.cSFIContents
							curSFIContents.ID = Guid.NewGuid()
							curSFIContents.SFI_ID = curSFI.ID
							curSFIContents.PCon_ID = dtRw("ItemID")
							curSFIContents.ItemQt = Convert.ToInt16(dtRw(dtcol.ColumnName))
							curSFIContents.InsertDt = DateTime.UtcNow
							curSFIContents.InsertStfpID = GetUserID

							curSFI.cSFIContentsList.Add(curSFIContents)
						End If
					Next
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' Published globally under the "ShowMessages" topic.
	''' </summary>
	<EventPublication("ShowMessages", PublicationScope.Global)> _
	Public Event SendMessages As EventHandler(Of EventArgs(Of ClientList(Of cErrorMessage)))

	''' <summary>
	''' Both this subscription and the one below route to CloseMyView, so only a True flag closes
	''' the view.
	''' </summary>
	<EventSubscription("CloseYourView", Thread:=ThreadOption.UserInterface)> _
   Public Sub OnCloseMyView(ByVal sender As Object, ByVal e As EventArgs(Of Boolean))
		CloseMyView(e)
	End Sub

	'POST48 changes#3
	<EventSubscription("Close", Thread:=ThreadOption.UserInterface)> _
	Public Sub OnClose(ByVal sender As Object, ByVal e As EventArgs(Of Boolean))
		CloseMyView(e)
	End Sub

End Class
