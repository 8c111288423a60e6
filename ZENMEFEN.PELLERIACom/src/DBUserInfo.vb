''' <summary>
''' User record as kept in the database and kept in step with a terminal user. SetDataTo copies a
''' terminal user in, splitting the terminal name at its first space into surname then name and
''' replacing all fingerprints. Compare and the operators check the other direction by rebuilding
''' the terminal name as a truncated "Surname Name". Save hands the record to DB and keeps the
''' returned ID. The Perm properties read and write single bits of PermissionMask.
''' </summary>
Public Class DBUserInfo
  Implements ICloneable

  Public ID As Integer
  Public Active As Boolean
  Public Name As String
  Public Surname As String
  Public Code As String
  Public Password As String
  Public ExportCode As String
  Public RFID As ULong
  Public Type As ZENMEFEN.ZLib.UserPrivileges
  ''' <summary>
  ''' Each fingerprint item points back at its owning user.
  ''' </summary>
  Public Fingerprints As New DBFingerprintList
  Public Tag As Object

  Public EncryptedPassword As String
  Public PermissionMask As UInt32
  Public WebLastAccess As Date?
  Public WebLastAccessIP As String
  Public Group As UsersGroupInfo

  Public Shared Function GetFromDR(ByVal DR As DataRow, ByVal Groups As UsersGroupsList, Optional ByVal FingerprintsDRS As DataRow() = Nothing) As DBUserInfo
    Return DB.GetUserFromDR(DR, Groups, FingerprintsDRS)
  End Function

  Public Shared Function GetFromTermUser(ByVal User As ZENMEFEN.ZLib.UserInfo, ByVal ChangeNameOnlyIfDifferent As Boolean) As DBUserInfo
    Dim Res As New DBUserInfo
    SetDataTo(Res, User, ChangeNameOnlyIfDifferent)
    Return Res
  End Function

  Public Shared Sub SetDataTo(ByVal DBUser As DBUserInfo, ByVal User As ZENMEFEN.ZLib.UserInfo, ByVal ChangeNameOnlyIfDifferent As Boolean)
    ' With ChangeNameOnlyIfDifferent the stored name is kept when "Surname Name" starts with the
    ' terminal name, which allows for a terminal that holds a truncated name.
    If Not ChangeNameOnlyIfDifferent OrElse Not DBUser.CompareNameSurname(User.Name) Then
      Dim SpacePos As Integer = User.Name.IndexOf(" ")
      ' The space must be neither first nor last. "ALFA BETA" gives Surname "ALFA" and Name
      ' "BETA", while "ALFA" or " ALFA" becomes the Name with an empty Surname.
      If SpacePos > 0 AndAlso SpacePos < User.Name.Length - 1 Then
        DBUser.Surname = User.Name.Substring(0, SpacePos)
        DBUser.Name = User.Name.Substring(SpacePos + 1)
      Else
        DBUser.Name = User.Name
        DBUser.Surname = ""
      End If
    End If
    DBUser.Active = User.Valid
    DBUser.Code = User.Code
    ' An empty or null password is stored as Nothing, and Compare treats Nothing and "" as equal.
    If If(User.Password, "").Length = 0 Then
      DBUser.Password = Nothing
    Else
      DBUser.Password = User.Password
    End If
    DBUser.RFID = User.Card
    DBUser.Type = User.Privilege
    ' Clear and Add both set Changed on the list, and the new items receive negative temporary
    ' IDs.
    DBUser.Fingerprints.Clear()
    DBUser.Fingerprints.Add(DBUser, User.GetFingerprints())
  End Sub

  Public Sub ImportDataFrom(ByVal User As ZENMEFEN.ZLib.UserInfo, ByVal ChangeNameOnlyIfDifferent As Boolean)
    SetDataTo(Me, User, ChangeNameOnlyIfDifferent)
  End Sub

  Public Sub Save()
    Dim ID As Integer = DB.SaveUser(Me)
    ' SaveUser must return a positive ID; zero or a negative value raises an exception and leaves
    ' ID unchanged.
    If ID > 0 Then
      Me.ID = ID
    Else
      Throw New ApplicationException("L'utente " & Me.Name & " " & Me.Surname & " non è stato salvato correttamente")
    End If
  End Sub

  Public Overrides Function ToString() As String
    Return $"[{Code}] {Name} {Surname}"
  End Function

  Public Function CompareNameSurname(ByVal TermName As String) As Boolean
    ' This is a case-sensitive prefix match. A stored "ALFA BETA GAMMA" matches the terminal name
    ' "ALFA BETA".
    Return (Surname & " " & Name).Trim.StartsWith(TermName)
  End Function

  Private Shared Function GetTermName(ByVal Name As String, ByVal Surname As String, Optional ByVal NameMaxLen As Integer = 24) As String
    Dim ris As String = (Surname & " " & Name).Trim
    ' With the default of 24 characters, a longer "Surname Name" is cut to its first 24
    ' characters.
    If ris.Length > NameMaxLen Then ris = ris.Substring(0, NameMaxLen)
    Return ris
  End Function

  Public Shared Operator =(ByVal User As DBUserInfo, ByVal TermUser As ZENMEFEN.ZLib.UserInfo) As Boolean
    ' Fingerprints are compared too, and User must not be null.
    Return User.CompareTo(TermUser, True)
  End Operator

  Public Shared Operator <>(ByVal User As DBUserInfo, ByVal TermUser As ZENMEFEN.ZLib.UserInfo) As Boolean
    Return Not User.CompareTo(TermUser, True)
  End Operator

  Public Shared Function Compare(ByVal User As DBUserInfo, ByVal TermUser As ZENMEFEN.ZLib.UserInfo, ByVal CompareFingerprintsToo As Boolean, Optional ByVal NameMaxLen As Integer = 24) As Boolean
    ' The name must match exactly after truncation, unlike the prefix test in CompareNameSurname.
    ' The first differing field returns False.
    If GetTermName(User.Name, User.Surname, NameMaxLen) <> TermUser.Name Then Return False
    If User.Active <> TermUser.Valid Then Return False
    If User.Code <> TermUser.Code Then Return False
    If If(User.Password, "") <> If(TermUser.Password, "") Then Return False
    If User.RFID <> TermUser.Card Then Return False
    If User.Type <> TermUser.Privilege Then Return False
    If CompareFingerprintsToo Then
      Dim TFPL As ZENMEFEN.ZLib.FingerprintsList = TermUser.GetFingerprints()
      If User.Fingerprints <> TFPL Then Return False
    End If
    Return True
  End Function

  Public Function CompareTo(ByVal TermUser As ZENMEFEN.ZLib.UserInfo, ByVal CompareFingerprintsToo As Boolean, Optional ByVal NameMaxLen As Integer = 24) As Boolean
    Return Compare(Me, TermUser, CompareFingerprintsToo, NameMaxLen)
  End Function

  Public ReadOnly Property FullName() As String
    Get
      Return Name & " " & Surname
    End Get
  End Property

  Public Function GetExportCode() As String
    If ExportCode IsNot Nothing AndAlso ExportCode <> "" Then Return ExportCode
    Return Code
  End Function

  Public Function Clone() As Object Implements ICloneable.Clone
    Dim Res As New DBUserInfo
    Res.ID = ID
    Res.Active = Active
    Res.Name = Name
    Res.Surname = Surname
    Res.Code = Code
    Res.Password = Password
    Res.ExportCode = ExportCode
    Res.RFID = RFID
    Res.Type = Type
    ' The fingerprint list is cloned and each copy is repointed at Res, so the clone's items refer
    ' to the clone.
    Res.Fingerprints = Fingerprints.Clone
    For Each FP In Res.Fingerprints
      FP.User = Res
    Next
    Res.EncryptedPassword = EncryptedPassword
    Res.PermissionMask = PermissionMask
    Res.WebLastAccess = WebLastAccess
    Res.WebLastAccessIP = WebLastAccessIP
    Return Res
  End Function

  Public ReadOnly Property WebPasswordStatus() As WebPasswordStatusEnum
    Get
      If If(EncryptedPassword, "") = "" Then Return WebPasswordStatusEnum.NotSet
      ' A value starting with "{" counts as encrypted, and any other non-empty value counts as
      ' plain text.
      If EncryptedPassword.StartsWith("{") Then Return WebPasswordStatusEnum.Encrypted
      Return WebPasswordStatusEnum.PlainText
    End Get
  End Property

  Public Property Perms(ByVal Index As Integer) As Boolean
    Get
      ' Index selects a bit of PermissionMask; the named properties below use bits 0 to 3.
      Return GetBit(PermissionMask, Index)
    End Get
    Set(ByVal Value As Boolean)
      PermissionMask = SetBit(PermissionMask, Index, Value)
    End Set
  End Property

  Public Property PermAccess() As Boolean
    Get
      Return GetBit(PermissionMask, 0)
    End Get
    Set(ByVal Value As Boolean)
      PermissionMask = SetBit(PermissionMask, 0, Value)
    End Set
  End Property

  Public Property PermCartellino() As Boolean
    Get
      Return GetBit(PermissionMask, 1)
    End Get
    Set(ByVal Value As Boolean)
      PermissionMask = SetBit(PermissionMask, 1, Value)
    End Set
  End Property

  Public Property PermTimb() As Boolean
    Get
      Return GetBit(PermissionMask, 2)
    End Get
    Set(ByVal Value As Boolean)
      PermissionMask = SetBit(PermissionMask, 2, Value)
    End Set
  End Property

  Public Property PermPresenti() As Boolean
    Get
      Return GetBit(PermissionMask, 3)
    End Get
    Set(ByVal Value As Boolean)
      PermissionMask = SetBit(PermissionMask, 3, Value)
    End Set
  End Property

End Class
