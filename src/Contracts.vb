' The contracts of the other modules that the screen calls: their services and entities, with the
' members the screen uses.
Imports TALMEBEX.Infrastructure.Interface

Namespace Global.TALMEBEX.SecurityController.Interface
    ''' <summary>
    ''' With no explicit values, the members are numbered in declaration order from 0 (None 0
    ''' through AllSts 3). Reordering them changes both those numbers and any comparison of levels.
    ''' </summary>
    Public Enum Level
        None
        MyClnc
        OtherSts
        AllSts
    End Enum
End Namespace

Namespace Global.TALMEBEX.SecurityController.Interface.Services
    Public Interface ISecurityService
        ''' <summary>
        ''' Takes a unit name; on the screens that is BaseClass_Form.ViewName, which is the caption.
        ''' </summary>
        Function GetExecutePermissionLevel(ByVal unitName As String) As Level
        ''' <summary>
        ''' Access for one unit at one agency and clinic. Callers read CanExecute on the IUnitAccess
        ''' it returns.
        ''' </summary>
        Function GetUnitPermission(ByVal unitName As String, ByVal localAgencyId As Guid, ByVal clinicId As Guid) As IUnitAccess
    End Interface
End Namespace

Namespace Global.TALMEBEX.CodeController.Interface
    ''' <summary>
    ''' PartProdTypes is the only member, so it has the value 0.
    ''' </summary>
    Public Enum List
        PartProdTypes
    End Enum
End Namespace

Namespace Global.TALMEBEX.CodeController.Interface.BusinessEntities
    Public Class cCodeListEntity
        Public Property cCodeList As New ClientList(Of cCode)()
    End Class

    Public Class cCode
        Public Property AssignedCd As String
        Public Property LongDc As String
    End Class
End Namespace

Namespace Global.TALMEBEX.CodeController.Interface.Services
    Public Interface ICodeService
        ''' <summary>
        ''' Returns the codes wrapped in a cCodeListEntity. Each cCode pairs AssignedCd with LongDc.
        ''' activeOnly is passed through as given.
        ''' </summary>
        Function GetCodeList(ByVal codeList As List, ByVal activeOnly As Boolean) As BusinessEntities.cCodeListEntity
    End Interface
End Namespace

Namespace Global.TALMEBEX.FoodRuleController.Interface.BusinessEntities
    Public Class cProdContainerReadOnly
        Public Property ID As Guid
        Public Property FIDc As String
    End Class

    Public Class cMRxReadOnly
        Public Property ID As Guid
        Public Property Name As String
    End Class

    ''' <summary>
    ''' FullRxDataset: one row per container (column ItemID) and a column F&lt;n&gt; per FI
    ''' sequence with the quantity, DBNull where that FI has none of the container.
    ''' </summary>
    Public Class cModelForProfile
        ''' <summary>
        ''' Because a cell may be DBNull, readers must test for DBNull.Value before converting. CInt
        ''' or CShort on DBNull throws InvalidCastException.
        ''' </summary>
        Public Property FullRxDataset As DataSet
    End Class
End Namespace

Namespace Global.TALMEBEX.FoodRuleController.Interface.Services
    Public Interface IFoodRuleService
        ''' <summary>
        ''' The refresh flag appears on both list calls; GetModelRx, which takes only the model's
        ''' ID, has none.
        ''' </summary>
        Function GetContainers(ByVal activeOnly As Boolean, ByVal refresh As Boolean) As ClientList(Of BusinessEntities.cProdContainerReadOnly)
        ''' <summary>
        ''' Models are asked for by participant type code, which is how a participant profile
        ''' chooses its model food packages.
        ''' </summary>
        Function GetModelRxsForParticipantType(ByVal participantTypeCd As String, ByVal activeOnly As Boolean, ByVal refresh As Boolean) As ClientList(Of BusinessEntities.cMRxReadOnly)
        Function GetModelRx(ByVal modelRxId As Guid) As BusinessEntities.cModelForProfile
    End Interface
End Namespace

Namespace Global.TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
    Public Class cClinicList
        Public Property ID As Guid
        Public Property LA_ID As Guid
        Public Property AgencyFFID_ClinicFFID As String
        Public Property AgencyFFID_ClinicFFID_ClinicName As String
    End Class
End Namespace

Namespace Global.TALMEBEX.LAClinicCountiesController.Interface.Services
    Public Interface ILocalAgencyService
        ''' <summary>
        ''' Returns one cClinicList row, despite its plural name, for the agency and clinic pair.
        ''' </summary>
        Function GetClinic(ByVal localAgencyId As Guid, ByVal clinicId As Guid) As BusinessEntities.cClinicList
        ''' <summary>
        ''' Returns the rows as a ClientList that can be bound directly; refresh is passed as given.
        ''' </summary>
        Function GetMyClinics(ByVal refresh As Boolean) As ClientList(Of BusinessEntities.cClinicList)
    End Interface
End Namespace

Namespace Global.TALMEBEX.PrintCheckController.Interface.BusinessEntities
    Public Class cPrintedChecksEntity
        ''' <summary>
        ''' A batch of checks, each with its own line items.
        ''' </summary>
        Public Property PrintedChecks As New ClientList(Of cPrintedCheck)()
    End Class

    Public Class cPrintedCheck
        Public Property AgencyClinicID As String
        Public Property Number As String
        Public Property LineItems As New ClientList(Of cPrintedCheckLineItem)()
    End Class

    Public Class cPrintedCheckLineItem
        ''' <summary>
        ''' The only way to set the two values, since both properties are read-only, so a line item
        ''' never changes after it is built.
        ''' </summary>
        Public Sub New(ByVal quantity As Integer, ByVal description As String)
            Me.Quantity = quantity
            ItemDescription = description
        End Sub

        Public ReadOnly Property Quantity As Integer
        Public ReadOnly Property ItemDescription As String
    End Class
End Namespace

Namespace Global.TALMEBEX.PrintCheckController.Interface.Services
    ''' <summary>
    ''' PrintManualChecks returns an Integer code that can go straight to
    ''' IErrorMessageService.GetErrorMessage.
    ''' </summary>
    Public Interface IPrintCheckService
        ''' <summary>
        ''' 0 when every check is printed, else the code of the error message.
        ''' </summary>
        Function PrintManualChecks(ByVal checks As BusinessEntities.cPrintedChecksEntity) As Integer
    End Interface
End Namespace

Namespace Global.TALMEBEX.SystemParameterController.Interface.BusinessEntities
    Public Class cSystemParameter
        ''' <summary>
        ''' Nullable: read HasValue before Value, because Value throws InvalidOperationException
        ''' when there is no integer.
        ''' </summary>
        Public Property IntegerValue As Integer?
    End Class
End Namespace

Namespace Global.TALMEBEX.SystemParameterController.Interface.Services
    Public Interface ISystemParameterService
        ''' <summary>
        ''' Looks up a parameter by name and returns a cSystemParameter.
        ''' </summary>
        Function GetSystemParameter(ByVal name As String) As BusinessEntities.cSystemParameter
    End Interface
End Namespace

Namespace Global.TALMEBEX.ForwardFacingIDController.Interface.Services
    ''' <summary>
    ''' Following GetFINumber's contract, count 3 with a result of 500 reserves 500, 501 and 502.
    ''' Since 0 means failure, a result must be tested before it is used as a number.
    ''' </summary>
    Public Interface IForwardFacingIDService
        ''' <summary>
        ''' Reserves count consecutive FI numbers and gives the first; 0 when too few are left.
        ''' </summary>
        Function GetFINumber(ByVal count As Integer) As Integer
    End Interface
End Namespace

Namespace Global.TALMEBEX.ErrorMessageController.Interface.BusinessEntities
    Public Class cErrorMessage
        Public Property PublicErrorDc As String
    End Class
End Namespace

Namespace Global.TALMEBEX.ErrorMessageController.Interface.Services
    Public Interface IErrorMessageService
        ''' <summary>
        ''' Takes an Integer code, while cEmPrep.RequiredFieldError is a String, so that code must
        ''' be converted before lookup.
        ''' </summary>
        Function GetErrorMessage(ByVal errorCode As Integer) As BusinessEntities.cErrorMessage
    End Interface
End Namespace

Namespace Global.TALMEBEX.UIOutputImageController.Interface.BusinessEntities
    Public Class cUIOutputImage
        Public Property ImageTypeCd As String
        ''' <summary>
        ''' Raw bytes, told apart only by ImageTypeCd.
        ''' </summary>
        Public Property OutputImage As Byte()
    End Class
End Namespace

Namespace Global.TALMEBEX.UIOutputImageController.Interface.Services
    Public Interface IUIOutputImageService
        ''' <summary>
        ''' Returns every image with no filter, so callers pick one by ImageTypeCd.
        ''' </summary>
        Function GetUIOutputImages() As ClientList(Of BusinessEntities.cUIOutputImage)
    End Interface
End Namespace
