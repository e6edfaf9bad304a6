''' <summary>
''' The main window: one PhoneButton per line that POS_CIDR.dll reports, kept up to date from the
''' device's events, with Record and Play for the line picked.
''' </summary>
Public Class MainForm

    ' Kept for the window's life, as CIDR_RegisterEvent requires.
    Private fCallback As POS_CIDR.Callback

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim info As String = ""
        Dim lines As Integer = 0
        If Not CIDR_GetInfo(info, lines) Then
            Text = "No device found"
            pnlActions.Enabled = False
            Return
        End If
        Text = info
        For id As Integer = 1 To lines
            Dim button As New PhoneButton(id, pnlLines)
            button.Size = New Size(150, Font.Height * 6)
        Next
        numLine.Maximum = lines
        fCallback = AddressOf DeviceEvent
        CIDR_RegisterEvent(fCallback, -1)
    End Sub

    Friend Function PhoneLine(ByVal id As Integer) As PhoneButton
        Return pnlLines.Controls("PhoneLine" & id)
    End Function

    ' The device calls this from a thread of its own: the event is applied on the window's thread.
    Private Sub DeviceEvent(ByVal line As Integer, ByVal msg As String)
        BeginInvoke(New POS_CIDR.Callback(AddressOf ApplyEvent), line, msg)
    End Sub

    Private Sub ApplyEvent(ByVal line As Integer, ByVal msg As String)
        Dim button As PhoneButton = PhoneLine(line)
        If button Is Nothing Then
            Return
        End If
        Select Case msg
            Case "NoDevice", "NoLine", "HookOff", "HookOn", "Ring"
                button.State = [Enum].Parse(GetType(PhoneState), msg)
            Case "Recording:Yes", "Recording:No"
                button.Recording = msg.EndsWith("Yes")
            Case "Playing:Yes", "Playing:No"
                button.Playing = msg.EndsWith("Yes")
            Case Else
                If msg.StartsWith("CallerID:") Then
                    button.CallerID = msg.Substring("CallerID:".Length)
                ElseIf msg.StartsWith("Dialed:") Then
                    button.AddDialed(msg.Substring("Dialed:".Length))
                End If
        End Select
    End Sub

    Private Sub btnRecord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRecord.Click
        PhoneLine(numLine.Value).Recording = (CIDR_SaveLine(numLine.Value, txtFile.Text, "") <> 0)
    End Sub

    Private Sub btnPlay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPlay.Click
        PhoneLine(numLine.Value).Playing = (CIDR_PlayLine(numLine.Value) <> 0)
    End Sub

End Class
