''' <summary>
''' Works out whether each clock punch of a user is an entry or an exit, and which date it counts
''' for, by comparing it with that user's previous punch. ShiftElabHelper keeps one
''' UserShiftElabHelper per user ID, creating it on first use and loading its previous punch from
''' the database with the time of the first punch seen. Each SetShiftInfo call classifies the punch,
''' optionally writes direction and reference date back, and then makes it the previous punch. The
''' per-user state only moves forward, so a user's punches must be passed in time order.
''' </summary>
Public Class UserShiftElabHelper

    Public Sub New(UserID As Integer)
        pUserID = UserID
    End Sub

    Private pUserID As Integer

    Private pLastTimb As TimbInfo
    Public Sub LoadLastTimbFromDB(NextTimbDateTime As Date, Optional UseDM As Data.DataMaster = Nothing)
        pLastTimb = DB.GetUserLastAutoShiftTimb(pUserID, NextTimbDateTime, UseDM)
    End Sub

    Public Sub SetNextTimbShiftInfo(Timb As TimbInfo, Optional SaveToDB As Boolean = True, Optional UseDM As Data.DataMaster = Nothing)
        If pLastTimb IsNot Nothing Then
            Select Case pLastTimb.Direction
                Case TimbDirectionEnum.In

                    ' After an In, a gap longer than Config.ShiftMaxWorkHours starts a new shift.
                    ' With a limit of 12: In on Monday at 22:00, then a punch on Tuesday at 06:00,
                    ' gives 8 hours, so the punch is an Out with RefDate Monday. A night shift
                    ' therefore counts for the day it began.
                    If Timb.DateTime.Subtract(pLastTimb.DateTime).TotalHours > Config.ShiftMaxWorkHours Then
                        Timb.Direction = TimbDirectionEnum.In
                        Timb.RefDate = Timb.DateTime.Date
                    Else
                        Timb.Direction = TimbDirectionEnum.Out
                        Timb.RefDate = pLastTimb.DateTime.Date
                    End If
                Case TimbDirectionEnum.Out, TimbDirectionEnum.NotSet
                    Timb.Direction = TimbDirectionEnum.In
                    Timb.RefDate = Timb.DateTime.Date
                Case Else
                    ' Any direction value besides In, Out and NotSet is rejected rather than
                    ' guessed.
                    Throw New ArgumentOutOfRangeException("LastTimb.Direction = " & pLastTimb.Direction & " not valid")
            End Select
        Else
            Timb.Direction = TimbDirectionEnum.In
            Timb.RefDate = Timb.DateTime.Date
        End If

        If SaveToDB Then
            DB.UpdateTimb(Timb.ID, Timb.Direction, Timb.RefDate, UseDM)
        End If

        ' The state is updated even when SaveToDB is False, so the next punch is always compared
        ' with this one.
        pLastTimb = Timb

    End Sub
    Public ReadOnly Property UserID As Integer
        Get
            Return pUserID
        End Get
    End Property
End Class
Public Class ShiftElabHelper

    ''' <summary>
    ''' The cache lives as long as this helper, so the database is read at most once per user.
    ''' </summary>
    Private UserShiftElab As New Dictionary(Of Integer, UserShiftElabHelper)

    Public Function GetByUserID(UserID As Integer, CurrentTimbDateTime As Date, Optional UseDM As Data.DataMaster = Nothing) As UserShiftElabHelper
        Dim shelper As UserShiftElabHelper = Nothing
        ' For a user already cached, CurrentTimbDateTime and UseDM are ignored and the in-memory
        ' last punch is used.
        If Not UserShiftElab.TryGetValue(UserID, shelper) Then
            shelper = New UserShiftElabHelper(UserID)
            shelper.LoadLastTimbFromDB(CurrentTimbDateTime, UseDM)
            UserShiftElab.Add(UserID, shelper)
        End If
        Return shelper
    End Function

    Public Sub SetShiftInfo(Timb As TimbInfo, Optional SaveToDB As Boolean = True, Optional UseDM As Data.DataMaster = Nothing)
        GetByUserID(Timb.UserID, Timb.DateTime, UseDM).SetNextTimbShiftInfo(Timb, SaveToDB, UseDM)
    End Sub


End Class
