' Stand-in for the Enterprise Library validation block: Validation.Validate runs the validator
' attributes on the target's public properties and gathers their results.
Namespace Microsoft.Practices.EnterpriseLibrary.Validation
    Public Class ValidationResult
        Public ReadOnly Property Message As String
        Public ReadOnly Property Key As String

        Public Sub New(message As String, key As String)
            Me.Message = message
            Me.Key = key
        End Sub
    End Class

    Public Class ValidationResults
        Inherits List(Of ValidationResult)
    End Class

    Public NotInheritable Class Validation
        Private Sub New()
        End Sub

        Public Shared Function Validate(Of T)(target As T) As ValidationResults
            Dim results As New ValidationResults
            For Each prop As PropertyInfo In target.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                For Each validator As Validators.ValidatorAttribute In prop.GetCustomAttributes(GetType(Validators.ValidatorAttribute), True)
                    Dim result As ValidationResult = validator.Validate(prop.GetValue(target), prop.Name)
                    If result IsNot Nothing Then results.Add(result)
                Next
            Next
            Return results
        End Function
    End Class
End Namespace

Namespace Microsoft.Practices.EnterpriseLibrary.Validation.Validators
    ''' <summary>A rule on one property: Nothing when the value passes, else the result to report.</summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=True)>
    Public MustInherit Class ValidatorAttribute
        Inherits Attribute

        Public MustOverride Function Validate(value As Object, key As String) As ValidationResult
    End Class
End Namespace
