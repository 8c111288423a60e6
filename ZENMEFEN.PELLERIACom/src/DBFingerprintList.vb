''' <summary>
''' Keyed collection of one user's fingerprints indexed by ID, whose Changed flag is raised by every
''' insert, remove, replace or clear. Unsaved items get negative temporary IDs from GetNewTempID, so
''' they stay apart from positive database keys. NewFingerIndex hands out the first free finger slot
''' from 0 to 9. Equality against a terminal FingerprintsList matches entries by finger index in
''' both directions, and Clone copies each item along with the flag.
''' </summary>
Public Class DBFingerprintList
  Inherits ObjectModel.KeyedCollection(Of Integer, DBFingerprintInfo)
  Implements ICloneable

  ''' <summary>
  ''' Set by each mutation override below and never reset inside this class.
  ''' </summary>
  Public Changed As Boolean = False

  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As DBFingerprintInfo)
    MyBase.InsertItem(index, item)
    Changed = True
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    MyBase.RemoveItem(index)
    Changed = True
  End Sub

  Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As DBFingerprintInfo)
    MyBase.SetItem(index, item)
    Changed = True
  End Sub

  Protected Overrides Sub ClearItems()
    MyBase.ClearItems()
    Changed = True
  End Sub

  ''' <summary>
  ''' Returns one below the smallest ID, starting from 0. With IDs 5, -1 and -3 it returns -4, and
  ''' an empty list gives -1; positive IDs never change the result.
  ''' </summary>
  Public Function GetNewTempID() As Integer
    Dim ID As Integer = 0
    For Each FP In Me
      If FP.ID < ID Then
        ID = FP.ID
      End If
    Next
    Return ID - 1
  End Function

  Public Overloads Function Add(ByVal User As DBUserInfo, ByVal Fingerprint As Byte()) As DBFingerprintInfo
    Dim FP As New DBFingerprintInfo(User)
    FP.FingerIndex = NewFingerIndex
    ' -1 means all ten finger slots are taken.
    If FP.FingerIndex = -1 Then
      Throw New ApplicationException("Non è possibile aggiungere altre impronte all'utente " & User.Name & " " & User.Surname)
    End If
    FP.Fingerprint = Fingerprint
    FP.User = User
    FP.ID = GetNewTempID()
    MyBase.Add(FP)
    Return FP
  End Function

  Public Overloads Sub Add(ByVal User As DBUserInfo, ByVal Fingerprints As ZENMEFEN.ZLib.FingerprintsList)
    ' Each item keeps the terminal's finger index and holds the same template array. Its ID is
    ' nonzero, so Add(Item) keeps it, and duplicate finger indexes are not checked.
    For Each FP In Fingerprints
      Dim DBFP As New DBFingerprintInfo(User)
      DBFP.FingerIndex = FP.FingerprintIndex
      DBFP.Fingerprint = FP.Template
      DBFP.ID = GetNewTempID()
      Me.Add(DBFP)
    Next
  End Sub

  Public Overloads Sub Add(ByVal Item As DBFingerprintInfo)
    ' An ID of 0 counts as unassigned. A repeated nonzero ID makes the keyed collection throw
    ' ArgumentException.
    If Item.ID = 0 Then
      Item.ID = GetNewTempID()
    End If
    MyBase.Add(Item)
  End Sub

  Public ReadOnly Property NewFingerIndex() As Integer
    Get
      ' There are ten slots for finger indexes 0 to 9, and indexes outside that range are ignored.
      ' If fingers 0, 1 and 3 are used the result is 2.
      Dim UsedFingers(9) As Boolean
      For Each X In Me
        If X.FingerIndex >= 0 AndAlso X.FingerIndex < UsedFingers.Length Then UsedFingers(X.FingerIndex) = True
      Next
      For I As Integer = 0 To UsedFingers.Length - 1
        If Not UsedFingers(I) Then Return I
      Next
      Return -1
    End Get
  End Property

  Protected Overrides Function GetKeyForItem(ByVal item As DBFingerprintInfo) As Integer
    Return item.ID
  End Function

  Public Shared Operator =(ByVal FPL1 As DBFingerprintList, ByVal FPL2 As ZENMEFEN.ZLib.FingerprintsList) As Boolean
    If FPL1 Is Nothing And FPL2 IsNot Nothing OrElse
       FPL1 IsNot Nothing And FPL2 Is Nothing Then
      Return False
    End If
    If FPL1 Is Nothing AndAlso FPL2 Is Nothing Then Return False
    ' Counts must match first. Then each terminal entry needs an entry here with the same index
    ' and equal bytes, and the second loop checks the reverse direction. When an index repeats,
    ' the last match found is the one compared.
    If FPL2.Count <> FPL1.Count Then Return False
    For Each FP2 In FPL2
      Dim F1 As DBFingerprintInfo = Nothing
      For Each FP1 In FPL1
        If FP1.FingerIndex = FP2.FingerprintIndex Then F1 = FP1
      Next
      If F1 Is Nothing Then Return False
      If Not AreArrayEqual(F1.Fingerprint, FP2.Template) Then Return False
    Next
    For Each FP1 In FPL1
      Dim FP2 As ZENMEFEN.ZLib.FingerprintInfo = Nothing
      For Each F2 In FPL2
        If F2.FingerprintIndex = FP1.FingerIndex Then FP2 = F2
      Next
      If FP2 Is Nothing Then Return False
      If Not AreArrayEqual(FP2.Template, FP1.Fingerprint) Then Return False
    Next
    Return True
  End Operator

  Public Shared Operator <>(ByVal List1 As DBFingerprintList, ByVal List2 As ZENMEFEN.ZLib.FingerprintsList) As Boolean
    Return Not List1 = List2
  End Operator

  ''' <summary>
  ''' Items are added through Add(Item), so their existing IDs are kept. The clones still point at
  ''' the original user until DBUserInfo.Clone repoints them.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim ris As New DBFingerprintList
    For Each X In Me
      ris.Add(DirectCast(X.Clone, DBFingerprintInfo))
    Next
    ris.Changed = Changed
    Return ris
  End Function
End Class
