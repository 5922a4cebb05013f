' The data of the stand-ins: loaded from StandInData.xml beside this assembly, kept in memory,
' and changed by the stand-ins as the real servers would change their databases.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities

Namespace TALMEBEX.StandIns
    Public Class StandInData
        Public ReadOnly Property Agencies As New List(Of cLocalAgency)
        Public ReadOnly Property Staff As New List(Of StaffPerson)
        Public ReadOnly Property Roles As New List(Of AvailableRole)
        ''' <summary>Code type → (code, description, active).</summary>
        Public ReadOnly Property Codes As New List(Of Tuple(Of Integer, String, String, Boolean))
        Public ReadOnly Property Messages As New Dictionary(Of Integer, String)
        Public ReadOnly Property Parameters As New Dictionary(Of String, SystemParameterController.Interface.BusinessEntities.cSystemParameter)
        ''' <summary>Unit name → (can access, can edit).</summary>
        Public ReadOnly Property Permissions As New Dictionary(Of String, Tuple(Of Boolean, Boolean))
        Public Property SignedInStaffID As Guid

        Private Shared _current As StandInData

        ''' <summary>The data every stand-in shares, loaded on first use.</summary>
        Public Shared Property Current As StandInData
            Get
                If _current Is Nothing Then _current = Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StandInData.xml"))
                Return _current
            End Get
            Set(value As StandInData)
                _current = value
            End Set
        End Property

        ''' <summary>The ID that a row's key stands for.</summary>
        Public Shared Function KeyID(key As String) As Guid
            Using md5 As MD5 = MD5.Create()
                Return New Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(key)))
            End Using
        End Function

        Private Shared Function Text(element As XElement, name As String) As String
            Return CStr(element.Attribute(name))
        End Function

        Private Shared Function Stamp(element As XElement, name As String, fallback As Date) As Date
            Dim value As String = Text(element, name)
            Return If(value Is Nothing, fallback, Date.Parse(value, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal Or Globalization.DateTimeStyles.AssumeUniversal))
        End Function

        Public Shared Function Load(fileName As String) As StandInData
            Dim data As New StandInData
            Dim root As XElement = XDocument.Load(fileName).Root
            Dim loaded As New Date(2025, 1, 1, 0, 0, 0, DateTimeKind.Utc)
            data.SignedInStaffID = KeyID(Text(root, "signedIn"))
            For Each agency As XElement In root.Elements("agency")
                Dim entry As New cLocalAgency With {.ID = KeyID(Text(agency, "key")), .FFLocalAgencyID = CInt(Text(agency, "number")), .Name = Text(agency, "name")}
                For Each clinic As XElement In agency.Elements("clinic")
                    Dim ending As String = Text(clinic, "end")
                    entry.cClinicListList.Add(New cClinicList With {.ID = KeyID(Text(clinic, "key")), .FFLocalAgencyID = entry.FFLocalAgencyID,
                        .FFClinicID = CInt(Text(clinic, "number")), .Name = Text(clinic, "name"), .Status = Text(clinic, "status"),
                        .StatusEndDt = If(ending Is Nothing, CType(Nothing, Date?), Stamp(clinic, "end", loaded))})
                Next
                data.Agencies.Add(entry)
            Next
            For Each role As XElement In root.Elements("role")
                Dim roleID As Guid = KeyID(Text(role, "key"))
                data.Roles.Add(New AvailableRole With {.ID = roleID, .Name = Text(role, "name"), .AvailableRoleUnitDeletedList = {},
                    .AvailableRoleUnitList = role.Elements("unit").Select(Function(unit) New AvailableRoleUnit With {.Role_ID = roleID, .Unit_ID = KeyID(Text(unit, "key")), .BusinessServiceCd = Text(unit, "service")}).ToArray()})
            Next
            For Each person As XElement In root.Elements("staff")
                Dim key As String = Text(person, "key")
                Dim staffID As Guid = KeyID(key)
                Dim updatedBy As String = Text(person, "updatedBy")
                Dim updated As String = Text(person, "updated")
                data.Staff.Add(New StaffPerson With {
                    .ID = staffID, .UserID = Text(person, "userId"), .FirstName = Text(person, "first"), .MiddleInitial = Text(person, "middle"),
                    .LastName = Text(person, "last"), .LastNameSuffix = Text(person, "suffix"), .EmailAddress = Text(person, "email"),
                    .JobTitleCd = Text(person, "jobTitle"), .StaffTypeCd = Text(person, "staffType"), .Status = Text(person, "status"),
                    .PWLockedIn = Text(person, "locked") = "true", .LogonAttemptsNr = CInt(If(Text(person, "attempts"), "0")),
                    .LastLogonDt = Stamp(person, "lastLogon", loaded), .PWExpirationDt = Stamp(person, "expires", loaded),
                    .InsertStfpID = data.SignedInStaffID, .InsertDt = loaded, .ModifyStfpID = data.SignedInStaffID, .ModifyDt = loaded,
                    .UpdateStfpId = If(updatedBy Is Nothing, CType(Nothing, Guid?), KeyID(updatedBy)),
                    .UpdateDt = If(updated Is Nothing, CType(Nothing, DateTimeOffset?), New DateTimeOffset(Stamp(person, "updated", loaded))),
                    .ClinicStaffDeletedList = {}, .UserClinicsList = {}, .UserClinicsDeletedList = {}, .BFPCDeletedList = {},
                    .ClinicStaffList = person.Elements("clinic").Select(Function(clinic)
                        Dim clinicStaffID As Guid = KeyID(key & "-" & Text(clinic, "clinic"))
                        Return New ClinicStaff With {.ID = clinicStaffID, .Cln_ID = KeyID(Text(clinic, "clinic")), .StfP_ID = staffID,
                            .InsertStfpID = data.SignedInStaffID, .InsertDt = Stamp(clinic, "inserted", loaded), .ClinicStaffRoleDeletedList = {},
                            .ClinicStaffRoleList = clinic.Elements("role").Select(Function(role) New ClinicStaffRole With {
                                .ID = KeyID(key & "-" & Text(clinic, "clinic") & "-" & Text(role, "role")), .ClnStfp_ID = clinicStaffID,
                                .Role_ID = KeyID(Text(role, "role")), .Status = "A", .InsertStfpID = data.SignedInStaffID, .InsertDt = loaded,
                                .ModifyStfpID = data.SignedInStaffID, .ModifyDt = loaded}).ToArray()}
                    End Function).ToArray(),
                    .BFPCList = person.Elements("bfpc").Select(Function(bfpc)
                        Dim bfpcID As Guid = KeyID(key & "-bfpc")
                        Return New BFPC With {.ID = bfpcID, .Stfp_ID = staffID, .RecordedDt = Stamp(bfpc, "recorded", loaded),
                            .LanguageCd = Text(bfpc, "language"), .City = Text(bfpc, "city"), .InsertStfpID = data.SignedInStaffID, .InsertDt = loaded,
                            .ModifyStfpID = data.SignedInStaffID, .ModifyDt = loaded, .BFPCDetailDeletedList = {},
                            .BFPCDetailList = bfpc.Elements("detail").Select(Function(detail, index) New BFPCDetail With {
                                .ID = KeyID(key & "-bfpc-" & index), .BFPeerCounselor_ID = bfpcID, .EffectiveDt = Stamp(detail, "effective", loaded),
                                .DeactivationDt = If(Text(detail, "deactivation") Is Nothing, CType(Nothing, Date?), Stamp(detail, "deactivation", loaded)),
                                .InsertStfpID = data.SignedInStaffID, .InsertDt = loaded, .ModifyStfpID = data.SignedInStaffID, .ModifyDt = loaded}).ToArray()}
                    End Function).ToArray()})
            Next
            For Each code As XElement In root.Elements("code")
                data.Codes.Add(Tuple.Create(CInt(Text(code, "type")), Text(code, "cd"), Text(code, "dc"), Text(code, "active") <> "false"))
            Next
            For Each message As XElement In root.Elements("message")
                data.Messages(CInt(Text(message, "nr"))) = Text(message, "text")
            Next
            For Each parameter As XElement In root.Elements("parameter")
                data.Parameters(Text(parameter, "name")) = New SystemParameterController.Interface.BusinessEntities.cSystemParameter With {
                    .Name = Text(parameter, "name"), .PairMin = CType(parameter.Attribute("min"), Decimal?), .PairMax = CType(parameter.Attribute("max"), Decimal?),
                    .IntegerValue = CType(parameter.Attribute("integer"), Integer?), .CharacterValue = Text(parameter, "character")}
            Next
            For Each permission As XElement In root.Elements("permission")
                data.Permissions(Text(permission, "unit")) = Tuple.Create(Text(permission, "access") = "true", Text(permission, "edit") = "true")
            Next
            Return data
        End Function
    End Class
End Namespace
