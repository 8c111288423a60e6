<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TermInfoPanel
    Inherits PanelBase

    'Overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TermInfoPanel))
        Me.TimbsLabel = New System.Windows.Forms.Label()
        Me.TimbsProgressBar = New System.Windows.Forms.ProgressBar()
        Me.UsersProgressBar = New System.Windows.Forms.ProgressBar()
        Me.UsersLabel = New System.Windows.Forms.Label()
        Me.TimbsDetailLabel = New System.Windows.Forms.Label()
        Me.UsersDetailLabel = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ManufacturerTextBox = New System.Windows.Forms.TextBox()
        Me.ModelTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.FirmwareTextBox = New System.Windows.Forms.TextBox()
        Me.FirmwareLabel = New System.Windows.Forms.Label()
        Me.SerialNumberTextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.WaitLabel = New System.Windows.Forms.Label()
        Me.RefreshButton = New System.Windows.Forms.Button()
        Me.PressRefreshLabel = New System.Windows.Forms.Label()
        Me.FlashTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MACAddressPanel = New System.Windows.Forms.Panel()
        Me.MACAddressTextBox = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.MACAddressPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TimbsLabel
        '
        resources.ApplyResources(Me.TimbsLabel, "TimbsLabel")
        Me.TimbsLabel.Name = "TimbsLabel"
        '
        'TimbsProgressBar
        '
        resources.ApplyResources(Me.TimbsProgressBar, "TimbsProgressBar")
        Me.TimbsProgressBar.Name = "TimbsProgressBar"
        Me.TimbsProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'UsersProgressBar
        '
        resources.ApplyResources(Me.UsersProgressBar, "UsersProgressBar")
        Me.UsersProgressBar.Name = "UsersProgressBar"
        Me.UsersProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'UsersLabel
        '
        resources.ApplyResources(Me.UsersLabel, "UsersLabel")
        Me.UsersLabel.Name = "UsersLabel"
        '
        'TimbsDetailLabel
        '
        resources.ApplyResources(Me.TimbsDetailLabel, "TimbsDetailLabel")
        Me.TimbsDetailLabel.Name = "TimbsDetailLabel"
        '
        'UsersDetailLabel
        '
        resources.ApplyResources(Me.UsersDetailLabel, "UsersDetailLabel")
        Me.UsersDetailLabel.Name = "UsersDetailLabel"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'ManufacturerTextBox
        '
        resources.ApplyResources(Me.ManufacturerTextBox, "ManufacturerTextBox")
        Me.ManufacturerTextBox.Name = "ManufacturerTextBox"
        Me.ManufacturerTextBox.ReadOnly = True
        '
        'ModelTextBox
        '
        resources.ApplyResources(Me.ModelTextBox, "ModelTextBox")
        Me.ModelTextBox.Name = "ModelTextBox"
        Me.ModelTextBox.ReadOnly = True
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'FirmwareTextBox
        '
        resources.ApplyResources(Me.FirmwareTextBox, "FirmwareTextBox")
        Me.FirmwareTextBox.Name = "FirmwareTextBox"
        Me.FirmwareTextBox.ReadOnly = True
        '
        'FirmwareLabel
        '
        resources.ApplyResources(Me.FirmwareLabel, "FirmwareLabel")
        Me.FirmwareLabel.Name = "FirmwareLabel"
        '
        'SerialNumberTextBox
        '
        resources.ApplyResources(Me.SerialNumberTextBox, "SerialNumberTextBox")
        Me.SerialNumberTextBox.Name = "SerialNumberTextBox"
        Me.SerialNumberTextBox.ReadOnly = True
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'WaitLabel
        '
        resources.ApplyResources(Me.WaitLabel, "WaitLabel")
        Me.WaitLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.WaitLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WaitLabel.Image = My.Resources.Resources.Clock32
        Me.WaitLabel.Name = "WaitLabel"
        '
        'RefreshButton
        '
        resources.ApplyResources(Me.RefreshButton, "RefreshButton")
        Me.RefreshButton.Image = My.Resources.Resources.Refresh16
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.UseVisualStyleBackColor = True
        '
        'PressRefreshLabel
        '
        resources.ApplyResources(Me.PressRefreshLabel, "PressRefreshLabel")
        Me.PressRefreshLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PressRefreshLabel.Name = "PressRefreshLabel"
        Me.TableLayoutPanel1.SetRowSpan(Me.PressRefreshLabel, 2)
        '
        'FlashTimer
        '
        Me.FlashTimer.Interval = 250
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.PressRefreshLabel, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.RefreshButton, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ManufacturerTextBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.FirmwareTextBox, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.ModelTextBox, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.FirmwareLabel, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label10, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.SerialNumberTextBox, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.MACAddressPanel, 1, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'MACAddressPanel
        '
        Me.MACAddressPanel.Controls.Add(Me.MACAddressTextBox)
        resources.ApplyResources(Me.MACAddressPanel, "MACAddressPanel")
        Me.MACAddressPanel.Name = "MACAddressPanel"
        '
        'MACAddressTextBox
        '
        resources.ApplyResources(Me.MACAddressTextBox, "MACAddressTextBox")
        Me.MACAddressTextBox.Name = "MACAddressTextBox"
        Me.MACAddressTextBox.ReadOnly = True
        '
        'TermInfoPanel
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.WaitLabel)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.UsersDetailLabel)
        Me.Controls.Add(Me.TimbsDetailLabel)
        Me.Controls.Add(Me.UsersProgressBar)
        Me.Controls.Add(Me.UsersLabel)
        Me.Controls.Add(Me.TimbsProgressBar)
        Me.Controls.Add(Me.TimbsLabel)
        Me.Name = "TermInfoPanel"
        Me.Controls.SetChildIndex(Me.TimbsLabel, 0)
        Me.Controls.SetChildIndex(Me.TimbsProgressBar, 0)
        Me.Controls.SetChildIndex(Me.UsersLabel, 0)
        Me.Controls.SetChildIndex(Me.UsersProgressBar, 0)
        Me.Controls.SetChildIndex(Me.TimbsDetailLabel, 0)
        Me.Controls.SetChildIndex(Me.UsersDetailLabel, 0)
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.Controls.SetChildIndex(Me.WaitLabel, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.MACAddressPanel.ResumeLayout(False)
        Me.MACAddressPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TimbsLabel As System.Windows.Forms.Label
    Friend WithEvents TimbsProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents UsersProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents UsersLabel As System.Windows.Forms.Label
    Friend WithEvents TimbsDetailLabel As System.Windows.Forms.Label
    Friend WithEvents UsersDetailLabel As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ManufacturerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ModelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents FirmwareTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FirmwareLabel As System.Windows.Forms.Label
    Friend WithEvents SerialNumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents WaitLabel As System.Windows.Forms.Label
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents PressRefreshLabel As System.Windows.Forms.Label
    Friend WithEvents FlashTimer As System.Windows.Forms.Timer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MACAddressPanel As System.Windows.Forms.Panel
    Friend WithEvents MACAddressTextBox As System.Windows.Forms.TextBox
End Class
