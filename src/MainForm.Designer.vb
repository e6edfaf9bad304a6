<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm

	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer

	'MainForm overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(disposing As Boolean)
		Try
			If disposing Then
				If Not (components Is Nothing) Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()
		pnlLines = New FlowLayoutPanel()
		pnlActions = New FlowLayoutPanel()
		numLine = New NumericUpDown()
		txtFile = New TextBox()
		btnRecord = New Button()
		btnPlay = New Button()

		pnlLines.Dock = DockStyle.Fill
		pnlLines.AutoScroll = True
		pnlActions.Dock = DockStyle.Bottom
		pnlActions.AutoSize = True
		pnlActions.Controls.AddRange(New Control() {numLine, txtFile, btnRecord, btnPlay})
		numLine.Minimum = 1
		txtFile.Width = 240
		btnRecord.Text = "Record"
		btnPlay.Text = "Play"

		ClientSize = New Size(640, 320)
		Controls.Add(pnlLines)
		Controls.Add(pnlActions)
	End Sub

	Friend WithEvents pnlLines As FlowLayoutPanel
	Friend WithEvents pnlActions As FlowLayoutPanel
	Friend WithEvents numLine As NumericUpDown
	Friend WithEvents txtFile As TextBox
	Friend WithEvents btnRecord As Button
	Friend WithEvents btnPlay As Button

End Class
