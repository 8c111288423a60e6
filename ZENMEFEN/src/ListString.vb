''' <summary>
''' ListString e' uma classe usada para facilitar a concatenação de vários Strings, 
''' permitindo que os diversos elementos de um List(Of String) possam ser representados 
''' em uma string única.
''' 
''' Não é necessário "contar" os elementos do List(Of String) e não é necessário controlar os
''' separadores.
''' </summary>
''' <remarks>ListString é útil para esta situação porque "String" em .NET
''' é imutável, ou seja, qualquer operação de concatenação
''' cria uma nova instância de string.
''' Como no caso de List(Of String), várias strings podem ser concatenadas
''' em um único loop (de List(Of String)), esta classe torna este trabalho mais
''' fácil e eficaz.</remarks>
Public Class ListString
    Protected mSeparator As String = ", "
    ''' <summary>
    ''' Nothing marks "no override pending", so setting NextSeparator to Nothing cancels one.
    ''' </summary>
    Protected mNextSeparator As String = Nothing
    Protected mText As New System.Text.StringBuilder

    ''' <summary>
    ''' This is only called once text exists, so a one-time separator set before the first item
    ''' stays pending until the second.
    ''' </summary>
    Protected Sub AddSeparator()
        If mNextSeparator Is Nothing Then
            mText.Append(mSeparator)
        Else
            mText.Append(mNextSeparator)
            ' Clearing here is what limits the override to a single use.
            mNextSeparator = Nothing
        End If
    End Sub

    Public Sub New()

    End Sub

    Public Sub New(ByVal Separator As String)
        mSeparator = Separator
    End Sub

    Public Property Separator() As String
        'O separador pode variar (a mudança vale a partir da próxima adição)
        Get
            Return mSeparator
        End Get
        Set(ByVal value As String)
            mSeparator = value
        End Set
    End Property

    Public Property NextSeparator() As String
        'Este separador será usado apenas na próxima adição e depois volta a ser usado Separator.
        'Válido apenas para a "próxima" adição (Add, AddRange ou AddFormat).
        'Use String.Empty para não usar separador na próxima adição
        Get
            Return mNextSeparator
        End Get
        Set(ByVal value As String)
            mNextSeparator = value
        End Set
    End Property

    Public Sub Add(ByVal Str As String)
        ' The test is on accumulated text, not item count. Leading empty items add no separator,
        ' while an empty item after text still gives ", , ".
        If mText.Length > 0 Then AddSeparator()
        mText.Append(Str)
    End Sub

    Public Function AddFormat(ByVal Format As String, ByVal Arg0 As Object) As ListString
        If mText.Length > 0 Then AddSeparator()
        ' The separator is appended before formatting, so a FormatException leaves a trailing
        ' separator and spends the one-time separator.
        mText.AppendFormat(Format, Arg0)
        Return Me
    End Function

    Public Function AddFormat(ByVal Format As String, ByVal Arg0 As Object, ByVal Arg1 As Object) As ListString
        If mText.Length > 0 Then AddSeparator()
        mText.AppendFormat(Format, Arg0, Arg1)
        Return Me
    End Function

    Public Function AddFormat(ByVal Format As String, ByVal Arg0 As Object, ByVal Arg1 As Object, ByVal Arg2 As Object) As ListString
        If mText.Length > 0 Then AddSeparator()
        mText.AppendFormat(Format, Arg0, Arg1, Arg2)
        Return Me
    End Function

    Public Function AddFormat(ByVal Format As String, ByVal ParamArray Args() As Object) As ListString
        If mText.Length > 0 Then AddSeparator()
        mText.AppendFormat(Format, Args)
        Return Me
    End Function

    Public Sub AddRange(ByVal List As System.Collections.IList)
        'Agrupa os strings, separando-os com Separator
        Dim Item As Object

        For Each Item In List
            ' An item that is Nothing raises NullReferenceException after earlier items were
            ' already added.
            Me.Add(Item.ToString)
        Next
    End Sub

    Public Overrides Function ToString() As String
        Return mText.ToString
    End Function

End Class
