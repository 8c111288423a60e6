' Holds one stored fingerprint template for a user, built from a data row or inserted into the
' Fingerprints table, where the database assigns the key. The operators match it against a
' terminal fingerprint by finger index and template bytes. Clone copies the template bytes but
' keeps the same owning user reference.
Imports ZENMEFEN.Data

Public Class DBFingerprintInfo
  Implements ICloneable

  Public ID As Integer
  Public User As DBUserInfo
  Public FingerIndex As Integer
  Public Fingerprint As Byte()

  Public Sub New(ByVal User As DBUserInfo)
    Me.User = User
  End Sub

  ''' <summary>
  ''' Only the ID, FingerIndex and Data columns are read, so the caller passes the owning user.
  ''' </summary>
  Public Sub New(ByVal DR As DataRow, ByVal User As DBUserInfo)
    ID = DR("ID")
    FingerIndex = DR("FingerIndex")
    Fingerprint = DR("Data")
    Me.User = User
  End Sub

  Public Sub InsertIntoDB()
    ' The command is built for each insert and disposed when the insert ends.
    Dim cmd As IDbCommand = Nothing
    Try
      ' The trailing SELECT last_insert_rowid() returns the key of the new row, so ExecuteScalar
      ' yields the database ID that replaces any temporary negative ID. User must not be null,
      ' because User.ID is read.
      If cmd Is Nothing Then cmd = DM.CreateCommand("INSERT INTO Fingerprints(User, FingerIndex, Data) VALUES(@User, @FingerIndex, @Data); SELECT last_insert_rowid();", _
        DM.CreateParameter("@User", DbType.Int32, Nothing), _
        DM.CreateParameter("@FingerIndex", DbType.Int32, Nothing), _
        DM.CreateParameter("@Data", System.Data.DbType.Binary, Nothing))
      DataMaster.SetParameters(cmd, _
        New ParamValue("@User", User.ID), _
        New ParamValue("@FingerIndex", FingerIndex), _
        New ParamValue("@Data", Fingerprint))
      ID = DM.ExecuteScalar(cmd)
    Catch ex As Exception
      ' Any failure is rethrown wrapped with the finger index and the owner's name; the Finally
      ' still disposes the command.
      Throw New ApplicationException("Errore salvataggio impronta " & FingerIndex & " di " & If(User Is Nothing, "NULL", User.FullName), ex)
    Finally
      If cmd IsNot Nothing Then cmd.Dispose()
    End Try
  End Sub

  Public Shared Operator =(ByVal Obj1 As DBFingerprintInfo, ByVal Obj2 As ZENMEFEN.ZLib.FingerprintInfo) As Boolean
    ' Neither operand is checked for null. Both the finger index and every template byte must
    ' match.
    Return Obj1.FingerIndex = Obj2.FingerprintIndex AndAlso AreArrayEqual(Obj1.Fingerprint, Obj2.Template)
  End Operator

  Public Shared Operator <>(ByVal Obj1 As DBFingerprintInfo, ByVal Obj2 As ZENMEFEN.ZLib.FingerprintInfo) As Boolean
    Return Not Obj1 = Obj2
  End Operator

  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim res As DBFingerprintInfo = New DBFingerprintInfo(User)
    res.ID = ID
    res.FingerIndex = FingerIndex
    ' ReDim allocates a new array of the same length, so the clone does not share template bytes;
    ' Fingerprint must not be null. The user reference is shared, and DBUserInfo.Clone repoints
    ' it.
    ReDim res.Fingerprint(Fingerprint.Length - 1)
    Array.Copy(Fingerprint, res.Fingerprint, res.Fingerprint.Length)
    Return res
  End Function
End Class
