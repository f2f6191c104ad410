<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.P_Communication = New System.Windows.Forms.Panel()
        Me.L_Commport = New System.Windows.Forms.Label()
        Me.CB_Commport = New System.Windows.Forms.ComboBox()
        Me.TB_CommInfo = New System.Windows.Forms.TextBox()
        Me.L_Sennum = New System.Windows.Forms.Label()
        Me.TB_Sennum = New System.Windows.Forms.TextBox()
        Me.L_Command_R = New System.Windows.Forms.Label()
        Me.TB_Command_R = New System.Windows.Forms.TextBox()
        Me.L_Address_R = New System.Windows.Forms.Label()
        Me.TB_Address_R = New System.Windows.Forms.TextBox()
        Me.L_NumReg = New System.Windows.Forms.Label()
        Me.TB_NumReg = New System.Windows.Forms.TextBox()
        Me.B_Send = New System.Windows.Forms.Button()
        Me.CBX_monitor = New System.Windows.Forms.CheckBox()
        Me.CBX_RX_Error_data = New System.Windows.Forms.CheckBox()
        Me.L_ParmSelect = New System.Windows.Forms.Label()
        Me.CB_ParmSelect = New System.Windows.Forms.ComboBox()
        Me.B_SaveSetup = New System.Windows.Forms.Button()
        Me.B_SaveDefault = New System.Windows.Forms.Button()
        Me.B_LoadSetup = New System.Windows.Forms.Button()
        Me.B_LoadDefault = New System.Windows.Forms.Button()
        Me.B_ClearForm = New System.Windows.Forms.Button()
        Me.TB_RX_USB = New System.Windows.Forms.TextBox()
        Me.RTB_TXRX = New System.Windows.Forms.RichTextBox()
        Me.L_RawData = New System.Windows.Forms.Label()
        Me.RTB_RawData = New System.Windows.Forms.RichTextBox()
        Me.L_Error_Data = New System.Windows.Forms.Label()
        Me.RTB_Error_Data = New System.Windows.Forms.RichTextBox()
        Me.LB_Errors = New System.Windows.Forms.ListBox()
        Me.P_Communication.SuspendLayout()
        Me.SuspendLayout()
        '
        'P_Communication
        '
        Me.P_Communication.Controls.Add(Me.L_Commport)
        Me.P_Communication.Controls.Add(Me.CB_Commport)
        Me.P_Communication.Controls.Add(Me.TB_CommInfo)
        Me.P_Communication.Controls.Add(Me.L_Sennum)
        Me.P_Communication.Controls.Add(Me.TB_Sennum)
        Me.P_Communication.Controls.Add(Me.L_Command_R)
        Me.P_Communication.Controls.Add(Me.TB_Command_R)
        Me.P_Communication.Controls.Add(Me.L_Address_R)
        Me.P_Communication.Controls.Add(Me.TB_Address_R)
        Me.P_Communication.Controls.Add(Me.L_NumReg)
        Me.P_Communication.Controls.Add(Me.TB_NumReg)
        Me.P_Communication.Controls.Add(Me.B_Send)
        Me.P_Communication.Controls.Add(Me.CBX_monitor)
        Me.P_Communication.Controls.Add(Me.CBX_RX_Error_data)
        Me.P_Communication.Controls.Add(Me.L_ParmSelect)
        Me.P_Communication.Controls.Add(Me.CB_ParmSelect)
        Me.P_Communication.Controls.Add(Me.B_SaveSetup)
        Me.P_Communication.Controls.Add(Me.B_SaveDefault)
        Me.P_Communication.Controls.Add(Me.B_LoadSetup)
        Me.P_Communication.Controls.Add(Me.B_LoadDefault)
        Me.P_Communication.Controls.Add(Me.B_ClearForm)
        Me.P_Communication.Controls.Add(Me.TB_RX_USB)
        Me.P_Communication.Controls.Add(Me.RTB_TXRX)
        Me.P_Communication.Controls.Add(Me.L_RawData)
        Me.P_Communication.Controls.Add(Me.RTB_RawData)
        Me.P_Communication.Controls.Add(Me.L_Error_Data)
        Me.P_Communication.Controls.Add(Me.RTB_Error_Data)
        Me.P_Communication.Location = New System.Drawing.Point(8, 8)
        Me.P_Communication.Name = "P_Communication"
        Me.P_Communication.Size = New System.Drawing.Size(800, 490)
        Me.P_Communication.TabIndex = 0
        '
        'L_Commport
        '
        Me.L_Commport.Text = "Comm Port"
        Me.L_Commport.Location = New System.Drawing.Point(10, 13)
        Me.L_Commport.Name = "L_Commport"
        Me.L_Commport.Size = New System.Drawing.Size(75, 20)
        Me.L_Commport.TabIndex = 1
        '
        'CB_Commport
        '
        Me.CB_Commport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Commport.Location = New System.Drawing.Point(90, 10)
        Me.CB_Commport.Name = "CB_Commport"
        Me.CB_Commport.Size = New System.Drawing.Size(100, 21)
        Me.CB_Commport.TabIndex = 2
        '
        'TB_CommInfo
        '
        Me.TB_CommInfo.Multiline = True
        Me.TB_CommInfo.ReadOnly = True
        Me.TB_CommInfo.Location = New System.Drawing.Point(200, 10)
        Me.TB_CommInfo.Name = "TB_CommInfo"
        Me.TB_CommInfo.Size = New System.Drawing.Size(380, 20)
        Me.TB_CommInfo.TabIndex = 3
        '
        'L_Sennum
        '
        Me.L_Sennum.Text = "Sensor"
        Me.L_Sennum.Location = New System.Drawing.Point(10, 48)
        Me.L_Sennum.Name = "L_Sennum"
        Me.L_Sennum.Size = New System.Drawing.Size(55, 20)
        Me.L_Sennum.TabIndex = 4
        '
        'TB_Sennum
        '
        Me.TB_Sennum.Text = "1"
        Me.TB_Sennum.Location = New System.Drawing.Point(70, 45)
        Me.TB_Sennum.Name = "TB_Sennum"
        Me.TB_Sennum.Size = New System.Drawing.Size(50, 20)
        Me.TB_Sennum.TabIndex = 5
        '
        'L_Command_R
        '
        Me.L_Command_R.Text = "Function"
        Me.L_Command_R.Location = New System.Drawing.Point(130, 48)
        Me.L_Command_R.Name = "L_Command_R"
        Me.L_Command_R.Size = New System.Drawing.Size(65, 20)
        Me.L_Command_R.TabIndex = 6
        '
        'TB_Command_R
        '
        Me.TB_Command_R.Text = "3"
        Me.TB_Command_R.Location = New System.Drawing.Point(200, 45)
        Me.TB_Command_R.Name = "TB_Command_R"
        Me.TB_Command_R.Size = New System.Drawing.Size(50, 20)
        Me.TB_Command_R.TabIndex = 7
        '
        'L_Address_R
        '
        Me.L_Address_R.Text = "Address"
        Me.L_Address_R.Location = New System.Drawing.Point(260, 48)
        Me.L_Address_R.Name = "L_Address_R"
        Me.L_Address_R.Size = New System.Drawing.Size(55, 20)
        Me.L_Address_R.TabIndex = 8
        '
        'TB_Address_R
        '
        Me.TB_Address_R.Text = "0"
        Me.TB_Address_R.Location = New System.Drawing.Point(320, 45)
        Me.TB_Address_R.Name = "TB_Address_R"
        Me.TB_Address_R.Size = New System.Drawing.Size(60, 20)
        Me.TB_Address_R.TabIndex = 9
        '
        'L_NumReg
        '
        Me.L_NumReg.Text = "Registers"
        Me.L_NumReg.Location = New System.Drawing.Point(390, 48)
        Me.L_NumReg.Name = "L_NumReg"
        Me.L_NumReg.Size = New System.Drawing.Size(65, 20)
        Me.L_NumReg.TabIndex = 10
        '
        'TB_NumReg
        '
        Me.TB_NumReg.Text = "1"
        Me.TB_NumReg.Location = New System.Drawing.Point(460, 45)
        Me.TB_NumReg.Name = "TB_NumReg"
        Me.TB_NumReg.Size = New System.Drawing.Size(60, 20)
        Me.TB_NumReg.TabIndex = 11
        '
        'B_Send
        '
        Me.B_Send.Text = "Send"
        Me.B_Send.Location = New System.Drawing.Point(530, 43)
        Me.B_Send.Name = "B_Send"
        Me.B_Send.Size = New System.Drawing.Size(75, 24)
        Me.B_Send.TabIndex = 12
        '
        'CBX_monitor
        '
        Me.CBX_monitor.Text = "Monitor"
        Me.CBX_monitor.Location = New System.Drawing.Point(10, 78)
        Me.CBX_monitor.Name = "CBX_monitor"
        Me.CBX_monitor.Size = New System.Drawing.Size(100, 24)
        Me.CBX_monitor.TabIndex = 13
        '
        'CBX_RX_Error_data
        '
        Me.CBX_RX_Error_data.Text = "Show the RX ring when no reply"
        Me.CBX_RX_Error_data.Location = New System.Drawing.Point(120, 78)
        Me.CBX_RX_Error_data.Name = "CBX_RX_Error_data"
        Me.CBX_RX_Error_data.Size = New System.Drawing.Size(250, 24)
        Me.CBX_RX_Error_data.TabIndex = 14
        '
        'L_ParmSelect
        '
        Me.L_ParmSelect.Text = "Set"
        Me.L_ParmSelect.Location = New System.Drawing.Point(10, 113)
        Me.L_ParmSelect.Name = "L_ParmSelect"
        Me.L_ParmSelect.Size = New System.Drawing.Size(35, 20)
        Me.L_ParmSelect.TabIndex = 15
        '
        'CB_ParmSelect
        '
        Me.CB_ParmSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_ParmSelect.Location = New System.Drawing.Point(50, 110)
        Me.CB_ParmSelect.Name = "CB_ParmSelect"
        Me.CB_ParmSelect.Size = New System.Drawing.Size(60, 21)
        Me.CB_ParmSelect.TabIndex = 16
        '
        'B_SaveSetup
        '
        Me.B_SaveSetup.Text = "Save Setup"
        Me.B_SaveSetup.Location = New System.Drawing.Point(120, 108)
        Me.B_SaveSetup.Name = "B_SaveSetup"
        Me.B_SaveSetup.Size = New System.Drawing.Size(90, 24)
        Me.B_SaveSetup.TabIndex = 17
        '
        'B_SaveDefault
        '
        Me.B_SaveDefault.Text = "Save Default"
        Me.B_SaveDefault.Location = New System.Drawing.Point(215, 108)
        Me.B_SaveDefault.Name = "B_SaveDefault"
        Me.B_SaveDefault.Size = New System.Drawing.Size(90, 24)
        Me.B_SaveDefault.TabIndex = 18
        '
        'B_LoadSetup
        '
        Me.B_LoadSetup.Text = "Load Setup"
        Me.B_LoadSetup.Location = New System.Drawing.Point(310, 108)
        Me.B_LoadSetup.Name = "B_LoadSetup"
        Me.B_LoadSetup.Size = New System.Drawing.Size(90, 24)
        Me.B_LoadSetup.TabIndex = 19
        '
        'B_LoadDefault
        '
        Me.B_LoadDefault.Text = "Load Default"
        Me.B_LoadDefault.Location = New System.Drawing.Point(405, 108)
        Me.B_LoadDefault.Name = "B_LoadDefault"
        Me.B_LoadDefault.Size = New System.Drawing.Size(90, 24)
        Me.B_LoadDefault.TabIndex = 20
        '
        'B_ClearForm
        '
        Me.B_ClearForm.Text = "Clear"
        Me.B_ClearForm.Location = New System.Drawing.Point(500, 108)
        Me.B_ClearForm.Name = "B_ClearForm"
        Me.B_ClearForm.Size = New System.Drawing.Size(90, 24)
        Me.B_ClearForm.TabIndex = 21
        '
        'TB_RX_USB
        '
        Me.TB_RX_USB.ReadOnly = True
        Me.TB_RX_USB.Location = New System.Drawing.Point(10, 145)
        Me.TB_RX_USB.Name = "TB_RX_USB"
        Me.TB_RX_USB.Size = New System.Drawing.Size(780, 20)
        Me.TB_RX_USB.TabIndex = 22
        '
        'RTB_TXRX
        '
        Me.RTB_TXRX.Location = New System.Drawing.Point(10, 175)
        Me.RTB_TXRX.Name = "RTB_TXRX"
        Me.RTB_TXRX.Size = New System.Drawing.Size(780, 200)
        Me.RTB_TXRX.TabIndex = 23
        '
        'L_RawData
        '
        Me.L_RawData.Text = "Raw data"
        Me.L_RawData.Location = New System.Drawing.Point(10, 380)
        Me.L_RawData.Name = "L_RawData"
        Me.L_RawData.Size = New System.Drawing.Size(100, 20)
        Me.L_RawData.TabIndex = 24
        '
        'RTB_RawData
        '
        Me.RTB_RawData.Location = New System.Drawing.Point(10, 400)
        Me.RTB_RawData.Name = "RTB_RawData"
        Me.RTB_RawData.Size = New System.Drawing.Size(385, 80)
        Me.RTB_RawData.TabIndex = 25
        '
        'L_Error_Data
        '
        Me.L_Error_Data.Text = "Error data"
        Me.L_Error_Data.Location = New System.Drawing.Point(405, 380)
        Me.L_Error_Data.Name = "L_Error_Data"
        Me.L_Error_Data.Size = New System.Drawing.Size(100, 20)
        Me.L_Error_Data.TabIndex = 26
        '
        'RTB_Error_Data
        '
        Me.RTB_Error_Data.Location = New System.Drawing.Point(405, 400)
        Me.RTB_Error_Data.Name = "RTB_Error_Data"
        Me.RTB_Error_Data.Size = New System.Drawing.Size(385, 80)
        Me.RTB_Error_Data.TabIndex = 27
        '
        'LB_Errors
        '
        Me.LB_Errors.HorizontalScrollbar = True
        Me.LB_Errors.Location = New System.Drawing.Point(8, 505)
        Me.LB_Errors.Name = "LB_Errors"
        Me.LB_Errors.Size = New System.Drawing.Size(800, 95)
        Me.LB_Errors.TabIndex = 28
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(816, 608)
        Me.Controls.Add(Me.LB_Errors)
        Me.Controls.Add(Me.P_Communication)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.P_Communication.ResumeLayout(False)
        Me.P_Communication.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents P_Communication As System.Windows.Forms.Panel
    Friend WithEvents L_Commport As System.Windows.Forms.Label
    Friend WithEvents CB_Commport As System.Windows.Forms.ComboBox
    Friend WithEvents TB_CommInfo As System.Windows.Forms.TextBox
    Friend WithEvents L_Sennum As System.Windows.Forms.Label
    Friend WithEvents TB_Sennum As System.Windows.Forms.TextBox
    Friend WithEvents L_Command_R As System.Windows.Forms.Label
    Friend WithEvents TB_Command_R As System.Windows.Forms.TextBox
    Friend WithEvents L_Address_R As System.Windows.Forms.Label
    Friend WithEvents TB_Address_R As System.Windows.Forms.TextBox
    Friend WithEvents L_NumReg As System.Windows.Forms.Label
    Friend WithEvents TB_NumReg As System.Windows.Forms.TextBox
    Friend WithEvents B_Send As System.Windows.Forms.Button
    Friend WithEvents CBX_monitor As System.Windows.Forms.CheckBox
    Friend WithEvents CBX_RX_Error_data As System.Windows.Forms.CheckBox
    Friend WithEvents L_ParmSelect As System.Windows.Forms.Label
    Friend WithEvents CB_ParmSelect As System.Windows.Forms.ComboBox
    Friend WithEvents B_SaveSetup As System.Windows.Forms.Button
    Friend WithEvents B_SaveDefault As System.Windows.Forms.Button
    Friend WithEvents B_LoadSetup As System.Windows.Forms.Button
    Friend WithEvents B_LoadDefault As System.Windows.Forms.Button
    Friend WithEvents B_ClearForm As System.Windows.Forms.Button
    Friend WithEvents TB_RX_USB As System.Windows.Forms.TextBox
    Friend WithEvents RTB_TXRX As System.Windows.Forms.RichTextBox
    Friend WithEvents L_RawData As System.Windows.Forms.Label
    Friend WithEvents RTB_RawData As System.Windows.Forms.RichTextBox
    Friend WithEvents L_Error_Data As System.Windows.Forms.Label
    Friend WithEvents RTB_Error_Data As System.Windows.Forms.RichTextBox
    Friend WithEvents LB_Errors As System.Windows.Forms.ListBox
End Class
