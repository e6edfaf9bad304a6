' Displays the status of one phone line as text in a Windows Forms control: its state, recording
' and playing flags, caller ID and dialed digits. Each setter stores its value and calls ReDraw.
' ReDraw rebuilds Text and forces a repaint, and OnPaint draws that text. Two timers clear
' short-lived values: a ring falls back to HookOn after 2 seconds, and the caller ID is cleared
' after 10 seconds.
Imports System.ComponentModel

Public Class PhoneButton

	Inherits System.Windows.Forms.Control

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New(ByVal container As System.ComponentModel.IContainer) 
		MyClass.New()

		'
		' Required for Windows.Forms Class Composition Designer support
		'
		If ( Not (container) Is Nothing) Then
			container.Add(Me)
		End If
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New() 
		MyBase.New()

		InitializeComponent()
	End Sub 'New

#Region "Properties"

    ''' <summary>
    ''' Enum-valued Property State
    ''' </summary>
	Public Property State() As PhoneState

		Get
			Return fState
		End Get

		Set(Value As PhoneState)
			' Returning early skips clearing the digits and touching the ring timer, so setting
			' Ring twice leaves the first countdown running.
			If Value = fState Then
				Return
			End If
			fState = Value
			' Any real state change throws away the digits dialed so far.
			fDialed = ""
			' The getter already returns the new value here, so the ring timer starts on entering
			' Ring and stops on leaving it.
			fTimerRing.Enabled = (State = PhoneState.Ring)
			ReDraw()
		End Set
	End Property
	Private fState As PhoneState

    ''' <summary>
    ''' Boolean-valued Property Recording
    ''' </summary>
	Public Property Recording() As Boolean

		Get
			Return fRecording
		End Get

		Set(Value As Boolean)
			If Value = fRecording Then
				Return
			End If
			fRecording = Value
			ReDraw()
		End Set
	End Property
	Private fRecording As Boolean

    ''' <summary>
    ''' Boolean-valued Property Playing
    ''' </summary>
	Public Property Playing() As Boolean

		Get
			Return fPlaying
		End Get

		Set(Value As Boolean)
			If Value = fPlaying Then
				Return
			End If
			fPlaying = Value
			ReDraw()
		End Set
	End Property
	Private fPlaying As Boolean

    ''' <summary>
    ''' String-valued Property CallerID
    ''' </summary>
	Public Property CallerID() As String

		Get
			Return fCallerID
		End Get

		Set(ByVal value As String)
			If value = fCallerID Then
				Return
			End If
			fCallerID = value
			' An empty caller ID stops the timer, and any other value starts the 10-second
			' clear-out.
			fTimerCallerID.Enabled = (value <> "")
			ReDraw()
		End Set
	End Property
	Private fCallerID As String


	''' <summary>
	''' Appends the digits and redraws, so they show at once.
	''' </summary>
	Public Sub AddDialed(ByVal value As String)
	  ' Digits are appended with no separator until State changes, so "12" and then "3" shows
	  ' "123".
	  fDialed += value
	  ReDraw()
	End Sub

#End Region
    ' Event handlers

    Private Sub HandlerRing(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Setting HookOn goes through the State setter, which disables this timer, so each ring
        ' ends after a single tick.
        If (State = PhoneState.Ring) Then
            State = PhoneState.HookOn
            ' return to normal HOOK state 
        End If
        ' timer event - will reset to normal 
    End Sub

    Private Sub HandlerCallerID(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Going through the property with an empty string also disables this timer.
        CallerID = ""
        ' timer event - will reset to normal 
    End Sub


    Private fTimerRing As Timer
    Private fTimerCallerID As Timer
    Private fDialed As String

    ''' <summary>
    ''' The id is stored in Tag and used in Name, so 3 gives "PhoneLine3". Fields are assigned
    ''' directly because the setters would use timers that have not been created yet.
    ''' </summary>
    Public Sub New(ByVal id As Integer, ByVal apanel As System.Windows.Forms.Panel)
        Parent = apanel
        BackColor = Color.BurlyWood
        ForeColor = Color.Black
        fState = PhoneState.Unknown
        fPlaying = False
        fRecording = False
        fDialed = ""
        fCallerID = ""
        Tag = id
        Name = "PhoneLine" & id
        ReDraw()
        Visible = True

        fTimerCallerID = New Timer()
        fTimerCallerID.Enabled = False
        ' The interval is 10,000 ms, which is 10 seconds.
        fTimerCallerID.Interval = 10000
        AddHandler fTimerCallerID.Tick, AddressOf HandlerCallerID

        fTimerRing = New Timer()
        fTimerRing.Enabled = False
        ' The interval is 2,000 ms, which is 2 seconds.
        fTimerRing.Interval = 2000
        AddHandler fTimerRing.Tick, AddressOf HandlerRing
    End Sub

    ''' <summary>
    ''' Builds five lines: state, recording, playing, caller ID and digits. An empty caller ID or
    ''' digit string still leaves a blank line. Refresh repaints at once instead of waiting.
    ''' </summary>
    Private Sub ReDraw()
        Dim s As String = ""
        Select Case fState
            Case PhoneState.NoDevice
                s = "No Device" & vbCrLf

            Case PhoneState.NoLine
                s = "No Line" & vbCrLf

            Case PhoneState.HookOff
                s = "Hook Off" & vbCrLf

            Case PhoneState.HookOn
                s = "Hook On" & vbCrLf

            Case PhoneState.Ring
                s = "Ring" & vbCrLf

            ' This branch covers Unknown and any value not named in the enum.
            Case Else
                s = "Unknown" & vbCrLf
        End Select
        If (fRecording) Then
            s = s & "Recording: Yes" & vbCrLf
        Else
            s = s & "Recording: No" & vbCrLf
        End If
        If (fPlaying) Then
            s = s & "Playing: Yes" & vbCrLf
        Else
            s = s & "Playing: No" & vbCrLf
        End If
        s = s & fCallerID & vbCrLf
        s = s & fDialed & vbCrLf
        Text = s
        Refresh()
    End Sub

    ''' <summary>
    ''' Fills the whole client area with BackColor, then draws Text wrapped inside it. The brushes
    ''' are released after each paint.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Using backBrush As New SolidBrush(BackColor), foreBrush As New SolidBrush(ForeColor)
            e.Graphics.FillRectangle(backBrush, ClientRectangle)
            e.Graphics.DrawString(Text, Font, foreBrush, ClientRectangle)
        End Using
    End Sub

End Class
