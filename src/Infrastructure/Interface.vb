Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.EnterpriseLibrary.Validation

Namespace Global.TALMEBEX.Infrastructure.Interface

    ''' <summary>
    ''' Base of the presenters: the view it drives and the WorkItem that holds its services.
    ''' </summary>
    Public MustInherit Class Presenter(Of TView)
        Implements IDisposable

        Public Property View As TView
        Public Property WorkItem As WorkItem

        Public Overridable Sub OnViewReady()
        End Sub

        ''' <summary>
        ''' Runs while the view is still there; a presenter overrides it to let the view clean up.
        ''' </summary>
        Protected Overridable Sub PrepareToClose()
        End Sub

        Public Sub CloseView()
            PrepareToClose()
        End Sub

        ''' <summary>
        ''' This shell shows no system message and keeps no save task, so there is nothing to show
        ''' or to remove.
        ''' </summary>
        Protected Sub ShowSystemMessage()
        End Sub

        Protected Sub RemoveSystemMessage()
        End Sub

        Protected Sub removeSaveTask()
        End Sub

        ''' <summary>
        ''' Lets go of the view and the services; the presenter is not used after this.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            View = Nothing
            WorkItem = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' The list that binding sources and combo boxes bind to. BindingList raises ListChanged when
    ''' an item that raises PropertyChanged changes.
    ''' </summary>
    Public Class ClientList(Of T)
        Inherits BindingList(Of T)

        Public Sub SortList(ByVal propertyName As String, ByVal direction As ListSortDirection)
            Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(T))(propertyName)
            Dim sorted As List(Of T)
            If direction = ListSortDirection.Ascending Then
                sorted = Me.OrderBy(Function(item) prop.GetValue(item)).ToList()
            Else
                sorted = Me.OrderByDescending(Function(item) prop.GetValue(item)).ToList()
            End If
            RaiseListChangedEvents = False
            ClearItems()
            For Each item As T In sorted
                Add(item)
            Next
            RaiseListChangedEvents = True
            ResetBindings()
        End Sub

        ''' <summary>
        ''' The first item whose properties equal every value of the table, keyed by property name;
        ''' Nothing when none does.
        ''' </summary>
        Public Function FindFirstInTheList(ByVal criteria As Hashtable) As T
            For Each item As T In Me
                If criteria.Keys.Cast(Of String)().All(Function(name) Object.Equals(CallByName(item, name, CallType.Get), criteria(name))) Then
                    Return item
                End If
            Next
            Return Nothing
        End Function
    End Class

    Public Class EventArgs(Of T)
        Inherits System.EventArgs

        Public Sub New(ByVal data As T)
            Me.Data = data
        End Sub

        Public ReadOnly Property Data As T
    End Class

    Public Interface IUnitAccess
        ReadOnly Property CanExecute As Boolean
    End Interface

    ''' <summary>
    ''' A broken rule: Message is the numeric error code, Parameters fill in its text.
    ''' </summary>
    Public Class WICValidationResult
        Inherits ValidationResult

        Public Sub New(ByVal errorCode As String, ByVal ParamArray parameters As Object())
            MyBase.New(errorCode)
            Me.Parameters = parameters
        End Sub

        Public ReadOnly Property Parameters As Object()
    End Class

End Namespace

Namespace Global.TALMEBEX.Infrastructure.Interface.Services
    Public Interface IEntityTranslatorService
        Function Translate(Of T)(ByVal source As Object) As T
    End Interface
End Namespace
