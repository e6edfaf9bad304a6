Partial Class PhoneButton

	Private components As System.ComponentModel.IContainer

	'PhoneButton overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose( disposing As  Boolean  ) 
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
	End Sub

End Class
