''' <summary>
''' A loading splash that doubles as the about box, driven from worker threads through public
''' wrappers that re-run themselves on the UI thread. Most wrappers use BeginInvoke and return at
''' once; AsyncMessageBox and AsyncDBUpgradeStart use Invoke, so they block the caller and return
''' the UI-thread result. SetContents picks loading or about mode. In loading mode a timer animates
''' the version label from its Tag. Closing the form stops that timer and sets MainFrm's
''' LoadingState to WaitingTimerLoad.
''' </summary>
Public Class AboutBox

    Private Sub AboutBox_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stopping the timer first keeps Tick from writing to the label once the form is closing.
        LoadingAnimTimer.Enabled = False
        If MainFrm IsNot Nothing Then MainFrm.LoadingState = MainForm.LoadingStateEnum.WaitingTimerLoad
    End Sub

    Private Sub AboutBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Scales the background image by the program's UI scale factor (UI.GetScaleFactor).
        Dim imageSize As Size = New Size(Me.BackgroundImage.Size.Width * UI.GetScaleFactor(Me), Me.BackgroundImage.Size.Height * UI.GetScaleFactor(Me))
        ' The gap between outer size and client size is the border and title bar. Adding it back
        ' makes the client area match the scaled image: a 400x300 image at scale 1.5 gives
        ' 600x450, and a 16x39 frame makes the form 616x489.
        Dim switchSize As Size = New Size(Me.Size.Width - Me.ClientSize.Width, Me.Size.Height - Me.ClientSize.Height)
        ' The form stays hidden after Load; SetVisible(True) shows it.
        Me.Visible = False
        Me.Size = New Size(imageSize.Width + switchSize.Width, imageSize.Height + switchSize.Height)
    End Sub

    ''' <summary>
    ''' The delegate instance is created once and reused for every cross-thread call.
    ''' </summary>
    Private SetContentsMarshaller As New SetContentsDelegate(AddressOf SetContents)
    Private Delegate Sub SetContentsDelegate(IsLoading As Boolean)
    ''' <summary>Inizializza il dialogo facendo visualizzare l'informazione del caricamento in corso del programma</summary>
    Public Sub SetContents(IsLoading As Boolean)
        If Me.InvokeRequired Then
            ' BeginInvoke queues the call on the UI thread and returns at once, so the calling
            ' thread does not wait for the labels to update.
            Me.BeginInvoke(SetContentsMarshaller, IsLoading)
        Else
            Dim cDI As New IO.DirectoryInfo(My.Application.Info.DirectoryPath)
            Me.Text = Custom.SoftwareName & If(IsLoading, " - " & My.Resources.Lang.Loading.ToLower & "...", " - " & My.Resources.Lang.InfoOn.ToLower)
            If IsLoading Then
                VersionLabel.Text = My.Resources.Lang.Loading.ToUpper & "...."
                ' Tag keeps the bare text without dots, so LoadingAnimTimer_Tick can append each
                ' animation frame to it.
                VersionLabel.Tag = My.Resources.Lang.Loading.ToUpper
                LoadingAnimTimer.Enabled = True
                ' Removing the control box keeps the user from closing the dialog through the
                ' title bar while loading runs.
                Me.ControlBox = False
            Else
                VersionLabel.Text = String.Format(My.Resources.Lang.VerFormat, My.Application.Info.Version.ToString)
            End If
            SoftwareNameLinkLabel.Text = Custom.SoftwareName
            SoftwareTitleLinkLabel.Text = Custom.SoftwareTitle
            ' The QR image is shown only when a file name is configured and that file exists;
            ' otherwise the picture box is hidden.
            If Custom.AboutQRCodeFilename <> "" AndAlso IO.File.Exists(Custom.AboutQRCodeFilename) Then
                QRCodePictureBox.Image = Drawing.Image.FromFile(Custom.AboutQRCodeFilename)
                QRCodePictureBox.Visible = True
            Else
                QRCodePictureBox.Visible = False
            End If
            CompanyNameLinkLabel.Text = Custom.CompanyName
            ' The city label is placed after the name's text is assigned, so it sits 2 pixels past
            ' the name's right edge.
            CompanyCityLabel.Left = CompanyNameLinkLabel.Right + 2
            CompanyCityLabel.Text = Custom.CompanyCity
        End If
    End Sub

    Public Sub SetVisible(Visible As Boolean)
        If Me.InvokeRequired Then
            ' Same pattern as SetContents: queued on the UI thread without waiting.
            Me.BeginInvoke(SetVisibleMarshaller, Visible)
        Else
            Me.Visible = Visible
        End If
    End Sub
    Private SetVisibleMarshaller As New SetVisibleDelegate(AddressOf SetVisible)
    Private Delegate Sub SetVisibleDelegate(Visible As Boolean)

    Private SendToBackMarshaller As New SendToBackDelegate(AddressOf [SendToBack])
    ''' <summary>
    ''' Overloads hides the base method, so callers on any thread can call it; the base SendToBack
    ''' runs only on the UI thread.
    ''' </summary>
    Public Overloads Sub [SendToBack]()
        If Me.InvokeRequired Then
            Me.BeginInvoke(SendToBackMarshaller)
        Else
            MyBase.SendToBack()
        End If
    End Sub
    Private Delegate Sub SendToBackDelegate()

    Private BringToFrontMarshaller As New SendToBackDelegate(AddressOf [BringToFront])
    Public Overloads Sub [BringToFront]()
        If Me.InvokeRequired Then
            Me.BeginInvoke(BringToFrontMarshaller)
        Else
            MyBase.BringToFront()
        End If
    End Sub
    Private Delegate Sub BringToFrontDelegate()

    Private CloseMarshaller As New CloseDelegate(AddressOf [Close])
    ''' <summary>
    ''' From a worker thread the close is only queued, so FormClosed runs later on the UI thread.
    ''' </summary>
    Public Overloads Sub [Close]()
        If Me.InvokeRequired Then
            Me.BeginInvoke(CloseMarshaller)
        Else
            MyBase.Close()
        End If
    End Sub
    Private Delegate Sub CloseDelegate()

    Private Sub SoftwareNameLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles SoftwareNameLinkLabel.LinkClicked
        ' Both software labels pass the same configured URL to Process.Start.
        System.Diagnostics.Process.Start(Custom.SoftwareURL)
    End Sub

    Private Sub SoftwareTitleLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles SoftwareTitleLinkLabel.LinkClicked
        System.Diagnostics.Process.Start(Custom.SoftwareURL)
    End Sub

    Private Sub CompanyNameLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles CompanyNameLinkLabel.LinkClicked
        System.Diagnostics.Process.Start(Custom.CompanyURL)
    End Sub

    Private Sub LoadingAnimTimer_Tick(sender As Object, e As EventArgs) Handles LoadingAnimTimer.Tick
        ' Static keeps the frame array and the index between ticks; the gap in the dots moves one
        ' place per tick across five frames.
        Static Anim() As String = {" ...", ". ..", ".. .", "... ", "...."}
        Static i As Integer = 0
        VersionLabel.Text = VersionLabel.Tag & Anim(i)
        i += 1
        ' The index wraps after the fifth frame so the animation repeats.
        If i >= Anim.Length Then i = 0
    End Sub

    Private AsyncMessageBoxMarshaller As New AsyncMessageBoxDelegate(AddressOf AsyncMessageBox)
    Private Delegate Function AsyncMessageBoxDelegate(Text As String, Title As String, Buttons As MessageBoxButtons, Icon As MessageBoxIcon, DefaultButton As MessageBoxDefaultButton) As DialogResult
    Public Function AsyncMessageBox(Text As String, Title As String, Optional Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional Icon As MessageBoxIcon = MessageBoxIcon.Asterisk, Optional DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        If Me.InvokeRequired Then
            ' Invoke is used instead of BeginInvoke because the caller needs the DialogResult; the
            ' calling thread blocks until the user answers.
            Return Me.Invoke(AsyncMessageBoxMarshaller, Text, Title, Buttons, Icon, DefaultButton)
        Else
            ' Passing Me as owner ties the message box to this dialog.
            Return MessageBox.Show(Me, Text, Title, Buttons, Icon, DefaultButton)
        End If
    End Function

    Private AsyncDBUpgradeStartMarshaller As New AsyncDBUpgradeStartDelegate(AddressOf AsyncDBUpgradeStart)
    Private Delegate Function AsyncDBUpgradeStartDelegate(DBUpgr As ZENMEFEN.Data.DBUpgrade) As Boolean
    Public Function AsyncDBUpgradeStart(DBUpgr As ZENMEFEN.Data.DBUpgrade) As Boolean
        If Me.InvokeRequired Then
            Return Me.Invoke(AsyncDBUpgradeStartMarshaller, DBUpgr)
        Else
            ' The upgrade runs on the UI thread with this form as owner, atomic transactions and
            ' unspecified isolation; Start's Boolean is passed back to the caller.
            Return DBUpgr.Start(My.Resources.Lang.DBUpgradeDialog_Title, Data.DBUpgrade.TransactionsLevelEnum.Atomic, System.Data.IsolationLevel.Unspecified, Me)
        End If
    End Function

End Class
