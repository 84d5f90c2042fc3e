' Stand-in for Microsoft.Practices.CompositeUI and Microsoft.Practices.ObjectBuilder, which no
' registry serves here. Only the members the screen calls: a WorkItem with its service list, and
' the attributes as markers. The shell does by hand what the builder and the event broker would do.
Namespace Microsoft.Practices.CompositeUI

    Public Class WorkItem
        Public ReadOnly Property Services As New ServiceCollection()
    End Class

    Public Class ServiceCollection
        Private ReadOnly _services As New Dictionary(Of Type, Object)()

        Public Sub Add(Of TService)(ByVal service As TService)
            _services(GetType(TService)) = service
        End Sub

        ''' <summary>
        ''' Nothing when the service is missing, unless ensureExists asks for it to be there.
        ''' </summary>
        Public Function [Get](Of TService)(ByVal ensureExists As Boolean) As TService
            Dim service As Object = Nothing
            If Not _services.TryGetValue(GetType(TService), service) AndAlso ensureExists Then
                Throw New InvalidOperationException("Missing service " & GetType(TService).FullName)
            End If
            Return CType(service, TService)
        End Function
    End Class

    <AttributeUsage(AttributeTargets.Property)> _
    Public Class ServiceDependencyAttribute
        Inherits Attribute
    End Class

End Namespace

Namespace Microsoft.Practices.CompositeUI.SmartParts
    <AttributeUsage(AttributeTargets.Class)> _
    Public Class SmartPartAttribute
        Inherits Attribute
    End Class
End Namespace

Namespace Microsoft.Practices.CompositeUI.EventBroker

    Public Enum PublicationScope
        [Global]
    End Enum

    Public Enum ThreadOption
        UserInterface
    End Enum

    <AttributeUsage(AttributeTargets.Event)> _
    Public Class EventPublicationAttribute
        Inherits Attribute
        Public Sub New(ByVal topic As String, ByVal scope As PublicationScope)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Method)> _
    Public Class EventSubscriptionAttribute
        Inherits Attribute
        Public Sub New(ByVal topic As String)
        End Sub
        Public Property Thread As ThreadOption
    End Class

End Namespace

Namespace Microsoft.Practices.ObjectBuilder
    <AttributeUsage(AttributeTargets.Property)> _
    Public Class CreateNewAttribute
        Inherits Attribute
    End Class
End Namespace
