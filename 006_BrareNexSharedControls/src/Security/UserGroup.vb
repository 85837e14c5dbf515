' Models a user group and a user identity loaded from database rows, both keeping role IDs in a
' list used by IsInRole. UserGroup.LoadData reads the group ID, name and group role rows.
' UserIdentity resets all fields through Clear, reads its own columns, then calls the base
' LoadData for group data. Its three-argument LoadData then adds the user's own roles, so Roles
' ends up as the union of group and user roles without repeats.
Namespace Security

    ''' <summary>
    ''' Stores the data for a user group.
    ''' </summary>
    <Serializable()> Public Class UserGroup

        Public UserGroupID As Short

        Public GroupName As String
        ''' <summary>
        ''' Protected so UserIdentity's Clear can replace the list directly.
        ''' </summary>
        Protected _Roles As List(Of Integer)

        Public Property Roles As List(Of Integer)
            Get
                Return _Roles
            End Get
            Set(ByVal value As List(Of Integer))
                _Roles = value
            End Set
        End Property

        Public Sub New(Optional ByVal ID As Short = -1,
                       Optional ByVal GroupName As String = "")
            UserGroupID = ID
            Me.GroupName = GroupName
            _Roles = New List(Of Integer)
        End Sub

        Public Sub New(ByVal Row As System.Data.DataRow,
                       Optional ByVal Roles As DataTable = Nothing)
            LoadData(Row, Roles)
        End Sub

        Public Overridable Sub LoadData(ByVal Row As DataRow,
                                        Optional ByVal GroupRoles As DataTable = Nothing)
            ' Roles is rebuilt on each load, so roles from an earlier load do not carry over.
            _Roles = New List(Of Integer)
            ' When UserGroupID is DBNull, the ID and group name keep whatever values they had
            ' before the call, and only the roles are loaded.
            If IsDBNull(Row("UserGroupID")) = False Then
                UserGroupID = CShort(Row("UserGroupID"))
                GroupName = Row("UserGroup").ToString
            End If
            If GroupRoles IsNot Nothing Then
                For idx As Integer = 0 To GroupRoles.Rows.Count - 1
                    Dim RoleID As Integer = CInt(GroupRoles.Rows(idx)("RoleID"))
                    ' Repeated RoleID rows are added once. Example: rows 3, 5, 3 give Roles [3,
                    ' 5].
                    If Roles.Contains(RoleID) = False Then Roles.Add(RoleID)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Checks the combined list, so for a UserIdentity a role counts whether it came through
        ''' the group or was granted to the user.
        ''' </summary>
        Public Overridable Function IsInRole(ByVal RoleID As Integer) As Boolean
            Return _Roles.Contains(RoleID)
        End Function


        Public Overrides Function ToString() As String
            Return GroupName
        End Function


    End Class


    ''' <summary>
    ''' Stores the data for a specific user.
    ''' </summary>
    <Serializable()> Public Class UserIdentity
        Inherits UserGroup
        Implements System.Security.Principal.IIdentity

        Public UserID As Integer
        Public FirstName As String
        Public LastName As String
        Public Username As String
        Public NTUsername As String
        Public Password As String
        Public Phone As String
        Public Cell As String
        Public Email As String
        Public IsActive As Boolean
        Public dtmLoggedIn As Libraries.DateTime_Nullable
        Public dtmLastLogin As Libraries.DateTime_Nullable

        Public Dashboard As DataSet

        Public Sub New(Optional ByVal ID As Integer = -1,
                       Optional ByVal mUsername As String = "")
            ' Clear runs after the base constructor has set group defaults and resets them to -1
            ' and "" along with all user fields.
            Clear()
            UserID = ID
            Me.Username = mUsername
        End Sub

        ''' <summary>
        ''' This constructor takes user roles before group roles, while the three-argument LoadData
        ''' takes group roles first, so the call swaps them.
        ''' </summary>
        Public Sub New(ByVal Row As System.Data.DataRow,
                       Optional ByVal UserRoles As DataTable = Nothing,
                       Optional ByVal GroupRoles As DataTable = Nothing)
            MyBase.New()
            LoadData(Row, GroupRoles, UserRoles)
        End Sub

        Public Overridable Sub Clear()
            UserID = -1
            Username = ""
            NTUsername = ""
            Password = ""
            FirstName = ""
            LastName = ""
            Phone = ""
            Cell = ""
            Email = ""
            IsActive = True
            dtmLoggedIn = DBNull.Value
            dtmLastLogin = DBNull.Value
            UserGroupID = -1
            GroupName = ""
            _Roles = New List(Of Integer)
            _UserRoles = New List(Of Integer)
            Dashboard = Nothing
        End Sub

        Public Overloads Overrides Sub LoadData(ByVal Row As DataRow,
                                                Optional ByVal GroupRoles As DataTable = Nothing)
            ' Clearing first means no field keeps a value from an earlier load. The base call at
            ' the end reads group ID, name and group roles from the same row.
            Clear()
            UserID = CInt(Row("UserID"))
            Username = Row("Username").ToString
            NTUsername = Row("NTUsername").ToString
            Password = Row("Password").ToString
            FirstName = Row("FirstName").ToString
            LastName = Row("LastName").ToString
            Phone = Row("Phone").ToString
            Cell = Row("Cell").ToString
            Email = Row("Email").ToString
            ' Val turns the column value into a number before CBool, so 0 means inactive and any
            ' other number means active.
            IsActive = CBool(Val(Row("IsActive")))
            dtmLoggedIn.SetValue(Row("dtmLoggedIn"))
            dtmLastLogin.SetValue(Row("dtmLastLogin"))
            MyBase.LoadData(Row, GroupRoles)
        End Sub
        Public Overridable Overloads Sub LoadData(ByVal Row As System.Data.DataRow,
                                                  ByVal GroupRoles As DataTable,
                                                  ByVal UserRoles As DataTable)
            ' The two-argument overload clears the object and rebuilds Roles, so user roles have
            ' to be added after it or they would be wiped.
            LoadData(Row, GroupRoles)
            If UserRoles IsNot Nothing Then
                For idx As Integer = 0 To UserRoles.Rows.Count - 1
                    Dim RoleID As Integer = CInt(UserRoles.Rows(idx)("RoleID"))
                    ' UserRoles keeps each row as read, but Roles gets a RoleID only if no group
                    ' role or earlier row supplied it. Example: group roles 1, 2 and user roles 2,
                    ' 4 give Roles [1, 2, 4] and UserRoles [2, 4].
                    _UserRoles.Add(RoleID)
                    If Roles.Contains(RoleID) = False Then Roles.Add(RoleID)
                Next
            End If
        End Sub

        Private _UserRoles As List(Of Integer)
        Public Property UserRoles As List(Of Integer)
            Get
                Return _UserRoles
            End Get
            Set(ByVal value As List(Of Integer))
                _UserRoles = value
            End Set
        End Property


#Region "IIdentity Interface"

        Public Overridable ReadOnly Property AuthenticationType() As String Implements System.Security.Principal.IIdentity.AuthenticationType
            Get
                Return "Standard"
            End Get
        End Property

        Public ReadOnly Property IsAuthenticated() As Boolean Implements System.Security.Principal.IIdentity.IsAuthenticated
            Get
                ' Returns True for every instance, however it was built or loaded.
                Return True
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements System.Security.Principal.IIdentity.Name
            Get
                ' Joins the names with one space, so a user with empty first and last names gets a
                ' single space as Name and as ToString.
                Return FirstName & " " & LastName
            End Get
        End Property

#End Region ' IIdentity Interface

        Public Overrides Function ToString() As String
            Return Name
        End Function


    End Class

End Namespace
