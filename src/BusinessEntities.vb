Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators
Imports TALMEBEX.Infrastructure.Interface

Namespace Global.TALMEBEX.EmPrep.Interface.BusinessEntities

    ''' <summary>
    ''' Holds the screen's rows. As a list source it hands them to a binding source, which under
    ''' Mono keeps no DataMember for a data source given as a Type.
    ''' </summary>
    Public Class cEmPrepList
        Implements IListSource

        ''' <summary>
        ''' The one list that GetList hands out. Being read-only, the same instance stays bound for
        ''' the whole screen. Being a ClientList, a PropertyChanged from a row reaches the binding
        ''' source as ListChanged.
        ''' </summary>
        Public ReadOnly Property cEmPrepList As New ClientList(Of cEmPrep)()

        ''' <summary>
        ''' False tells the binding source that the list holds the rows themselves, not lists of
        ''' lists, so it binds straight to cEmPrep items and needs no DataMember.
        ''' </summary>
        Public ReadOnly Property ContainsListCollection As Boolean Implements IListSource.ContainsListCollection
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Returns the same instance on every call, so rows added to cEmPrepList later show in
        ''' whatever is already bound to it.
        ''' </summary>
        Public Function GetList() As IList Implements IListSource.GetList
            Return cEmPrepList
        End Function
    End Class

    ''' <summary>
    ''' The entries of the screen: an ID type with the number of IDs, and a participant profile with
    ''' the model food package and the number of FI sets.
    ''' </summary>
    Public Class cEmPrep
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Error code of a required field that has no value; its text names the field.
        ''' </summary>
        Public Const RequiredFieldError As String = "1001"

        Private _idType As String
        ''' <summary>
        ''' Nullable, so an empty box leaves Nothing rather than 0. WicBinding gives the property
        ''' Nothing for an empty box. HasValue in the checks and the button flags is what tells "not
        ''' entered" from an entered number.
        ''' </summary>
        Private _idCount As Short?
        Private _partProCd As String
        ''' <summary>
        ''' Nullable like the counts, so a model food package combo box with no choice gives Nothing
        ''' here.
        ''' </summary>
        Private _modelRxId As Guid?
        Private _fiCount As Short?

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property IDType As String
            Get
                Return _idType
            End Get
            Set(ByVal value As String)
                ' Every setter goes through SetField, so PropertyChanged fires only when the
                ' stored value really changes.
                SetField(_idType, value, "IDType")
            End Set
        End Property

        Public Property IDCount As Short?
            Get
                Return _idCount
            End Get
            Set(ByVal value As Short?)
                SetField(_idCount, value, "IDCount")
            End Set
        End Property

        Public Property PartProCd As String
            Get
                Return _partProCd
            End Get
            Set(ByVal value As String)
                SetField(_partProCd, value, "PartProCd")
            End Set
        End Property

        Public Property ModelRxId As Guid?
            Get
                Return _modelRxId
            End Get
            Set(ByVal value As Guid?)
                SetField(_modelRxId, value, "ModelRxId")
            End Set
        End Property

        Public Property FICount As Short?
            Get
                Return _fiCount
            End Get
            Set(ByVal value As Short?)
                SetField(_fiCount, value, "FICount")
            End Set
        End Property

        ''' <summary>
        ''' Worked through: IDType "A" with IDCount 5 gives True. IDCount Nothing gives False. An
        ''' IDType of Nothing or empty gives False whatever the count. It is computed on each read
        ''' and raises no event of its own.
        ''' </summary>
        Public ReadOnly Property PrintIDButtonEnable As Boolean
            Get
                Return Not String.IsNullOrEmpty(IDType) AndAlso IDCount.HasValue
            End Get
        End Property

        Public ReadOnly Property PrintFIButtonEnable As Boolean
            Get
                ' All three must be filled. For example, PartProCd and ModelRxId set with FICount
                ' Nothing gives False.
                Return Not String.IsNullOrEmpty(PartProCd) AndAlso ModelRxId.HasValue AndAlso FICount.HasValue
            End Get
        End Property

        ''' <summary>
        ''' With an ID type the number of IDs is required; with a participant profile the model
        ''' food package and the number of FI sets are.
        ''' </summary>
        <SelfValidation()> _
        Public Sub CheckRequiredFields(ByVal results As ValidationResults)
            ' A count with no ID type is not checked. Both fields empty passes, so a row can leave
            ' the ID part out entirely.
            If Not String.IsNullOrEmpty(IDType) AndAlso Not IDCount.HasValue Then
                results.Add(New WICValidationResult(RequiredFieldError, "Number of IDs to Print"))
            End If
            If Not String.IsNullOrEmpty(PartProCd) Then
                ' The two checks are independent. A profile with neither value adds two results,
                ' one per missing field.
                If Not ModelRxId.HasValue Then results.Add(New WICValidationResult(RequiredFieldError, "Model Food Package"))
                If Not FICount.HasValue Then results.Add(New WICValidationResult(RequiredFieldError, "Number of FI Sets"))
            End If
        End Sub

        ''' <summary>
        ''' One generic helper writes any backing field through ByRef, so each setter keeps a single
        ''' line.
        ''' </summary>
        Private Sub SetField(Of T)(ByRef field As T, ByVal value As T, ByVal propertyName As String)
            ' Object.Equals compares values, not references. Nothing to Nothing, 3 to 3, or two
            ' equal strings raise no event.
            If Not Object.Equals(field, value) Then
                field = value
                ' Raised after the field is written, so handlers that read the property see the
                ' new value.
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' What a print of manual FIs saves: the state Rx of the model, the FIs and the FIs to delete.
    ''' </summary>
    Public Class cEmergencyPrepDataSetEntity
        ''' <summary>
        ''' Same property names as EmergencyPrepDataSetEntity, but held in ClientLists; that server
        ''' type also carries ServiceMessages. The FIs to delete travel apart from cFIList.
        ''' </summary>
        Public Property cStateRxList As New ClientList(Of cStateRx)()
        Public Property cFIList As New ClientList(Of cFI)()
        Public Property cFIDeletedList As New ClientList(Of cFI)()
    End Class

    ''' <summary>
    ''' Top of a nested tree: cStateRx holds cSRxContents, each of those holds cStateFI, and each of
    ''' those holds cSFIContents. It mirrors StateRx and its children by property name.
    ''' </summary>
    Public Class cStateRx
        Public Property ID As Guid
        Public Property InsertDt As DateTime
        Public Property InsertStfpID As Guid
        Public Property cSRxContentsList As New ClientList(Of cSRxContents)()
    End Class

    Public Class cSRxContents
        Public Property ID As Guid
        Public Property SRx_ID As Guid
        Public Property SFI_ID As Guid
        ''' <summary>
        ''' A Byte, so the sequence number only runs 0 to 255.
        ''' </summary>
        Public Property FISeqNr As Byte
        Public Property InsertDt As DateTime
        Public Property InsertStfpID As Guid
        Public Property cStateFIList As New ClientList(Of cStateFI)()
    End Class

    Public Class cStateFI
        Public Property ID As Guid
        Public Property ReportingFINr As Integer
        Public Property InsertDt As DateTime
        Public Property InsertStfpID As Guid
        Public Property cSFIContentsList As New ClientList(Of cSFIContents)()
    End Class

    Public Class cSFIContents
        Public Property ID As Guid
        Public Property SFI_ID As Guid
        Public Property PCon_ID As Guid
        ''' <summary>
        ''' A Short quantity, unlike the Integer quantity of cPrintedCheckLineItem, so converting
        ''' between them must stay within Short's range.
        ''' </summary>
        Public Property ItemQt As Short
        Public Property InsertDt As DateTime
        Public Property InsertStfpID As Guid
    End Class

    ''' <summary>
    ''' Mirrors the server FI field for field. The nullable dates and amounts can stay Nothing; the
    ''' non-nullable ones always carry a value.
    ''' </summary>
    Public Class cFI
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
        ''' Each FI carries its own groupings and its own groupings to delete.
        ''' </summary>
        Public Property cMFIGroupingList As New ClientList(Of cMFIGrouping)()
        Public Property cMFIGroupingDeletedList As New ClientList(Of cMFIGrouping)()
    End Class

    ''' <summary>
    ''' Ties an FI to the set it was printed in and to the model it was made from.
    ''' </summary>
    Public Class cMFIGrouping
        ''' <summary>
        ''' SequenceNR is a Byte, so it is limited to 0 to 255 like FISeqNr.
        ''' </summary>
        Public Property ID As Guid
        Public Property FI_ID As Guid
        Public Property GroupID As Guid
        Public Property MRx_ID As Guid
        Public Property SequenceNR As Byte
        Public Property InsertDt As DateTime
        Public Property InsertStfpID As Guid
    End Class

    ''' <summary>
    ''' Client mirror of ClinicsDatasetEntity, with a ClientList in place of a List.
    ''' </summary>
    Public Class cClinicsDatasetEntity
        Public Property cClinicList As New ClientList(Of cClinic)()
    End Class

    Public Class cClinic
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
