''' ---------------------------------------------------------------------
''' <summary>
''' Classe di supporto per eseguire le ricerche e tokenizzazione su
''' stringhe (o tipicamente blocchi di testo).
''' Per esempio, supponiamo di avere il seguente testo all'interno di
''' un file HTML.
''' 
''' Articolo scritto il 
''' 15/10/2014.
'''  
''' Supponiamo di volere estrarre "15/10/2014".
''' 
''' In funzione dell'esempio proposto potremmo usare FindNextAfter così:
''' 
''' Dim Testo = <articolo>
'''                Articolo scritto il 
'''                15/10/2014
'''                </arcticolo>.Value
''' 
''' Dim SRC = New TextSearcher(Testo)
''' Dim data = SRC.FindNextAfter("Articolo scritto il").Trim().Substring(0, 10)
''' 
''' Estremamente utile anche nella ricerca all'interno di documenti HTML.
''' </summary>
''' ---------------------------------------------------------------------
Public Class TextSearcher

    Protected mText As String
    Protected mCurrentPosition As Integer = 0
    Protected mIgnoreCase As Boolean = True

    Public Sub New()

    End Sub

    Public Sub New(ByVal Text As String)
        Me.Text = Text
    End Sub

    Public Sub New(ByVal Text As String, ByVal IgnoreCase As Boolean)
        Me.Text = Text
        mIgnoreCase = IgnoreCase
    End Sub

    Public Property IgnoreCase() As Boolean
        Get
            Return mIgnoreCase
        End Get
        Set(ByVal value As Boolean)
            mIgnoreCase = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
            ' Assigning new text always restarts searching from the beginning.
            mCurrentPosition = 0
        End Set
    End Property

    Public Property CurrentPosition() As Integer
        Get
            Return mCurrentPosition
        End Get
        Set(ByVal value As Integer)
            mCurrentPosition = value
        End Set
    End Property

    Private ReadOnly Property StrComp() As StringComparison
        Get
            If (mIgnoreCase) Then
                Return StringComparison.OrdinalIgnoreCase
            Else
                Return StringComparison.Ordinal
            End If
        End Get
    End Property

    Public Function MoveCurrentPositionAfter(ByVal TextToSearch As String,
                                             ByVal StartFromCurrentPosition As Boolean) As Boolean
        Dim pos As Integer
        If (StartFromCurrentPosition) Then
            ' A position greater than the text length makes IndexOf throw
            ' ArgumentOutOfRangeException.
            pos = mText.IndexOf(TextToSearch, mCurrentPosition, StrComp)
        Else
            pos = mText.IndexOf(TextToSearch, StrComp)
        End If
        If (pos > -1) Then
            ' The position is set to the start of the match, not after it. A following search
            ' from CurrentPosition finds the same text again. When nothing is found, the
            ' position is unchanged.
            mCurrentPosition = pos
            Return True
        Else
            Return False
        End If
    End Function

    ''' ---------------------------------------------------------------------
    ''' <summary>
    ''' Ritorna il testo che si trova DOPO la stringa preamble.
    ''' Per esempio:
    ''' 
    ''' Text = "Articolo scritto in 15/10/2014"
    ''' 
    ''' FindNextAfter("Articolo scritto in") >> 15/10/2014.
    ''' </summary>
    ''' ---------------------------------------------------------------------
    Public Function FindNextAfter(ByVal Preamble As String) As String
        Dim pos As Integer = mText.IndexOf(Preamble, mCurrentPosition, StrComp)
        If (pos >= 0) Then
            pos = pos + Preamble.Length
            ' Text is returned only when at least two characters follow the preamble. For
            ' example, "Data: 5" with preamble "Data: " returns "". The position moves to just
            ' after the preamble, not past the returned text.
            If (pos < mText.Length - 1) Then
                mCurrentPosition = pos
                ' Everything to the end of the text is returned, trimmed.
                Return mText.Substring(pos).Trim
            End If
        End If
        Return ""
    End Function

    ''' ---------------------------------------------------------------------
    ''' <summary>
    ''' Individua all'interno della stringa Text che compete alla classe
    ''' la prima occorrenza di substring DOPO il valore definito come
    ''' currentposition: per esempio, supponiamo di voler isolare una sezione
    ''' di codice compresa tra due stringhe:
    ''' 
    ''' START string
    ''' {codice}
    ''' END string
    ''' </summary>
    ''' <param name="Preamble">Stringa che precede l'utile</param>
    ''' <param name="Postamble">Stringa che segue l'utile</param>
    ''' ---------------------------------------------------------------------
    Public Function FindNextBetween(ByVal Preamble As String,
                                  ByVal Postamble As String) As String

        If (mCurrentPosition < 0) Then
            Return ""
        End If

        Dim pos As Integer = mText.IndexOf(Preamble, mCurrentPosition, StrComp)
        If (pos >= 0) Then
            ' stringa trovata
            Dim length1 As Integer = pos + Preamble.Length
            Dim pos2 As Integer = mText.IndexOf(Postamble, length1, StrComp)
            If (pos2 >= 0) Then
                ' postamble trovato
                Dim length2 = pos2 - length1
                ' When the markers are adjacent, the result is "" and the position is
                ' unchanged, so repeated calls keep returning "".
                If (length2 > 0) Then
                    ' For example, Text "<b>x</b>" with "<b>" and "</b>" gives length1 = 3,
                    ' pos2 = 4 and length2 = 1. It returns "x" and moves the position to 8,
                    ' past the postamble.
                    mCurrentPosition = length1 + length2 + Postamble.Length
                    ' Trimming happens after the length check, so whitespace-only content
                    ' returns "" and still advances the position.
                    Return mText.Substring(length1, length2).Trim
                End If
            End If
        End If
        Return ""
    End Function


    Public Function FindNextBetween(ByVal Preamble As String,
                         ByVal Postamble As String,
                         ByVal NotValidIfContainsAnyOf As String
                        ) As String
        ' The loop skips candidates that are rejected or empty until one is accepted or a
        ' marker is no longer found.
        Do
            If (mCurrentPosition < 0) Then
                Return ""
            End If

            Dim pos As Integer = mText.IndexOf(Preamble, mCurrentPosition, StrComp)
            If (pos >= 0) Then
                ' stringa trovata
                Dim length1 As Integer = pos + Preamble.Length
                Dim pos2 As Integer = mText.IndexOf(Postamble, length1, StrComp)
                If (pos2 >= 0) Then
                    ' postamble trovato
                    Dim length2 = pos2 - length1
                    If (length2 > 0) Then

                        Dim Result As String = mText.Substring(length1, length2).Trim
                        ' A candidate is accepted only when this check returns False for the
                        ' trimmed result.
                        If (Not SHA.CheckStringChars(Result, NotValidIfContainsAnyOf)) Then
                            mCurrentPosition = length1 + length2 + Postamble.Length
                            Return Result
                        Else
                            ' A rejected candidate resumes the search just after its preamble.
                            ' A postamble can therefore be reached again as part of a later
                            ' match.
                            mCurrentPosition = length1
                        End If

                    Else
                        ' Empty content is skipped by moving past the postamble, which
                        ' prevents matching the same pair forever.
                        mCurrentPosition = pos2 + Postamble.Length
                    End If
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If

        Loop

        Return ""

    End Function

End Class
