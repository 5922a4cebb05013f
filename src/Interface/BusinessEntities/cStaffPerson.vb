Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace [Interface].BusinessEntities
    ''' <summary>A user as User Properties and User Clinic Permissions edit it.</summary>
    Public Class cStaffPerson
        Inherits cStampedEntity

        ''' <summary>The error message that names a required field.</summary>
        Public Const RequiredMessageNr As Integer = 9001

        ''' <summary>
        ''' Sets nothing: ID stays Guid.Empty and isNew keeps whatever the base class gives it, so a
        ''' caller building an existing record must fill ID itself.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Only a new user gets an ID here, a fresh Guid. With isNew False, ID stays Guid.Empty
        ''' until something assigns it.
        ''' </summary>
        Public Sub New(isNew As Boolean)
            Me.isNew = isNew
            If isNew Then ID = Guid.NewGuid()
        End Sub

        Public Property ID As Guid
        ''' <summary>
        ''' Each required field passes the same message number and its own display name to the
        ''' validator.
        ''' </summary>
        <WICRequiredValidator(RequiredMessageNr, "User ID")>
        Public Property UserID As String
        <WICRequiredValidator(RequiredMessageNr, "First Name")>
        Public Property FirstName As String
        Public Property MiddleInitial As String
        <WICRequiredValidator(RequiredMessageNr, "Last Name")>
        Public Property LastName As String
        Public Property LastNameSuffix As String
        Public Property EmailAddress As String
        Public Property JobTitleCd As String
        Public Property StaffTypeCd As String
        Public Property EncrAppPassword As String
        Public Property PWExpirationDt As Date
        Public Property PWExpirationDtAsSaved As Date
        Public Property PWExpirationDtDate As Date
        Public Property PWLockedIn As Boolean
        Public Property LastLogonDt As Date
        Public Property LastLogonDtAsSaved As Date
        Public Property LastLogonDtDate As Date
        Public Property LogonAttemptsNr As Integer
        Public Property PrevPassword1 As String
        Public Property PrevPassword2 As String
        Public Property PrevPassword3 As String
        Public Property PWResetIn As Boolean
        Public Property LastPWChgDt As Date?
        Public Property LastPWChgDtAsSaved As Date?
        Public Property LastPWChgDtDate As Date?
        Public Property Status As String
        Public Property CacheNr As Byte
        Public Property UpdateStfpId As Guid?
        Public Property UpdateDt As DateTimeOffset?
        Public Property UpdateDtAsSaved As DateTimeOffset?
        Public Property UpdateDtDate As Date?
        Public Property LastModifyUser As String
        Public Property LastModifyDt As DateTimeOffset
        ''' <summary>Set while clinics whose status is D were taken off the user.</summary>
        Public Property InActiveClinicsAssigned As Boolean
        ''' <summary>
        ''' Every list is created along with the object, so none of the six is Nothing on a new
        ''' instance and callers can add to them at once.
        ''' </summary>
        Public Property cClinicStaffList As New ClientList(Of cClinicStaff)
        Public Property cClinicStaffDeletedList As New ClientList(Of cClinicStaff)
        Public Property cUserClinicsList As New ClientList(Of cUserClinics)
        Public Property cUserClinicsDeletedList As New ClientList(Of cUserClinics)
        Public Property cBFPCList As New ClientList(Of cBFPC)
        Public Property cBFPCDeletedList As New ClientList(Of cBFPC)

        ''' <summary>The status the status list edits: its code.</summary>
        <WICRequiredValidator(RequiredMessageNr, "Status")>
        Public Property UserStatus As String
            Get
                ' UserStatus has no storage of its own: reading or writing it reads or writes
                ' Status, so the required check on UserStatus tests the value held in Status.
                Return Status
            End Get
            Set(value As String)
                Status = value
            End Set
        End Property

        Public ReadOnly Property LastLogonDate As String
            Get
                ' Date.MinValue, the value an unset Date holds, shows as an empty string. Any
                ' other value prints on a 12-hour clock, so 14:05 shows as 02:05 PM, with the date
                ' separator and the AM/PM text taken from the current culture.
                Return If(LastLogonDt = Date.MinValue, String.Empty, LastLogonDt.ToString("MM/dd/yyyy hh:mm tt"))
            End Get
        End Property

        Public ReadOnly Property LastModifiedDate As String
            Get
                ' The same rule applies to the offset value: MinValue shows empty, and the time
                ' printed is the offset's own clock time, not converted to local time.
                Return If(LastModifyDt = DateTimeOffset.MinValue, String.Empty, LastModifyDt.ToString("MM/dd/yyyy hh:mm tt"))
            End Get
        End Property
    End Class
End Namespace
