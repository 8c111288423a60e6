' Shows the selected device's identity, firmware or last-contact time, MAC address and memory
' usage. When the selection changes, the panel either fills its fields from values the device
' object already holds, or, for non-push devices with auto-refresh on, queries the device live.
' The live query is posted through BeginInvoke, so it runs on the UI thread after the current
' handler returns. It connects, reads, fills the fields and disconnects in Finally. When stored
' data is shown for a refreshable device, a timer blinks the refresh hint a fixed number of times.
Imports ZENMEFEN.ZLib

Public Class TermInfoPanel

    ''' <summary>
    ''' Built once per panel, so RefreshTermInfo can post ShowInfo through BeginInvoke without
    ''' creating a new delegate on each refresh.
    ''' </summary>
    Private ShowInfoMarshaller As New ShowInfoDelegate(AddressOf ShowInfo)

    ''' <summary>
    ''' Never talks to the device; each field uses only a value the ZTerm reports as already
    ''' requested, and falls back to an empty string or a reset bar otherwise.
    ''' </summary>
    Public Sub InitWithStoredData()
        Dim Term As ZTerm = SelectedDevice
        If SelectedDevice IsNot Nothing AndAlso Term.ManufacturerRequested Then
            ManufacturerTextBox.Text = Term.Manufacturer(False)
        Else
            ManufacturerTextBox.Text = ""
        End If
        If SelectedDevice IsNot Nothing AndAlso Term.DeviceModelRequested Then
            ModelTextBox.Text = Term.DeviceModel(False)
        Else
            ModelTextBox.Text = ""
        End If
        If SelectedDevice IsNot Nothing AndAlso Term.SerialNumberRequested Then
            SerialNumberTextBox.Text = Term.SerialNumber
        Else
            SerialNumberTextBox.Text = ""
        End If
        ' Push devices reuse the firmware label and box to show the last contact time read from
        ' the Devices table.
        If SelectedDevice.Info.IsPush Then
            ' Date.MinValue is the fallback passed to ExecuteScalar, and the check below treats it
            ' as "never".
            Dim LastContact As Date = CDate(MainModule.DM.ExecuteScalar("SELECT LastOnline FROM Devices WHERE ID = " & SelectedDevice.Info.ID, Date.MinValue))
            FirmwareLabel.Text = My.Resources.Lang.LastContact
            If LastContact > Date.MinValue Then
                FirmwareTextBox.Text = FormatDateTimeAgo(LastContact) & " [" & LastContact.ToString & "]"
            Else
                FirmwareTextBox.Text = My.Resources.Lang.Never.ToLower
            End If
        Else
            FirmwareLabel.Text = My.Resources.Lang.Firmware & ":"
            If SelectedDevice IsNot Nothing AndAlso Term.FirmwareVerRequested Then
                FirmwareTextBox.Text = Term.FirmwareVer
            Else
                FirmwareTextBox.Text = ""
            End If
        End If
        ' Nothing means detection was never tried, while PhysicalAddress.None means it was tried
        ' and failed, so each case gets its own message.
        If Term.Info.MACAddress Is Nothing Then
            MACAddressTextBox.Text = My.Resources.Lang.MACAddressNeverDetected
        ElseIf Term.Info.MACAddress.Equals(System.Net.NetworkInformation.PhysicalAddress.None) Then
            MACAddressTextBox.Text = My.Resources.Lang.MACAddressFailedDetection
        Else
            MACAddressTextBox.Text = Term.Info.MACAddress.ToString
        End If
        If Term.MemoryStatusRequested Then
            Dim r As DeviceMemoryStatus = Term.MemoryStatus
            TimbsDetailLabel.Text = String.Format(My.Resources.Lang.PunchesInfoFormat, r.AttUsed, r.AttTotal)
            ' Maximum is set before Value, so a count above the old range, for example 250 used of
            ' 1000 after a maximum of 100, is accepted instead of being rejected by the progress
            ' bar.
            TimbsProgressBar.Maximum = r.AttTotal
            TimbsProgressBar.Value = r.AttUsed
            UsersDetailLabel.Text = String.Format(My.Resources.Lang.UsersInfoFormat, r.UsersUsed, r.UsersTotal)
            UsersProgressBar.Maximum = r.UsersTotal
            UsersProgressBar.Value = r.UsersUsed
        Else
            ' Value is reset before Maximum, so shrinking the range back to 100 never leaves a
            ' value above it.
            TimbsProgressBar.Value = 0
            TimbsProgressBar.Maximum = 100
            TimbsDetailLabel.Text = ""
            UsersProgressBar.Value = 0
            UsersProgressBar.Maximum = 100
            UsersDetailLabel.Text = ""
        End If
        Term = Nothing
        Me.Refresh()
    End Sub

    Private Sub TermInfoPanel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        UI.RegisterContainerControl(Me)
        UI.RegisterControl(WaitLabel, My.Resources.Clock64)
        UI.RegisterControl(RefreshButton, My.Resources.Refresh32)
        UI.ResizeComponents(FindForm)
        UI.CenterParent(WaitLabel)
        ' Calling the selection handler here fills the panel for a device that was already
        ' selected before the panel loaded.
        TermInfoPanel_SelectedDeviceChanged()
    End Sub

    Private Sub TermInfoPanel_SelectedDeviceChanged() Handles Me.SelectedDeviceChanged
        ' The refresh button and hint appear only for a selected non-push device, since push
        ' devices are shown from the database.
        Dim IsRefreshVisible As Boolean = SelectedDevice IsNot Nothing AndAlso Not SelectedDevice.Info.IsPush
        RefreshButton.Visible = IsRefreshVisible
        PressRefreshLabel.Visible = IsRefreshVisible
        If SelectedDevice Is Nothing Then
            MainFrm.ClearPanel()
        Else
            If Config.AutoRefreshTermInfo AndAlso Not SelectedDevice.Info.IsPush Then
                RefreshTermInfo()
            Else
                InitWithStoredData()
                If IsRefreshVisible Then
                    StartFlash()
                Else
                    StopFlash()
                End If
            End If
        End If
    End Sub

    Public Sub RefreshTermInfo()
        InitWithStoredData()
        If SelectedDevice IsNot Nothing AndAlso Not SelectedDevice.Info.IsPush Then
            If SelectedDevice.Info.Active Then
                Title = String.Format(My.Resources.Lang.DeviceInfoFormat, SelectedDevice.StandardName)
                ' Posting with BeginInvoke lets the caller return first, so the title set above
                ' can be painted before the slow device query starts.
                Me.BeginInvoke(ShowInfoMarshaller, New Object() {SelectedDevice})
            Else
                Title = My.Resources.Lang.DeviceNotReachable
            End If
        End If
    End Sub

    Private Delegate Sub ShowInfoDelegate(ByVal Term As ZTerm)
    Private Sub ShowInfo(ByVal Term As ZTerm)
        ' Stored values are shown first, so the fields are not blank if the connection below
        ' fails.
        InitWithStoredData()
        StopFlash()
        Try
            WaitLabel.Visible = True
            WaitLabel.Refresh()
            Term.Connect(0)
            ' The MAC lookup is retried only when none is known or the last attempt failed.
            If Term.Info.MACAddress Is Nothing OrElse Term.Info.MACAddress.Equals(System.Net.NetworkInformation.PhysicalAddress.None) Then
                Term.TryToGetAndSaveMacAddress(True, False)
            End If
            ManufacturerTextBox.Text = Term.Manufacturer(False)
            ModelTextBox.Text = Term.DeviceModel(False)
            SerialNumberTextBox.Text = Term.SerialNumber
            FirmwareTextBox.Text = Term.FirmwareVer
            If Term.Info.MACAddress Is Nothing Then
                MACAddressTextBox.Text = My.Resources.Lang.MACAddressNeverDetected
            ElseIf Term.Info.MACAddress.Equals(System.Net.NetworkInformation.PhysicalAddress.None) Then
                MACAddressTextBox.Text = My.Resources.Lang.MACAddressFailedDetection
            Else
                MACAddressTextBox.Text = Term.Info.MACAddress.ToString
            End If
            Dim MemoryStatus As DeviceMemoryStatus = Term.GetMemoryStatus()
            TimbsDetailLabel.Text = String.Format(My.Resources.Lang.PunchesInfoFormat, MemoryStatus.AttUsed, MemoryStatus.AttTotal)
            TimbsProgressBar.Maximum = MemoryStatus.AttTotal
            TimbsProgressBar.Value = MemoryStatus.AttUsed
            UsersDetailLabel.Text = String.Format(My.Resources.Lang.UsersInfoFormat, MemoryStatus.UsersUsed, MemoryStatus.UsersTotal)
            UsersProgressBar.Maximum = MemoryStatus.UsersTotal
            UsersProgressBar.Value = MemoryStatus.UsersUsed
        Catch ex As Exception
            ' On any error the fields keep whatever was already set, either stored values or those
            ' read before the failure.
            MainModule.ElabEx(ex, My.Resources.Lang.ErrorCommunicatingWihDevice)
        Finally
            ' Runs after success or failure, so the connection is always released and the wait
            ' label is always hidden.
            Term.Disconnect(False)
            WaitLabel.Visible = False
        End Try
    End Sub

    Private Sub RefreshButton_Click(sender As Object, e As EventArgs) Handles RefreshButton.Click
        RefreshTermInfo()
    End Sub

    Public Sub StartFlash()
        FlashTimer.Enabled = False
        ' Resetting the counter and the tag restarts a full blink sequence even if one was already
        ' running.
        FlashIndex = 0
        PressRefreshLabel.ForeColor = Color.FromArgb(192, 64, 0)
        PressRefreshLabel.Tag = Nothing
        PressRefreshLabel.Visible = True
        FlashTimer.Enabled = True
    End Sub


    Public Sub StopFlash()
        FlashTimer.Enabled = False
        FlashIndex = 0
        PressRefreshLabel.ForeColor = Color.FromArgb(192, 64, 0)
        PressRefreshLabel.Tag = Nothing
        PressRefreshLabel.Visible = False
    End Sub

    Dim FlashIndex As Integer = 0
    Private Const FlashCount As Integer = 10
    Private Sub FlashTimer_Tick(sender As Object, e As EventArgs) Handles FlashTimer.Tick
        ' The Tag acts as the blink phase. Nothing means the label is showing, so this tick hides
        ' it by painting it in the panel's back colour. "F" means it is hidden, so this tick
        ' restores the orange colour.
        PressRefreshLabel.ForeColor = If(PressRefreshLabel.Tag Is Nothing, Me.BackColor, Color.FromArgb(192, 64, 0))
        PressRefreshLabel.Tag = If(PressRefreshLabel.Tag Is Nothing, "F", Nothing)
        FlashIndex += 1
        ' With FlashCount 10 the label alternates hidden and shown five times. Tick 1 hides it and
        ' tick 10 shows it again, after which the timer stops and the label stays visible.
        If FlashIndex >= FlashCount Then
            FlashTimer.Enabled = False
            FlashIndex = 0
            PressRefreshLabel.ForeColor = Color.FromArgb(192, 64, 0)
            PressRefreshLabel.Tag = Nothing
        End If
    End Sub

End Class
