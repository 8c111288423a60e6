Imports System.Text

<Obsolete("Use ZENMEFEN.Log.LogFile")> _
Public Class TextLog

    ' Inizio parte privata della classe
    Private pFileName As String
    ''' <summary>
    ''' Set to False to turn every write into a no-op.
    ''' </summary>
    Public Generate As Boolean = True

    Public Sub New(ByVal nFilename As String)
        MyBase.New()
        pFileName = nFilename
    End Sub

    Public ReadOnly Property Filename() As String
        Get
            Return pFileName
        End Get
    End Property

    ''' <summary>
    ''' Scrive una stringa nel file di log mettendo data e ora
    ''' </summary>
    ''' <param name="LogText">Descrizione dell'evento</param>
    ''' <remarks></remarks>
    Public Sub Write(ByVal LogText As String)
        If Generate Then
            Me.Write(LogText, True)
        End If
    End Sub

    ''' <summary>
    ''' Scrive sul file di log
    ''' </summary>
    ''' <param name="LogText">La stringa da scrivere sul file di log</param>
    ''' <param name="IncludeDateTime">TRUE per mettere anche data e ora, FALSE per non metterle</param>
    ''' <remarks></remarks>
    Public Sub Write(ByVal LogText As String, ByVal IncludeDateTime As Boolean)
        ' Each call opens, appends and closes the file, so nothing stays open between writes.
        ' FileMode.Append creates a missing file but not its folder.
        Dim sw As IO.StreamWriter

        If Generate Then
            ' Apro un nuovo stream
            sw = New IO.StreamWriter(New IO.FileStream(pFileName, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.Read))

            If IncludeDateTime Then
                sw.WriteLine(String.Format("{0:yyyy-MM-dd HH.mm.ss} - {1}", Now, LogText))
            Else
                sw.WriteLine(LogText)
            End If

            ' Scarico tutto il contenuto del buffer
            sw.Flush()
            ' Chiudo lo stream e lo libero
            sw.Close()

        End If

    End Sub

    Public Sub WriteMarker(ByVal MarkerText As String)
        ' Scrive un marker sul file di log
        Dim Temp As String

        If Generate Then
            ' Pads with dashes to 80 characters and centres the text. For example, "ABC" gives
            ' 75 dashes with " ABC " inserted at index 36, 80 characters in all. Text longer
            ' than 76 characters is written unchanged.
            If MarkerText.Length <= 76 Then
                ' Arrotonda il marker a 80 caratteri
                Temp = New String("-"c, 80 - MarkerText.Length - 2)
                ' Inserisce il testo al centro della stringa
                Temp = Temp.Insert(Temp.Length \ 2 - 1, " " & MarkerText & " ")
            Else
                Temp = MarkerText
            End If

            ' Scrive i dati sul file
            Write(Temp, False)

        End If
    End Sub

    ''' <summary>
    ''' The three writes each open the file separately, and only the first line carries the
    ''' timestamp.
    ''' </summary>
    Public Sub WriteException(ByVal TextPart As String, ByVal ex As Exception)
        Dim Output As StringBuilder = New StringBuilder

        If Generate Then
            Write(TextPart)
            WriteMarker("EXCEPTION DETAILS")
            Write(ex.ToString, False)
        End If

    End Sub

End Class
