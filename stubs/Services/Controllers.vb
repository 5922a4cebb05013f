' Stand-ins for the other modules' services (sign-in, security, error messages, codes, local
' agencies and clinics, system parameters, users, UI output), working on StandInData.
Imports System.IO
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace TALMEBEX.LoginController.Services
    ''' <summary>Stand-in for sign-in: the signed-in staff person is the one the data file names.</summary>
    Public Class LoginService
        Implements [Interface].Services.ILoginService

        Public Function GetStfpID() As Guid Implements [Interface].Services.ILoginService.GetStfpID
            Return StandIns.StandInData.Current.SignedInStaffID
        End Function

        Public Function GetUserNames() As Dictionary(Of Guid, String) Implements [Interface].Services.ILoginService.GetUserNames
            Return StandIns.StandInData.Current.Staff.ToDictionary(Function(person) person.ID, Function(person) person.FirstName & " " & person.LastName)
        End Function

        Public Function GetUserApplicationSetting() As cUserApplicationSettings Implements [Interface].Services.ILoginService.GetUserApplicationSetting
            Return New cUserApplicationSettings
        End Function
    End Class
End Namespace

Namespace TALMEBEX.StandIns
    ''' <summary>A stand-in working on the shared data.</summary>
    Public MustInherit Class StandInService
        Protected ReadOnly _data As StandInData

        Protected Sub New(data As StandInData)
            _data = data
        End Sub
    End Class

    Public Class SecurityService
        Inherits StandInService
        Implements SecurityController.Interface.Services.ISecurityService

        Public Sub New(data As StandInData)
            MyBase.New(data)
        End Sub

        ''' <summary>A unit the data does not name can be neither opened nor edited.</summary>
        Public Function GetUnitPermission(unitName As String) As IUnitAccess Implements SecurityController.Interface.Services.ISecurityService.GetUnitPermission
            Dim permission As Tuple(Of Boolean, Boolean) = Nothing
            If Not _data.Permissions.TryGetValue(unitName, permission) Then permission = Tuple.Create(False, False)
            Return New UnitAccess With {.CanAccess = permission.Item1, .CanEdit = permission.Item2}
        End Function

        Private Class UnitAccess
            Implements IUnitAccess
            Public Property CanAccess As Boolean Implements IUnitAccess.CanAccess
            Public Property CanEdit As Boolean Implements IUnitAccess.CanEdit
        End Class
    End Class

    Public Class ErrorMessageService
        Inherits StandInService
        Implements ErrorMessageController.Interface.Services.IErrorMessageService

        Public Sub New(data As StandInData)
            MyBase.New(data)
        End Sub

        Public Function GetErrorMessage(number As Integer) As ErrorMessageController.Interface.BusinessEntities.cErrorMessage Implements ErrorMessageController.Interface.Services.IErrorMessageService.GetErrorMessage
            Dim text As String = Nothing
            If Not _data.Messages.TryGetValue(number, text) Then text = "Message " & number
            Return New ErrorMessageController.Interface.BusinessEntities.cErrorMessage With {.ErrorNr = number, .PublicErrorDc = text}
        End Function
    End Class

    Public Class CodeService
        Inherits StandInService
        Implements CodeController.Interface.Services.ICodeService

        Public Sub New(data As StandInData)
            MyBase.New(data)
        End Sub

        Public Function GetCodeList(codeType As Integer, Optional addBlank As Boolean = False, Optional activeOnly As Boolean = False) As CodeController.Interface.BusinessEntities.cCodeType Implements CodeController.Interface.Services.ICodeService.GetCodeList
            Dim result As New CodeController.Interface.BusinessEntities.cCodeType
            If addBlank Then result.cCodeList.Add(New CodeController.Interface.BusinessEntities.cCode With {.AssignedCd = Nothing, .LongDc = String.Empty})
            For Each code As Tuple(Of Integer, String, String, Boolean) In _data.Codes.Where(Function(c) c.Item1 = codeType AndAlso (c.Item4 OrElse Not activeOnly))
                result.cCodeList.Add(New CodeController.Interface.BusinessEntities.cCode With {.AssignedCd = code.Item2, .LongDc = code.Item3})
            Next
            Return result
        End Function
    End Class

    ''' <summary>Local agencies and clinics; the same agency is always the same object.</summary>
    Public Class LocalAgencyService
        Inherits StandInService
        Implements LAClinicCountiesController.Interface.Services.ILocalAgencyService

        Private ReadOnly _active As New List(Of cLocalAgency)

        Public Sub New(data As StandInData)
            MyBase.New(data)
            For Each agency As cLocalAgency In data.Agencies
                _active.Add(New cLocalAgency With {.ID = agency.ID, .FFLocalAgencyID = agency.FFLocalAgencyID, .Name = agency.Name,
                    .cClinicListList = New ClientList(Of cClinicList)(agency.cClinicListList.Where(Function(clinic) clinic.Status <> "D"))})
            Next
        End Sub

        Private Function Agencies(activeOnly As Boolean) As List(Of cLocalAgency)
            Return If(activeOnly, _active, _data.Agencies)
        End Function

        Public Function GetAllLocalAgencies(addBlank As Boolean) As cLocalAgenciesEntity Implements LAClinicCountiesController.Interface.Services.ILocalAgencyService.GetAllLocalAgencies
            Return New cLocalAgenciesEntity With {.cLocalAgencyList = GetLocalAgencies(addBlank, False)}
        End Function

        Public Function GetLocalAgencies(addBlank As Boolean, activeOnly As Boolean) As ClientList(Of cLocalAgency) Implements LAClinicCountiesController.Interface.Services.ILocalAgencyService.GetLocalAgencies
            Dim result As New ClientList(Of cLocalAgency)
            If addBlank Then result.Add(New cLocalAgency With {.FFLocalAgencyID = 0, .Name = String.Empty})
            For Each agency As cLocalAgency In Agencies(activeOnly)
                result.Add(agency)
            Next
            Return result
        End Function

        Public Function GetClinic(id As Guid) As cClinicList Implements LAClinicCountiesController.Interface.Services.ILocalAgencyService.GetClinic
            Return GetClinics(False, False).FirstOrDefault(Function(clinic) clinic.ID = id)
        End Function

        Public Function GetClinics(addBlank As Boolean, activeOnly As Boolean) As ClientList(Of cClinicList) Implements LAClinicCountiesController.Interface.Services.ILocalAgencyService.GetClinics
            Dim result As New ClientList(Of cClinicList)
            If addBlank Then result.Add(New cClinicList With {.Name = String.Empty})
            For Each clinic As cClinicList In Agencies(activeOnly).SelectMany(Function(agency) agency.cClinicListList)
                result.Add(clinic)
            Next
            Return result
        End Function

        Public Function GetLocalAgencyByFFID(ffLocalAgencyID As Integer) As cLocalAgency Implements LAClinicCountiesController.Interface.Services.ILocalAgencyService.GetLocalAgencyByFFID
            Return _data.Agencies.FirstOrDefault(Function(agency) agency.FFLocalAgencyID = ffLocalAgencyID)
        End Function
    End Class

    Public Class SystemParameterService
        Inherits StandInService
        Implements SystemParameterController.Interface.Services.ISystemParameterService

        Public Sub New(data As StandInData)
            MyBase.New(data)
        End Sub

        Public Function GetSystemParameter(name As String) As SystemParameterController.Interface.BusinessEntities.cSystemParameter Implements SystemParameterController.Interface.Services.ISystemParameterService.GetSystemParameter
            Dim parameter As SystemParameterController.Interface.BusinessEntities.cSystemParameter = Nothing
            _data.Parameters.TryGetValue(name, parameter)
            Return parameter
        End Function
    End Class

    Public Class UserService
        Inherits StandInService
        Implements UserController.Interface.Services.IUserService

        Public Sub New(data As StandInData)
            MyBase.New(data)
        End Sub

        Private Shared Function ToUser(person As StaffPerson) As UserController.Interface.BusinessEntities.cStaffPerson
            If person Is Nothing Then Return Nothing
            Return New UserController.Interface.BusinessEntities.cStaffPerson With {.ID = person.ID, .UserID = person.UserID,
                .FirstLastName = person.FirstName & " " & person.LastName, .EmailAddress = person.EmailAddress}
        End Function

        Public Function GetUser(id As Guid) As UserController.Interface.BusinessEntities.cStaffPerson Implements UserController.Interface.Services.IUserService.GetUser
            Return ToUser(_data.Staff.FirstOrDefault(Function(person) person.ID = id))
        End Function

        Public Function GetUser(userID As String) As UserController.Interface.BusinessEntities.cStaffPerson Implements UserController.Interface.Services.IUserService.GetUser
            Return ToUser(_data.Staff.FirstOrDefault(Function(person) String.Equals(person.UserID?.Trim(), userID?.Trim(), StringComparison.OrdinalIgnoreCase)))
        End Function

        Public Function GetUserNameByStaffPersonID(id As Guid) As UserController.Interface.BusinessEntities.cStaffPerson Implements UserController.Interface.Services.IUserService.GetUserNameByStaffPersonID
            Return GetUser(id)
        End Function
    End Class

    ''' <summary>
    ''' Stand-in for the report renderer: it renders nothing; it records each report request, key
    ''' and parameters, in Requests and as a line in its log file.
    ''' </summary>
    Public Class UIOutputService
        Implements UIOutPutController.Interface.Services.IUIOutputService

        Private ReadOnly _logFile As String
        Public ReadOnly Property Requests As New List(Of Tuple(Of Byte, Hashtable))

        Public Sub New(logFile As String)
            _logFile = logFile
        End Sub

        Public Sub PrintUIOutput(uiOutputKey As Byte, parameters As Hashtable) Implements UIOutPutController.Interface.Services.IUIOutputService.PrintUIOutput
            Requests.Add(Tuple.Create(uiOutputKey, parameters))
            Dim values As String = String.Join(", ", parameters.Keys.Cast(Of Object)().Select(Function(key) key & "=" & Convert.ToString(parameters(key))))
            File.AppendAllText(_logFile, Date.Now.ToString("s") & " report " & uiOutputKey & ": " & values & Environment.NewLine)
        End Sub
    End Class
End Namespace
