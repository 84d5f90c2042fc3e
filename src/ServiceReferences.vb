' The System Administration service references and the server's business objects they carry.
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace SystemAdminCSProxyService
    ''' <summary>
    ''' The example of the contract below: count 4 with a result of 120 reserves 120 through 123 of
    ''' that ID type for the clinic.
    ''' </summary>
    Public Interface ISystemAdminClinicService
        ''' <summary>
        ''' Reserves count consecutive IDs of the type for the clinic and gives the first.
        ''' </summary>
        Function GetClinicRosterIds(ByVal idType As String, ByVal clinicId As Guid, ByVal count As Integer) As Integer
        ''' <summary>
        ''' Stores the state Rx and the FIs with their groupings, deletes those in the deleted
        ''' lists, and answers with what it saved.
        ''' </summary>
        Function SaveEmergencyPrep(ByVal data As EmergencyPrepDataSetEntity) As EmergencyPrepDataSetEntity
    End Interface
End Namespace

Namespace SystemAdminProxyService
    ''' <summary>
    ''' Returns the clinics for a clinic ID as a ClinicsDatasetEntity. That type matches
    ''' cClinicsDatasetEntity by name, but uses List where the client uses ClientList.
    ''' </summary>
    Public Interface ISystemAdminProxyService
        Function GetClinics(ByVal clinicId As Guid) As ClinicsDatasetEntity
    End Interface
End Namespace

Namespace Global.TALMEBEX.Services.SystemAdministration.BusinessObjects

    ''' <summary>
    ''' Matches cEmergencyPrepDataSetEntity by property name, using plain Lists where the client
    ''' uses ClientLists.
    ''' </summary>
    Public Class EmergencyPrepDataSetEntity
        ''' <summary>
        ''' Has no initializer, so it is Nothing on a new instance. Readers must test for Nothing
        ''' before looping over it.
        ''' </summary>
        Public Property ServiceMessages As String()
        ''' <summary>
        ''' Starts as an empty list, like the two lists below, so a new entity can be filled without
        ''' Nothing checks.
        ''' </summary>
        Public Property cStateRxList As New List(Of StateRx)()
        Public Property cFIList As New List(Of FI)()
        Public Property cFIDeletedList As New List(Of FI)()
    End Class

    ''' <summary>
    ''' Top of the same nested tree as cStateRx, with the same property names.
    ''' </summary>
    Public Class StateRx
        Public Property ID As Guid
        Public Property InsertDt As DateTime
        Public Property InsertStfpID As Guid
        Public Property cSRxContentsList As New List(Of SRxContents)()
    End Class

    Public Class SRxContents
        Public Property ID As Guid
        Public Property SRx_ID As Guid
        Public Property SFI_ID As Guid
        Public Property FISeqNr As Byte
        Public Property InsertDt As DateTime
        Public Property InsertStfpID As Guid
        Public Property cStateFIList As New List(Of StateFI)()
    End Class

    ''' <summary>
    ''' Matches cStateFI, including ReportingFINr as an Integer.
    ''' </summary>
    Public Class StateFI
        Public Property ID As Guid
        Public Property ReportingFINr As Integer
        Public Property InsertDt As DateTime
        Public Property InsertStfpID As Guid
        Public Property cSFIContentsList As New List(Of SFIContents)()
    End Class

    ''' <summary>
    ''' ItemQt is a Short here too, so both sides share the same range.
    ''' </summary>
    Public Class SFIContents
        Public Property ID As Guid
        Public Property SFI_ID As Guid
        Public Property PCon_ID As Guid
        Public Property ItemQt As Short
        Public Property InsertDt As DateTime
        Public Property InsertStfpID As Guid
    End Class

    ''' <summary>
    ''' Matches cFI property for property, so values can be copied by name in either direction.
    ''' </summary>
    Public Class FI
        Public Property ID As Guid
        Public Property FI_Nr As String
        Public Property Cln_ID As Guid
        Public Property SFI_ID As Guid
        Public Property Vend_ID As Guid?
        Public Property Part_ID As Guid?
        Public Property Stfp_ID As Guid
        Public Property PRX_ID As Guid?
        Public Property CreateDt As DateTimeOffset
        Public Property ExpirationDt As DateTimeOffset
        Public Property FirstUseDt As DateTimeOffset?
        Public Property LastUseDt As DateTimeOffset?
        Public Property RebateProcDt As DateTimeOffset?
        Public Property RedemptionAmt As Decimal?
        Public Property NotToExceedAmt As Decimal?
        Public Property AvgPriceAmt As Decimal?
        Public Property VoidReasonCd As String
        Public Property VoidDt As DateTimeOffset?
        Public Property ReissuedFIIn As Boolean
        Public Property ComplianceBuyIn As Boolean
        Public Property BankExtractIn As Boolean
        Public Property BankExtractCtr As Short
        Public Property BankExtractDt As DateTimeOffset?
        Public Property OriginalFINr As String
        Public Property MailedIn As Boolean
        Public Property BankRejectDt As DateTimeOffset?
        Public Property BankRejectAmt As Decimal?
        Public Property BankRejectCd As String
        Public Property BankPayRequestDt As DateTimeOffset?
        Public Property DBSource As String
        Public Property ReissuedToVendorIn As Boolean
        Public Property CheckMailedRsnCd As String
        Public Property FISeqNr As Byte
        Public Property ProrationCd As String
        Public Property ProrationOverrideCd As String
        Public Property DirectShipIn As Boolean
        Public Property InsertStfpID As Guid
        Public Property InsertDt As DateTime
        ''' <summary>
        ''' The groupings to keep and the groupings to delete sit on each FI, not on the entity.
        ''' </summary>
        Public Property cMFIGroupingList As New List(Of MFIGrouping)()
        Public Property cMFIGroupingDeletedList As New List(Of MFIGrouping)()
    End Class

    ''' <summary>
    ''' Matches cMFIGrouping, including the Byte SequenceNR.
    ''' </summary>
    Public Class MFIGrouping
        Public Property ID As Guid
        Public Property FI_ID As Guid
        Public Property GroupID As Guid
        Public Property MRx_ID As Guid
        Public Property SequenceNR As Byte
        Public Property InsertDt As DateTime
        Public Property InsertStfpID As Guid
    End Class

    Public Class ClinicsDatasetEntity
        Public Property cClinicList As New List(Of Clinic)()
    End Class

    ''' <summary>
    ''' Matches cClinic field for field; every address and phone part is a separate String.
    ''' </summary>
    Public Class Clinic
        Public Property ID As Guid
        Public Property Name As String
        Public Property PhysicalStreetAddrLine1 As String
        Public Property PhysicalStreetAddrLine2 As String
        Public Property PhysicalSuite As String
        Public Property PhysicalCity As String
        Public Property PhysicalState As String
        Public Property PhysicalZipCode As String
        Public Property PhysicalZipPlus4 As String
        Public Property PhoneAreaCode As String
        Public Property PhoneNr As String
    End Class

End Namespace
