' The other modules' contracts, with the members the module calls.
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace TALMEBEX.LAClinicCountiesController.Interface.Services
    ''' <summary>
    ''' Agencies and clinics each carry two keys, a Guid ID and an integer FF number; GetClinic
    ''' looks up by the Guid while GetLocalAgencyByFFID looks up by the number, so a caller must use
    ''' the method that matches the key it holds.
    ''' </summary>
    Public Interface ILocalAgencyService
        ''' <summary>Every agency with its clinics; addBlank puts an "any agency" entry numbered 0 first.</summary>
        Function GetAllLocalAgencies(addBlank As Boolean) As BusinessEntities.cLocalAgenciesEntity
        ''' <summary>activeOnly leaves out clinics whose status is D.</summary>
        Function GetLocalAgencies(addBlank As Boolean, activeOnly As Boolean) As ClientList(Of BusinessEntities.cLocalAgency)
        Function GetClinic(id As Guid) As BusinessEntities.cClinicList
        ''' <summary>
        ''' Takes the same addBlank and activeOnly flags as GetLocalAgencies, but gives the clinics
        ''' as one flat list instead of grouped under their agencies.
        ''' </summary>
        Function GetClinics(addBlank As Boolean, activeOnly As Boolean) As ClientList(Of BusinessEntities.cClinicList)
        Function GetLocalAgencyByFFID(ffLocalAgencyID As Integer) As BusinessEntities.cLocalAgency
    End Interface
End Namespace

Namespace TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
    Public Class cLocalAgenciesEntity
        ''' <summary>
        ''' The As New initializer gives each new entity its own empty list, so it can be filled
        ''' without a null check unless a caller assigns Nothing to it.
        ''' </summary>
        Public Property cLocalAgencyList As New ClientList(Of cLocalAgency)
    End Class

    Public Class cLocalAgency
        Public Property ID As Guid
        Public Property FFLocalAgencyID As Integer
        Public Property Name As String
        ''' <summary>
        ''' Each cClinicList in this list also repeats the agency's FFLocalAgencyID, which ties a
        ''' clinic back to its agency by number.
        ''' </summary>
        Public Property cClinicListList As New ClientList(Of cClinicList)

        Public ReadOnly Property LocalAgency_FFID_Name As String
            Get
                ' An agency numbered 0 shows its bare name, so a blank entry reads as just its
                ' name; any other shows number, hyphen, name, so 12 and Valley give "12 - Valley".
                Return If(FFLocalAgencyID = 0, Name, FFLocalAgencyID & " - " & Name)
            End Get
        End Property
    End Class

    Public Class cClinicList
        Public Property ID As Guid
        Public Property FFLocalAgencyID As Integer
        Public Property FFClinicID As Integer
        Public Property Name As String
        Public Property Status As String
        ''' <summary>
        ''' Nullable, so a clinic may carry no end date at all.
        ''' </summary>
        Public Property StatusEndDt As Date?

        Public ReadOnly Property ClinicFFID_ClinicName As String
            Get
                ' Unlike the agency text there is no case for 0, so clinic 0 named North shows "0
                ' - North"; a Name of Nothing with clinic 5 gives "5 - ", since VB's & treats
                ' Nothing as an empty string.
                Return FFClinicID & " - " & Name
            End Get
        End Property
    End Class
End Namespace

Namespace TALMEBEX.CodeController.Interface.Services
    Public Interface ICodeService
        ''' <summary>The codes of one type; addBlank puts an empty entry first, activeOnly leaves out inactive codes.</summary>
        Function GetCodeList(codeType As Integer, Optional addBlank As Boolean = False, Optional activeOnly As Boolean = False) As BusinessEntities.cCodeType
    End Interface
End Namespace

Namespace TALMEBEX.CodeController.Interface.BusinessEntities
    Public Class cCodeType
        Public Property cCodeList As New ClientList(Of cCode)
    End Class

    Public Class cCode
        Public Property AssignedCd As String
        Public Property LongDc As String
    End Class
End Namespace

Namespace TALMEBEX.ErrorMessageController.Interface.Services
    Public Interface IErrorMessageService
        ''' <summary>A new copy each call, so callers may fill in its text.</summary>
        Function GetErrorMessage(number As Integer) As BusinessEntities.cErrorMessage
    End Interface
End Namespace

Namespace TALMEBEX.ErrorMessageController.Interface.BusinessEntities
    Public Class cErrorMessage
        Public Property ErrorNr As Integer
        Public Property PublicErrorDc As String
    End Class
End Namespace

Namespace TALMEBEX.UserController.Interface.Services
    Public Interface IUserService
        ''' <summary>
        ''' Overloaded by key: a Guid argument picks the lookup by staff ID, and a String picks the
        ''' lookup by user ID.
        ''' </summary>
        Function GetUser(id As Guid) As BusinessEntities.cStaffPerson
        Function GetUser(userID As String) As BusinessEntities.cStaffPerson
        ''' <summary>
        ''' Returns the whole cStaffPerson rather than a String; the name is read from its
        ''' FirstLastName.
        ''' </summary>
        Function GetUserNameByStaffPersonID(id As Guid) As BusinessEntities.cStaffPerson
    End Interface
End Namespace

Namespace TALMEBEX.UserController.Interface.BusinessEntities
    Public Class cStaffPerson
        Public Property ID As Guid
        Public Property UserID As String
        Public Property FirstLastName As String
        Public Property EmailAddress As String
    End Class
End Namespace

Namespace TALMEBEX.SystemParameterController.Interface.Services
    Public Interface ISystemParameterService
        Function GetSystemParameter(name As String) As BusinessEntities.cSystemParameter
    End Interface
End Namespace

Namespace TALMEBEX.SystemParameterController.Interface.BusinessEntities
    ''' <summary>
    ''' One parameter record with several typed slots; each nullable slot may be Nothing, so a
    ''' reader checks HasValue on the slot it needs instead of assuming which one is filled.
    ''' </summary>
    Public Class cSystemParameter
        Public Property Name As String
        Public Property PairMin As Decimal?
        Public Property PairMax As Decimal?
        Public Property IntegerValue As Integer?
        Public Property CharacterValue As String
    End Class
End Namespace

Namespace TALMEBEX.LoginController.Interface.Services
    Public Interface ILoginService
        ''' <summary>The signed-in staff person.</summary>
        Function GetStfpID() As Guid
        ''' <summary>Every staff ID with its name.</summary>
        Function GetUserNames() As Dictionary(Of Guid, String)
        Function GetUserApplicationSetting() As cUserApplicationSettings
    End Interface
End Namespace

Namespace TALMEBEX.SecurityController.Interface.Services
    Public Interface ISecurityService
        Function GetUnitPermission(unitName As String) As Infrastructure.Interface.IUnitAccess
    End Interface
End Namespace

Namespace TALMEBEX.UIOutPutController.Interface.Services
    Public Interface IUIOutputService
        ''' <summary>
        ''' The output is chosen by a Byte key, so only 0 to 255 can be passed; its inputs travel as
        ''' untyped Hashtable entries, so the compiler checks neither their keys nor their types.
        ''' </summary>
        Sub PrintUIOutput(uiOutputKey As Byte, parameters As Hashtable)
    End Interface
End Namespace
