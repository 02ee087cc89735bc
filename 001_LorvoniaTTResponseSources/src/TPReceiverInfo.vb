''' <summary>
''' Holds one receiver entry for a channel manager, reading type, version, channel and FTDI flag
''' from the attached iReceiver (with empty or zero fallbacks when none is attached) and checking
''' channel changes against the manager's receivers before asking the manager to write them.
''' </summary>
Public Class TPReceiverInfo
	Public Name As String
	''' <summary>
	''' Stays -1 until code with Friend access sets a capacity.
	''' </summary>
	Friend iCapacity As Integer = -1
	Friend expiration As DateTime = Nothing
	Friend bOutOfDate As Boolean = False
	Friend offlineReceiver As Boolean = False
	Friend Index As Integer = 0
	Private sSerialNumber As String = ""
	Friend bExists As Boolean = True
	Friend bPrevious As Boolean = True
	Friend iSlot As Integer = 0
	Private oCM As TTChannelManager
	Friend Receiver As iReceiver = Nothing
	Public ReadOnly Property IsFTDI As Boolean
		Get
			If Receiver Is Nothing Then Return False
			Return Receiver.IsFTDI
		End Get
	End Property
	Public ReadOnly Property SerialNumber As String
		Get
			Return sSerialNumber
		End Get
	End Property

	Friend Property Upgrade As Boolean
		Get
			Return _Upgrade
		End Get
		Set(bUpgrade As Boolean)
			_Upgrade = bUpgrade
		End Set
	End Property
	Friend Property Downgrade As Boolean
		Get
			Return _Downgrade
		End Get
		Set(bDowngrade As Boolean)
			_Downgrade = bDowngrade
		End Set
	End Property
	Private _Upgrade As Boolean = False
	Private _Downgrade As Boolean = False
	''' <summary>
	''' The manager supplies the RFReceivers list and the write routine that SetChannel relies on.
	''' </summary>
	Friend Sub New(ChannelManager As TTChannelManager)
		oCM = ChannelManager
	End Sub
	Friend Sub SetSerialNumber(SerialNumber As String)
		sSerialNumber = SerialNumber
	End Sub
	Public ReadOnly Property Channel As Integer
		Get
			If Receiver Is Nothing Then
				Return 0
			ElseIf IsNumeric(Receiver.Channel) = False Then
				Return 0
			End If
			Return CInt(Receiver.Channel)
		End Get
	End Property
	Public Function SetChannel(iChannel As Integer) As Boolean
		If iChannel < 1 OrElse iChannel > 82 Then Return False
		' The loop also checks Me, so asking for the current channel again returns False.
		For Each o As TPReceiverInfo In oCM.RFReceivers
			If iChannel = o.Channel Then
				Return False
			End If
		Next
		' True is returned once the manager is asked to write, without checking the result.
		oCM.WriteRIChannel(Me, iChannel)
		Return True
	End Function
	Public ReadOnly Property Type As String
		Get
			If Receiver Is Nothing Then
				Return ""
			Else
				' Strips embedded null characters from the type text.
				Return Receiver.Type.Replace(vbNullChar, "")
			End If
		End Get
	End Property
	Public ReadOnly Property Version As String
		Get
			If Receiver Is Nothing Then
				Return ""
			Else
				Return Receiver.Version
			End If
		End Get
	End Property
	Public ReadOnly Property Capacity As Integer
		Get
			Return iCapacity
		End Get
	End Property
	Public ReadOnly Property OutOfDate
		Get
			Return bOutOfDate
		End Get
	End Property
End Class
