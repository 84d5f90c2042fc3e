' Stand-ins for the services that the application's shell hands in and for the servers behind
' them, which are not to be had. They do the work from the shell's data file (ShellData.xml).
Imports TALMEBEX.CodeController.Interface
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.EmPrep.SystemAdminCSProxyService
Imports TALMEBEX.EmPrep.SystemAdminProxyService
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities
Imports TALMEBEX.FoodRuleController.Interface.Services
Imports TALMEBEX.ForwardFacingIDController.Interface.Services
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.PrintCheckController.Interface.BusinessEntities
Imports TALMEBEX.PrintCheckController.Interface.Services
Imports TALMEBEX.SecurityController.Interface
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemParameterController.Interface.BusinessEntities
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports TALMEBEX.UIOutputImageController.Interface.BusinessEntities
Imports TALMEBEX.UIOutputImageController.Interface.Services

''' <summary>
''' Stand-in for the other modules' lookups: rights, clinics, code lists, food rules, system
''' parameters, images and error messages.
''' </summary>
Public Class LookupServices
    Implements ISecurityService, ILocalAgencyService, ICodeService, IFoodRuleService, ISystemParameterService, IUIOutputImageService, IErrorMessageService

    Private ReadOnly _data As XElement

    Public Sub New(ByVal data As XElement)
        _data = data
    End Sub

    Private Function Unit(ByVal unitName As String) As XElement
        Return _data.<unit>.FirstOrDefault(Function(u) u.@name = unitName)
    End Function

    Public Function GetExecutePermissionLevel(ByVal unitName As String) As Level Implements ISecurityService.GetExecutePermissionLevel
        Dim rights As XElement = Unit(unitName)
        If rights Is Nothing Then Return Level.None
        Return CType([Enum].Parse(GetType(Level), rights.@level), Level)
    End Function

    Public Function GetUnitPermission(ByVal unitName As String, ByVal localAgencyId As Guid, ByVal clinicId As Guid) As IUnitAccess Implements ISecurityService.GetUnitPermission
        Dim rights As XElement = Unit(unitName)
        Return New UnitAccess(rights IsNot Nothing AndAlso rights.<execute>.Any(Function(x) New Guid(x.@la) = localAgencyId AndAlso New Guid(x.@clinic) = clinicId))
    End Function

    Public Function GetMyClinics(ByVal refresh As Boolean) As ClientList(Of cClinicList) Implements ILocalAgencyService.GetMyClinics
        Return ToClientList(_data.<agency>.<clinic>.Select(Function(c)
                                                               Dim ffid As String = c.Parent.@ffid & "-" & c.@ffid
                                                               Return New cClinicList With {.ID = New Guid(c.@id), .LA_ID = New Guid(c.Parent.@id), .AgencyFFID_ClinicFFID = ffid, .AgencyFFID_ClinicFFID_ClinicName = ffid & " " & c.@name}
                                                           End Function))
    End Function

    Public Function GetClinic(ByVal localAgencyId As Guid, ByVal clinicId As Guid) As cClinicList Implements ILocalAgencyService.GetClinic
        Return GetMyClinics(False).FirstOrDefault(Function(c) c.LA_ID = localAgencyId AndAlso c.ID = clinicId)
    End Function

    Public Function GetCodeList(ByVal codeList As List, ByVal activeOnly As Boolean) As cCodeListEntity Implements ICodeService.GetCodeList
        Return New cCodeListEntity With {.cCodeList = ToClientList(_data.<codeList>.Where(Function(l) l.@name = codeList.ToString()).<code>.Select(Function(c) New cCode With {.AssignedCd = c.@cd, .LongDc = c.@dc}))}
    End Function

    Public Function GetContainers(ByVal activeOnly As Boolean, ByVal refresh As Boolean) As ClientList(Of cProdContainerReadOnly) Implements IFoodRuleService.GetContainers
        Return ToClientList(_data.<container>.Select(Function(c) New cProdContainerReadOnly With {.ID = New Guid(c.@id), .FIDc = c.@desc}))
    End Function

    ''' <summary>
    ''' Codes are compared trimmed, as the data may pad them to four characters ("FAM ").
    ''' </summary>
    Public Function GetModelRxsForParticipantType(ByVal participantTypeCd As String, ByVal activeOnly As Boolean, ByVal refresh As Boolean) As ClientList(Of cMRxReadOnly) Implements IFoodRuleService.GetModelRxsForParticipantType
        Return ToClientList(_data.<model>.Where(Function(m) m.@type.Trim() = participantTypeCd.Trim()).Select(Function(m) New cMRxReadOnly With {.ID = New Guid(m.@id), .Name = m.@name}))
    End Function

    ''' <summary>
    ''' One row per container of the model (ItemID) and a column F&lt;seq&gt; per FI with the
    ''' quantity, DBNull where that FI has none of the container.
    ''' </summary>
    Public Function GetModelRx(ByVal modelRxId As Guid) As cModelForProfile Implements IFoodRuleService.GetModelRx
        Dim model As XElement = _data.<model>.First(Function(m) New Guid(m.@id) = modelRxId)
        Dim table As New DataTable()
        table.Columns.Add("ItemID", GetType(Guid))
        For Each fi As XElement In model.<fi>
            table.Columns.Add("F" & fi.@seq, GetType(Short))
        Next
        For Each container As String In model.<fi>.<item>.Select(Function(i) i.@container).Distinct()
            Dim row As DataRow = table.NewRow()
            row("ItemID") = New Guid(container)
            For Each item As XElement In model.<fi>.<item>.Where(Function(i) i.@container = container)
                row("F" & item.Parent.@seq) = Short.Parse(item.@qty)
            Next
            table.Rows.Add(row)
        Next
        Dim rx As New DataSet()
        rx.Tables.Add(table)
        Return New cModelForProfile With {.FullRxDataset = rx}
    End Function

    Public Function GetSystemParameter(ByVal name As String) As cSystemParameter Implements ISystemParameterService.GetSystemParameter
        Dim param As XElement = _data.<parameter>.FirstOrDefault(Function(p) p.@name = name)
        Return New cSystemParameter With {.IntegerValue = If(param Is Nothing, CType(Nothing, Integer?), CInt(param.@value))}
    End Function

    Public Function GetUIOutputImages() As ClientList(Of cUIOutputImage) Implements IUIOutputImageService.GetUIOutputImages
        Return ToClientList(_data.<image>.Select(Function(i) New cUIOutputImage With {.ImageTypeCd = i.@type, .OutputImage = Convert.FromBase64String(i.Value)}))
    End Function

    ''' <summary>
    ''' A new message each call, as the caller fills in its text in place.
    ''' </summary>
    Public Function GetErrorMessage(ByVal errorCode As Integer) As cErrorMessage Implements IErrorMessageService.GetErrorMessage
        Return New cErrorMessage With {.PublicErrorDc = _data.<error>.First(Function(e) CInt(e.@code) = errorCode).Value}
    End Function

    Private Shared Function ToClientList(Of T)(ByVal items As IEnumerable(Of T)) As ClientList(Of T)
        Dim list As New ClientList(Of T)()
        For Each item As T In items
            list.Add(item)
        Next
        Return list
    End Function
End Class

Public Class UnitAccess
    Implements IUnitAccess

    Public Sub New(ByVal canExecute As Boolean)
        Me.CanExecute = canExecute
    End Sub

    Public ReadOnly Property CanExecute As Boolean Implements IUnitAccess.CanExecute
End Class

''' <summary>
''' Stand-in for the System Administration server and the FI number server: number counters from
''' the data file, and the FIs and state Rx it was given to save.
''' </summary>
Public Class SystemAdminServer
    Implements ISystemAdminClinicService, ISystemAdminProxyService, IForwardFacingIDService

    Private ReadOnly _data As XElement
    Public ReadOnly SavedFIs As New Dictionary(Of Guid, FI)()
    Public ReadOnly SavedStateRx As New Dictionary(Of Guid, StateRx)()

    Public Sub New(ByVal data As XElement)
        _data = data
    End Sub

    Public Function GetClinicRosterIds(ByVal idType As String, ByVal clinicId As Guid, ByVal count As Integer) As Integer Implements ISystemAdminClinicService.GetClinicRosterIds
        Return Reserve(_data.<rosterIds>.First(Function(r) r.@type = idType), count)
    End Function

    ''' <summary>
    ''' 0 when the numbers left cannot hold the count.
    ''' </summary>
    Public Function GetFINumber(ByVal count As Integer) As Integer Implements IForwardFacingIDService.GetFINumber
        Dim numbers As XElement = _data.<fiNumbers>.First()
        If CInt(numbers.@next) + count - 1 > CInt(numbers.@last) Then Return 0
        Return Reserve(numbers, count)
    End Function

    Private Shared Function Reserve(ByVal counter As XElement, ByVal count As Integer) As Integer
        Dim first As Integer = CInt(counter.@next)
        counter.@next = (first + count).ToString()
        Return first
    End Function

    Public Function SaveEmergencyPrep(ByVal data As EmergencyPrepDataSetEntity) As EmergencyPrepDataSetEntity Implements ISystemAdminClinicService.SaveEmergencyPrep
        For Each fi As FI In data.cFIDeletedList
            SavedFIs.Remove(fi.ID)
        Next
        For Each fi As FI In data.cFIList
            SavedFIs(fi.ID) = fi
        Next
        For Each rx As StateRx In data.cStateRxList
            SavedStateRx(rx.ID) = rx
        Next
        Return New EmergencyPrepDataSetEntity With {.cStateRxList = data.cStateRxList, .cFIList = data.cFIList, .ServiceMessages = New String() {}}
    End Function

    Public Function GetClinics(ByVal clinicId As Guid) As ClinicsDatasetEntity Implements ISystemAdminProxyService.GetClinics
        Dim result As New ClinicsDatasetEntity()
        For Each c As XElement In _data.<agency>.<clinic>.Where(Function(x) New Guid(x.@id) = clinicId)
            result.cClinicList.Add(New Clinic With {.ID = clinicId, .Name = c.@name,
                .PhysicalStreetAddrLine1 = c.@street1, .PhysicalStreetAddrLine2 = c.@street2, .PhysicalSuite = c.@suite,
                .PhysicalCity = c.@city, .PhysicalState = c.@state, .PhysicalZipCode = c.@zip, .PhysicalZipPlus4 = c.@plus4,
                .PhoneAreaCode = c.@area, .PhoneNr = c.@phone})
        Next
        Return result
    End Function
End Class

''' <summary>
''' Stand-in for the check printer: writes each check to a text file in the folder that the
''' EMPREP_CHECK_FOLDER setting names (checks/ beside the program when it is not set), and answers
''' with the data's error code when it cannot write there.
''' </summary>
Public Class CheckPrinter
    Implements IPrintCheckService

    Private ReadOnly _folder As String = If(Environment.GetEnvironmentVariable("EMPREP_CHECK_FOLDER"), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "checks"))
    Private ReadOnly _errorCode As Integer

    Public Sub New(ByVal data As XElement)
        _errorCode = CInt(data.<checkPrinter>.@error)
    End Sub

    Public Function PrintManualChecks(ByVal checks As cPrintedChecksEntity) As Integer Implements IPrintCheckService.PrintManualChecks
        Try
            Directory.CreateDirectory(_folder)
            For Each check As cPrintedCheck In checks.PrintedChecks
                Dim lines As New List(Of String) From {"Check " & check.Number, "Agency/Clinic " & check.AgencyClinicID}
                lines.AddRange(check.LineItems.Select(Function(i) i.Quantity & " " & i.ItemDescription))
                File.WriteAllLines(Path.Combine(_folder, "check-" & check.Number & ".txt"), lines)
            Next
            Return 0
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return _errorCode
        End Try
    End Function
End Class

''' <summary>
''' Stand-in for the translator service: copies public properties by name, lists item by item.
''' </summary>
Public Class EntityTranslator
    Implements IEntityTranslatorService

    Public Function Translate(Of T)(ByVal source As Object) As T Implements IEntityTranslatorService.Translate
        Return CType(Copy(source, GetType(T)), T)
    End Function

    Private Shared Function Copy(ByVal source As Object, ByVal type As Type) As Object
        If type.IsValueType OrElse type Is GetType(String) Then Return source
        Dim target As Object = Activator.CreateInstance(type)
        If TypeOf target Is IList Then
            For Each item As Object In DirectCast(source, IEnumerable)
                DirectCast(target, IList).Add(Copy(item, type.GetGenericArguments()(0)))
            Next
        Else
            For Each prop As Reflection.PropertyInfo In type.GetProperties().Where(Function(p) p.CanWrite)
                Dim value As Object = source.GetType().GetProperty(prop.Name)?.GetValue(source)
                If value IsNot Nothing Then prop.SetValue(target, Copy(value, prop.PropertyType))
            Next
        End If
        Return target
    End Function
End Class
