' The System Administration service's contract and entities, as the module calls them.
Namespace TALMEBEX.SystemAdminProxyService
    Public Interface ISystemAdminProxyService
        ''' <summary>
        ''' Two overloads: the four-argument form adds an Integer localAgencyID, and the compiler
        ''' picks it whenever that argument is passed.
        ''' </summary>
        Function SearchStaffPersons(userID As String, firstName As String, lastName As String) As Services.SystemAdministration.BusinessObjects.UserSearchResultsDatasetEntity
        Function SearchStaffPersons(userID As String, firstName As String, lastName As String, localAgencyID As Integer) As Services.SystemAdministration.BusinessObjects.UserSearchResultsDatasetEntity
        Function GetUser(id As Guid) As Services.SystemAdministration.BusinessObjects.UserDatasetEntity
        Function GetNewUser() As Services.SystemAdministration.BusinessObjects.UserDatasetEntity
        ''' <summary>
        ''' Takes the ID apart from the dataset and returns a UserDatasetEntity of the same shape
        ''' GetUser returns, not a success flag.
        ''' </summary>
        Function SaveUser(id As Guid, user As Services.SystemAdministration.BusinessObjects.UserDatasetEntity) As Services.SystemAdministration.BusinessObjects.UserDatasetEntity
        Function SendEmail(message As Services.SystemAdministration.BusinessObjects.EMailMessage) As Boolean
    End Interface
End Namespace

Namespace TALMEBEX.Services.SystemAdministration.BusinessObjects
    ''' <summary>
    ''' Here isNew and isChanged are plain settable flags that nothing in these classes computes,
    ''' unlike the client BaseEntity, whose isChanged is worked out from OriginalValues.
    ''' </summary>
    Public MustInherit Class ServiceEntity
        Public Property isNew As Boolean
        Public Property isChanged As Boolean
    End Class

    ''' <summary>
    ''' Adds the insert and modify stamps, a staff Guid and a date for each; ClinicStaff derives
    ''' from ServiceEntity instead and declares only the insert pair itself.
    ''' </summary>
    Public MustInherit Class StampedServiceEntity
        Inherits ServiceEntity
        Public Property InsertStfpID As Guid
        Public Property InsertDt As Date
        Public Property ModifyStfpID As Guid
        Public Property ModifyDt As Date
    End Class

    ''' <summary>
    ''' Each child collection is an array paired with a ...DeletedList array of the same type; none
    ''' has an initializer, so each is Nothing until set.
    ''' </summary>
    Public Class StaffPerson
        Inherits StampedServiceEntity
        Public Property ID As Guid
        Public Property UserID As String
        Public Property FirstName As String
        Public Property MiddleInitial As String
        Public Property LastName As String
        Public Property LastNameSuffix As String
        Public Property EmailAddress As String
        Public Property JobTitleCd As String
        Public Property StaffTypeCd As String
        Public Property EncrAppPassword As String
        ''' <summary>
        ''' PWExpirationDt and LastLogonDt are plain Date, which holds Date.MinValue when unset,
        ''' while LastPWChgDt below is nullable and can be Nothing.
        ''' </summary>
        Public Property PWExpirationDt As Date
        Public Property PWLockedIn As Boolean
        Public Property LastLogonDt As Date
        Public Property LogonAttemptsNr As Integer
        Public Property PrevPassword1 As String
        Public Property PrevPassword2 As String
        Public Property PrevPassword3 As String
        Public Property PWResetIn As Boolean
        Public Property LastPWChgDt As Date?
        Public Property Status As String
        ''' <summary>
        ''' A Byte, so it holds only 0 to 255.
        ''' </summary>
        Public Property CacheNr As Byte
        Public Property UpdateStfpId As Guid?
        ''' <summary>
        ''' These nullable update fields sit beside the inherited ModifyStfpID and ModifyDt;
        ''' UpdateDt is a DateTimeOffset, so it keeps an offset that the plain Date stamps lack.
        ''' </summary>
        Public Property UpdateDt As DateTimeOffset?
        Public Property ClinicStaffList As ClinicStaff()
        Public Property ClinicStaffDeletedList As ClinicStaff()
        Public Property UserClinicsList As UserClinics()
        Public Property UserClinicsDeletedList As UserClinics()
        Public Property BFPCList As BFPC()
        Public Property BFPCDeletedList As BFPC()
    End Class

    Public Class ClinicStaff
        Inherits ServiceEntity
        Public Property ID As Guid
        Public Property Cln_ID As Guid
        Public Property StfP_ID As Guid
        Public Property InsertStfpID As Guid
        Public Property InsertDt As Date
        ''' <summary>
        ''' A staff person's roles are reached through StaffPerson.ClinicStaffList and then this
        ''' list, two array levels, each with its own deleted array.
        ''' </summary>
        Public Property ClinicStaffRoleList As ClinicStaffRole()
        Public Property ClinicStaffRoleDeletedList As ClinicStaffRole()
    End Class

    Public Class ClinicStaffRole
        Inherits StampedServiceEntity
        Public Property ID As Guid
        Public Property ClnStfp_ID As Guid
        Public Property Role_ID As Guid
        Public Property Status As String
    End Class

    ''' <summary>
    ''' Carries the agency both as a Guid (LA_ID) and as an FF number; its StatusEndDt is nullable,
    ''' while StatusEffectiveDt always holds a date.
    ''' </summary>
    Public Class UserClinics
        Inherits ServiceEntity
        Public Property ID As Guid
        Public Property LA_ID As Guid
        Public Property FFClinicID As Integer
        Public Property FFLocalAgencyID As Integer
        Public Property Name As String
        Public Property StatusEffectiveDt As Date
        Public Property StatusEndDt As Date?
        Public Property StfP_ID As Guid
    End Class

    Public Class BFPC
        Inherits StampedServiceEntity
        Public Property ID As Guid
        Public Property Stfp_ID As Guid
        Public Property RecordedDt As Date
        Public Property LanguageCd As String
        Public Property EducationLevelCd As String
        Public Property BreastFeedingEdCd As String
        ''' <summary>
        ''' Phone numbers are split into area code and number, each a String with its own type code,
        ''' for both primary and alternate.
        ''' </summary>
        Public Property PrimaryAreaCode As String
        Public Property PrimaryPhoneNr As String
        Public Property PrimaryPhoneTypeCd As String
        Public Property AlternateAreaCode As String
        Public Property AlternatePhoneNr As String
        Public Property AlternatePhoneTypeCd As String
        Public Property City As String
        Public Property ZipCode As String
        Public Property Notes As String
        Public Property BFPCDetailList As BFPCDetail()
        Public Property BFPCDetailDeletedList As BFPCDetail()
    End Class

    Public Class BFPCDetail
        Inherits StampedServiceEntity
        Public Property ID As Guid
        Public Property BFPeerCounselor_ID As Guid
        ''' <summary>
        ''' Both dates are nullable, so a detail may have no effective or deactivation date.
        ''' </summary>
        Public Property EffectiveDt As Date?
        Public Property DeactivationDt As Date?
    End Class

    Public Class AvailableRole
        Inherits ServiceEntity
        Public Property ID As Guid
        Public Property Name As String
        Public Property AvailableRoleUnitList As AvailableRoleUnit()
        Public Property AvailableRoleUnitDeletedList As AvailableRoleUnit()
    End Class

    ''' <summary>
    ''' Has no ID of its own, so a row is told apart only by its Role_ID and Unit_ID pair.
    ''' </summary>
    Public Class AvailableRoleUnit
        Inherits ServiceEntity
        Public Property Role_ID As Guid
        Public Property Unit_ID As Guid
        Public Property BusinessServiceCd As String
    End Class

    Public Class StaffPersonSearchResult
        Inherits ServiceEntity
        Public Property ID As Guid
        Public Property UserId As String
        Public Property FirstName As String
        Public Property MiddleInitial As String
        Public Property LastName As String
        Public Property LastNameSuffix As String
        Public Property LockedIn As Boolean
        Public Property Status As String
        ''' <summary>The comma list of the user's agency numbers.</summary>
        Public Property LocalAgencies As String
    End Class

    ''' <summary>
    ''' Users travel as an array even when only one is fetched, and the available roles come in the
    ''' same dataset.
    ''' </summary>
    Public Class UserDatasetEntity
        Public Property StaffPersonList As StaffPerson()
        Public Property AvailableRoleList As AvailableRole()
    End Class

    Public Class UserSearchResultsDatasetEntity
        Public Property StaffPersonSearchResultList As StaffPersonSearchResult()
    End Class

    Public Class EMailMessage
        Public Property FromAddress As String
        ''' <summary>
        ''' An array, so one message can go to several recipients; the mail server name travels in
        ''' the message itself.
        ''' </summary>
        Public Property ToAddresses As String()
        Public Property Subject As String
        Public Property Body As String
        Public Property MailServerName As String
    End Class
End Namespace
