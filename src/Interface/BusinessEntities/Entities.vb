Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace [Interface].BusinessEntities
    ''' <summary>The insert and modify stamps a row carries, with their local and display forms.</summary>
    Public MustInherit Class cStampedEntity
        Inherits BaseEntity
        ''' <summary>
        ''' Nothing in this class keeps the plain, local and text forms of a stamp in step, so code
        ''' that sets one must set the others.
        ''' </summary>
        Public Property InsertStfpID As Guid
        Public Property InsertDt As Date
        Public Property LocalInsertDt As Date
        Public Property ModifyStfpID As Guid
        Public Property ModifiedUserName As String
        Public Property ModifyDt As Date
        Public Property ModifiedDate As String
        Public Property LocalModifiedDt As Date
        Public Property LocalModifiedDate As String
    End Class

    ''' <summary>A clinic assigned to a user, with the user's roles there.</summary>
    Public Class cClinicStaff
        Inherits BaseEntity
        Public Property ID As Guid
        Public Property Cln_ID As Guid
        Public Property StfP_ID As Guid
        Public Property InsertStfpID As Guid
        Public Property InsertDt As Date
        Public Property LocalInsertDt As Date
        ''' <summary>
        ''' Child lists exist from construction. Deleted lists keep removed rows so that
        ''' CheckIfSaveNeeded sees them and a save can send them.
        ''' </summary>
        Public Property cClinicStaffRoleList As New ClientList(Of cClinicStaffRole)
        Public Property cClinicStaffRoleDeletedList As New ClientList(Of cClinicStaffRole)
    End Class

    Public Class cClinicStaffRole
        Inherits cStampedEntity
        Public Property ID As Guid
        Public Property ClnStfp_ID As Guid
        Public Property Role_ID As Guid
        Public Property Status As String
    End Class

    Public Class cUserClinics
        Inherits BaseEntity
        Public Property ID As Guid
        Public Property LA_ID As Guid
        Public Property FFClinicID As Integer
        Public Property FFLocalAgencyID As Integer
        Public Property Name As String
        Public Property StatusEffectiveDt As Date
        Public Property StatusEffectiveDtAsSaved As Date
        Public Property StatusEffectiveDtDate As Date
        Public Property StatusEndDt As Date?
        Public Property StatusEndDtAsSaved As Date?
        Public Property StatusEndDtDate As Date?
        Public Property StfP_ID As Guid
    End Class

    ''' <summary>The user's breastfeeding peer counselor record.</summary>
    Public Class cBFPC
        Inherits cStampedEntity
        Public Property ID As Guid
        Public Property Stfp_ID As Guid
        Public Property RecordedDt As Date
        Public Property RecordedDtAsSaved As Date
        Public Property RecordedDtDate As Date
        Public Property LanguageCd As String
        Public Property EducationLevelCd As String
        Public Property BreastFeedingEdCd As String
        Public Property PrimaryAreaCode As String
        Public Property PrimaryPhoneNr As String
        Public Property PrimaryPhoneTypeCd As String
        Public Property AlternateAreaCode As String
        Public Property AlternatePhoneNr As String
        Public Property AlternatePhoneTypeCd As String
        Public Property City As String
        Public Property ZipCode As String
        Public Property Notes As String
        ''' <summary>
        ''' CheckIfSaveNeeded and RemoveUnChanged treat these two lists the same way as a clinic's
        ''' role lists.
        ''' </summary>
        Public Property cBFPCDetailList As New ClientList(Of cBFPCDetail)
        Public Property cBFPCDetailDeletedList As New ClientList(Of cBFPCDetail)
    End Class

    ''' <summary>One period as peer counselor: active while it has no deactivation date.</summary>
    Public Class cBFPCDetail
        Inherits cStampedEntity
        Public Property ID As Guid
        Public Property BFPeerCounselor_ID As Guid
        Public Property EffectiveDt As Date?
        Public Property EffectiveDtAsSaved As Date?
        Public Property EffectiveDtDate As Date?
        Public Property DeactivationDt As Date?
        Public Property DeactivationDtAsSaved As Date?
        Public Property DeactivationDtDate As Date?
    End Class

    Public Class cAvailableRole
        Inherits BaseEntity
        Public Property ID As Guid
        Public Property Name As String
        Public Property cAvailableRoleUnitList As New ClientList(Of cAvailableRoleUnit)
        ''' <summary>
        ''' RemoveUnChanged keeps or drops a role only by its own flags; this unit list and its
        ''' deleted list are never pruned.
        ''' </summary>
        Public Property cAvailableRoleUnitDeletedList As New ClientList(Of cAvailableRoleUnit)
    End Class

    Public Class cAvailableRoleUnit
        Inherits BaseEntity
        Public Property Role_ID As Guid
        Public Property Unit_ID As Guid
        Public Property BusinessServiceCd As String
    End Class

    Public Class cStaffPersonSearchResult
        Inherits BaseEntity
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

        Public ReadOnly Property FullName As String
            Get
                ' Blank or missing parts are skipped, so single spaces separate the rest. For
                ' example, "Ann", "", "Lee" and Nothing give "Ann Lee".
                Return String.Join(" ", {FirstName, MiddleInitial, LastName, LastNameSuffix}.Where(Function(part) Not String.IsNullOrWhiteSpace(part)))
            End Get
        End Property

        Public ReadOnly Property UserLocked As String
            Get
                ' This turns the flag into the text "Yes" or "No".
                Return If(LockedIn, "Yes", "No")
            End Get
        End Property

        Public ReadOnly Property UserStatus As String
            Get
                Return Status
            End Get
        End Property
    End Class

    Public Class cUserSearchResultsDatasetEntity
        Public Property cStaffPersonSearchResultList As New ClientList(Of cStaffPersonSearchResult)
    End Class

    ''' <summary>A user with the roles that may be given, as User Properties and User Clinic Permissions load and save it.</summary>
    Public Class cUserDatasetEntity
        Public Property cStaffPersonList As New ClientList(Of cStaffPerson)
        Public Property cAvailableRoleList As New ClientList(Of cAvailableRole)

        Private Shared Function Pending(entity As BaseEntity) As Boolean
            ' This relies only on BaseEntity's isNew and isChanged flags.
            Return entity.isNew OrElse entity.isChanged
        End Function

        Private Shared Function ClinicPending(clinic As cClinicStaff) As Boolean
            ' A clinic is pending when it changed itself, when it has any deleted role, or when
            ' any remaining role is pending.
            Return Pending(clinic) OrElse clinic.cClinicStaffRoleDeletedList.Count > 0 OrElse clinic.cClinicStaffRoleList.Any(AddressOf Pending)
        End Function

        Private Shared Function BfpcPending(bfpc As cBFPC) As Boolean
            Return Pending(bfpc) OrElse bfpc.cBFPCDetailDeletedList.Count > 0 OrElse bfpc.cBFPCDetailList.Any(AddressOf Pending)
        End Function

        ''' <summary>True when a row, at any depth, is new, changed or deleted.</summary>
        Public Function CheckIfSaveNeeded() As Boolean
            ' The check is True when any user is pending, has a deleted clinic, user clinic or
            ' record, or has a pending child at any depth. For example, an unchanged user whose
            ' only change is one deleted clinic role gives True through ClinicPending.
            ' cAvailableRoleList is not checked.
            Return cStaffPersonList.Any(Function(person) Pending(person) OrElse
                person.cClinicStaffDeletedList.Count > 0 OrElse person.cUserClinicsDeletedList.Count > 0 OrElse person.cBFPCDeletedList.Count > 0 OrElse
                person.cClinicStaffList.Any(AddressOf ClinicPending) OrElse person.cUserClinicsList.Any(AddressOf Pending) OrElse person.cBFPCList.Any(AddressOf BfpcPending))
        End Function

        ''' <summary>
        ''' Leaves only what a save must send: the users, and below them the rows that are new,
        ''' changed or hold such rows. Deleted lists stay.
        ''' </summary>
        Public Sub RemoveUnChanged()
            ' Children are pruned before parents, and the parent test still sees a child that was
            ' kept. For example, a clinic with roles A, which changed, and B, which did not, loses
            ' B but keeps A, so the clinic stays.
            For Each person As cStaffPerson In cStaffPersonList
                For Each clinic As cClinicStaff In person.cClinicStaffList
                    RemoveAll(clinic.cClinicStaffRoleList, AddressOf Pending)
                Next
                RemoveAll(person.cClinicStaffList, AddressOf ClinicPending)
                RemoveAll(person.cUserClinicsList, AddressOf Pending)
                For Each bfpc As cBFPC In person.cBFPCList
                    RemoveAll(bfpc.cBFPCDetailList, AddressOf Pending)
                Next
                RemoveAll(person.cBFPCList, AddressOf BfpcPending)
            Next
            ' Users themselves are never removed; available roles are kept only when they are
            ' pending.
            RemoveAll(cAvailableRoleList, AddressOf Pending)
        End Sub

        Private Shared Sub RemoveAll(Of T)(list As ClientList(Of T), keep As Func(Of T, Boolean))
            ' The matches are copied with ToList first, so removing items does not change the
            ' sequence being enumerated. keep selects the items that stay.
            For Each item As T In list.Where(Function(entry) Not keep(entry)).ToList()
                list.Remove(item)
            Next
        End Sub
    End Class
End Namespace
