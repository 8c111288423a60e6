Imports ZENMEFEN.Config

Public Class FileConfigInfo
    Inherits INIFilePermanentMemory

    ''' <summary>
    ''' Keys are the entry names in the settings file, so renaming one loses the stored value.
    ''' </summary>
    Private Const UniqueIDKey = "UniqueID"
    Private Const VoteStatusKey As String = "VoteStatus"
    Private Const VoteStarsKey As String = "VoteStars"
    Private Const VoteTextKey As String = "VoteText"
    Private Const LastVoteDateKey = "LastVoteDate"
    Private Const AmazonVoteClickedKey As String = "AmazonVoteClicked" 'se impostato a TRUE, la prossima volta delle varie non verrà sollecitato un voto su Amazon utilizzando il link diretto

    Public Enum AmazonVoteEnum
        NotYetAsked
        Voted
        DontWantToVote
    End Enum

    Public Sub New()
        MyBase.New(Config.DocumentsFolderPath, PermanentMemoryPriority.Performance)
    End Sub

    Protected Overrides Sub OnConfigItemsInit()
        ' The empty default is what makes UniqueID generate a new id on first read.
        MyBase.AddItem(UniqueIDKey, ItemInfo.ValueTypeEnum.String, "")
        ' Status is kept as the enum name, so reordering the enum does not change stored values.
        MyBase.AddItem(VoteStatusKey, ItemInfo.ValueTypeEnum.String, AmazonVoteEnum.NotYetAsked.ToString)
        MyBase.AddItem(VoteStarsKey, ItemInfo.ValueTypeEnum.Integer, 0)
        MyBase.AddItem(VoteTextKey, ItemInfo.ValueTypeEnum.String, "")
        MyBase.AddItem(LastVoteDateKey, ItemInfo.ValueTypeEnum.DateTime, Date.MinValue)
        MyBase.AddItem(AmazonVoteClickedKey, ItemInfo.ValueTypeEnum.Boolean, False)
    End Sub

    Public ReadOnly Property UniqueID As String
        Get
            Dim Res As String = Items(UniqueIDKey).StringValue
            ' The id is created on the first read and written back, so later reads return the same
            ' GUID.
            If Res = "" Then
                Res = System.Guid.NewGuid.ToString
                Items(UniqueIDKey).StringValue = Res
            End If
            Return Res
        End Get
    End Property

    Public Property VoteStatus As AmazonVoteEnum
        Get
            ' Enum.Parse is case-sensitive and throws if the stored text is empty or not a member
            ' name.
            Return CType([Enum].Parse(GetType(AmazonVoteEnum), Items(VoteStatusKey).StringValue), AmazonVoteEnum)
        End Get
        Set(ByVal value As AmazonVoteEnum)
            Items(VoteStatusKey).StringValue = value.ToString
        End Set
    End Property

    Public Property VoteStars As Byte
        Get
            Return Items(VoteStarsKey).ByteValue
        End Get
        Set(ByVal value As Byte)
            Items(VoteStarsKey).ByteValue = value
        End Set
    End Property

    ''' <summary>
    ''' CR and LF are kept as the markers [0D] and [0A], e.g. "a" &amp; vbCrLf &amp; "b" becomes
    ''' "a[0D][0A]b".
    ''' </summary>
    Public Property VoteText As String
        Get
            'Gli uniche due caratteri che devono essere disponibili nelle stringhe sono: simul, CrLf, che in forma ASCII "visuale" sarà [0D][0A]
            Return Items(VoteTextKey).StringValue.Replace("[0D]", vbCr).Replace("[0A]", vbLf)
        End Get
        Set(ByVal value As String)
            'Gli uniche due caratteri che devono essere disponibili nelle stringhe sono: simul, CrLf, che in forma ASCII "visuale" sarà [0D][0A]
            Items(VoteTextKey).StringValue = value.Replace(vbLf, "[0A]").Replace(vbCr, "[0D]")
        End Set
    End Property

    Public Property LastVoteDate As Date
        Get
            Return Items(LastVoteDateKey).DateValue
        End Get
        Set(value As Date)
            Items(LastVoteDateKey).DateValue = value
        End Set
    End Property

    ''' <summary>
    ''' When True, the direct store link is not offered again.
    ''' </summary>
    Public Property AmazonVoteClicked As Boolean
        Get
            Return Items(AmazonVoteClickedKey).BooleanValue
        End Get
        Set(value As Boolean)
            Items(AmazonVoteClickedKey).BooleanValue = Value
        End Set
    End Property

End Class
