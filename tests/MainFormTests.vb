''' <summary>
''' The main window, its PhoneButtons and the POS_CIDR module, run through the stand-in library.
''' </summary>
Public Class MainFormTests

    Private Shared Function Open(ByVal lines As String, Optional ByVal events As String = Nothing) As MainForm
        ' Show raises Load, which calls CIDR_GetInfo and registers the event callback, so both
        ' variables are set before the form is created and shown.
        Environment.SetEnvironmentVariable("POS_CIDR_LINES", lines)
        ' Setting Nothing deletes the variable, so an events file from an earlier test does not
        ' carry over.
        Environment.SetEnvironmentVariable("POS_CIDR_EVENTS", events)
        Dim form As New MainForm()
        form.Show()
        Return form
    End Function

    ' Runs the window's messages until done returns True or the seconds have passed.
    Private Shared Sub Pump(ByVal seconds As Double, Optional ByVal done As Func(Of Boolean) = Nothing)
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        ' Without done the loop waits the full time; with done it stops as soon as done returns
        ' True.
        While DateTime.Now < deadline AndAlso (done Is Nothing OrElse Not done())
            Application.DoEvents()
            ' The short sleep keeps the loop from spinning while it waits for queued messages.
            Threading.Thread.Sleep(10)
        End While
    End Sub

    <Fact>
    Public Sub ShowsTheDeviceInfoAndOneButtonPerLine()
        Using form As MainForm = Open("3")
            Assert.StartsWith("POS_CIDR", form.Text)
            Assert.Equal(3, form.pnlLines.Controls.Count)
            Assert.StartsWith("Unknown" & vbCrLf & "Recording: No", form.PhoneLine(3).Text)
            Assert.Equal(3D, form.numLine.Maximum)
        End Using
    End Sub

    <Fact>
    Public Sub SaysNoDeviceWhenTheInfoIsRefused()
        ' The line count does not fit CIDR_GetInfo's Int16.
        Using form As MainForm = Open("40000")
            ' Load returned early, so no button was created and Record and Play cannot be used.
            Assert.Equal("No device found", form.Text)
            Assert.Empty(form.pnlLines.Controls)
            Assert.False(form.pnlActions.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AppliesEachDeviceEventToItsLine()
        Dim events As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(events, New String() {"1 HookOff", "1 Dialed:555", "1 Dialed:12", "2 Ring",
            "2 CallerID:5551234", "9 Ring", "2 Bogus", "2 CallerID", "3 Recording:Yes", "3 Playing:Yes"})
        Using form As MainForm = Open("3", events)
            Pump(5, Function() form.PhoneLine(3).Playing)
            Assert.Equal(PhoneState.HookOff, form.PhoneLine(1).State)
            Assert.Contains("55512", form.PhoneLine(1).Text)
            Assert.Equal(PhoneState.Ring, form.PhoneLine(2).State)
            ' The prefix is cut off, and the later "2 CallerID" left the value alone.
            Assert.Equal("5551234", form.PhoneLine(2).CallerID)
            Assert.True(form.PhoneLine(3).Recording)
            Assert.True(form.PhoneLine(3).Playing)
        End Using
    End Sub

    <Fact>
    Public Sub RecordCreatesTheFileOfTheLinePicked()
        Dim fileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "cidr-record-test.wav")
        IO.File.Delete(fileName)
        Using form As MainForm = Open("2")
            ' Load set numLine.Maximum to 2, so this value is accepted.
            form.numLine.Value = 2
            form.txtFile.Text = fileName
            form.btnRecord.PerformClick()
            Assert.True(IO.File.Exists(fileName))
            Assert.True(form.PhoneLine(2).Recording)
            Assert.False(form.PhoneLine(1).Recording)

            form.txtFile.Text = ""
            ' The test expects CIDR_SaveLine to return 0 for an empty file name, which clears
            ' Recording.
            form.btnRecord.PerformClick()
            Assert.False(form.PhoneLine(2).Recording)
        End Using
    End Sub

    <Fact>
    Public Sub PlaySetsPlayingOfTheLinePicked()
        Using form As MainForm = Open("2")
            form.numLine.Value = 2
            form.btnPlay.PerformClick()
            Assert.True(form.PhoneLine(2).Playing)
            Assert.False(form.PhoneLine(1).Playing)
        End Using
    End Sub

    <Fact>
    Public Sub RingFallsBackToHookOnAfterTwoSeconds()
        Using panel As New Panel()
            Dim button As New PhoneButton(1, panel)
            button.State = PhoneState.Ring
            ' Two pumps of 1.5 seconds put the checks on either side of two seconds: at 1.5 the
            ' state is still Ring, at 3.0 it is HookOn.
            Pump(1.5)
            Assert.Equal(PhoneState.Ring, button.State)
            Pump(1.5)
            Assert.Equal(PhoneState.HookOn, button.State)
        End Using
    End Sub

    <Fact>
    Public Sub CallerIDClearsAfterTenSeconds()
        Using panel As New Panel()
            Dim button As New PhoneButton(1, panel)
            button.CallerID = "5551234"
            ' Nine and then eleven seconds in all put the checks on either side of ten.
            Pump(9)
            Assert.Equal("5551234", button.CallerID)
            Pump(2)
            Assert.Equal("", button.CallerID)
        End Using
    End Sub

End Class
