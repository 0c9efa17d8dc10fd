<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CrashWindowForms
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
		components = New System.ComponentModel.Container()
		Me.LabelHeading = New System.Windows.Forms.Label()
		Me.TextBoxMessage = New System.Windows.Forms.TextBox()
		Me.PanelButtons = New System.Windows.Forms.FlowLayoutPanel()
		Me.ButtonDontSendReport = New System.Windows.Forms.Button()
		Me.ButtonCreateAndSendReport = New System.Windows.Forms.Button()
		Me.ButtonCopyToClipboard = New System.Windows.Forms.Button()
		'
		'LabelHeading
		'
		Me.LabelHeading.Dock = System.Windows.Forms.DockStyle.Top
		Me.LabelHeading.Font = New System.Drawing.Font("Helvetica", 11.0!, System.Drawing.FontStyle.Bold)
		Me.LabelHeading.Height = 40
		Me.LabelHeading.Name = "LabelHeading"
		Me.LabelHeading.Padding = New System.Windows.Forms.Padding(10)
		'
		'TextBoxMessage
		'
		Me.TextBoxMessage.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TextBoxMessage.Multiline = True
		Me.TextBoxMessage.Name = "TextBoxMessage"
		Me.TextBoxMessage.ReadOnly = True
		Me.TextBoxMessage.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.TextBoxMessage.Text = "Exception is evaluated..."
		'
		'Buttons
		'
		Me.ButtonDontSendReport.AutoSize = True
		Me.ButtonDontSendReport.Name = "ButtonDontSendReport"
		Me.ButtonDontSendReport.Text = "Do not send report"
		Me.ButtonCreateAndSendReport.AutoSize = True
		Me.ButtonCreateAndSendReport.Name = "ButtonCreateAndSendReport"
		Me.ButtonCreateAndSendReport.Text = "Create and send report"
		Me.ButtonCopyToClipboard.AutoSize = True
		Me.ButtonCopyToClipboard.Name = "ButtonCopyToClipboard"
		Me.ButtonCopyToClipboard.Text = "Copy to clipboard"
		Me.PanelButtons.AutoSize = True
		Me.PanelButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.ButtonDontSendReport, Me.ButtonCreateAndSendReport, Me.ButtonCopyToClipboard})
		Me.PanelButtons.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.PanelButtons.Name = "PanelButtons"
		Me.PanelButtons.Padding = New System.Windows.Forms.Padding(10)
		'
		'CrashWindowForms
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(650, 400)
		Me.Controls.Add(Me.TextBoxMessage)
		Me.Controls.Add(Me.PanelButtons)
		Me.Controls.Add(Me.LabelHeading)
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "CrashWindow"
	End Sub
	Friend WithEvents LabelHeading As System.Windows.Forms.Label
	Friend WithEvents TextBoxMessage As System.Windows.Forms.TextBox
	Friend WithEvents PanelButtons As System.Windows.Forms.FlowLayoutPanel
	Friend WithEvents ButtonDontSendReport As System.Windows.Forms.Button
	Friend WithEvents ButtonCreateAndSendReport As System.Windows.Forms.Button
	Friend WithEvents ButtonCopyToClipboard As System.Windows.Forms.Button
End Class
