' Stand-in for the sign-in (TALMEBEX.LoginController), a sign-in service that is not to be had.
' The shell signs in a staff member; every LoginService answers for that one.
Namespace TALMEBEX.LoginController.Interface

    Public Class cUserApplicationSetting
        Public Property LAID As Guid
        Public Property ClinicID As Guid
    End Class

End Namespace

Namespace TALMEBEX.LoginController.Interface.Services

    Public Interface ILoginService
        Function GetUserApplicationSetting() As cUserApplicationSetting
        Function GetStfpID() As Guid
    End Interface

End Namespace

Namespace TALMEBEX.LoginController.Services

    Public Class LoginService
        Implements TALMEBEX.LoginController.Interface.Services.ILoginService

        Private Shared _stfpID As Guid
        Private Shared _setting As New TALMEBEX.LoginController.Interface.cUserApplicationSetting()

        Public Shared Sub SignIn(ByVal stfpID As Guid, ByVal laID As Guid, ByVal clinicID As Guid)
            _stfpID = stfpID
            _setting = New TALMEBEX.LoginController.Interface.cUserApplicationSetting() With {.LAID = laID, .ClinicID = clinicID}
        End Sub

        Public Function GetUserApplicationSetting() As TALMEBEX.LoginController.Interface.cUserApplicationSetting Implements TALMEBEX.LoginController.Interface.Services.ILoginService.GetUserApplicationSetting
            Return _setting
        End Function

        Public Function GetStfpID() As Guid Implements TALMEBEX.LoginController.Interface.Services.ILoginService.GetStfpID
            Return _stfpID
        End Function
    End Class

End Namespace
