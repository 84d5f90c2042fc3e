' Stand-in for Microsoft.Practices.EnterpriseLibrary.Validation, which NuGet refuses here. Only
' self-validation: Validate runs each method of the target marked SelfValidation, which adds its
' broken rules to the results.
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators

Namespace Microsoft.Practices.EnterpriseLibrary.Validation

    Public NotInheritable Class Validation
        Public Shared Function Validate(Of T)(ByVal target As T) As ValidationResults
            Dim results As New ValidationResults()
            For Each method As MethodInfo In GetType(T).GetMethods()
                If method.IsDefined(GetType(SelfValidationAttribute), True) Then
                    method.Invoke(target, New Object() {results})
                End If
            Next
            Return results
        End Function
    End Class

    Public Class ValidationResults
        Inherits List(Of ValidationResult)
    End Class

    Public Class ValidationResult
        Public Sub New(ByVal message As String)
            Me.Message = message
        End Sub
        Public ReadOnly Property Message As String
    End Class

End Namespace

Namespace Microsoft.Practices.EnterpriseLibrary.Validation.Validators
    <AttributeUsage(AttributeTargets.Method)> _
    Public Class SelfValidationAttribute
        Inherits Attribute
    End Class
End Namespace
