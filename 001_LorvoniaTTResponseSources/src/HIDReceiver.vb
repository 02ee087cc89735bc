' Exposes one HID response receiver, identified by its serial number, through the iReceiver
' interface, and passes every device operation to the HIDDevice shared by the parent HIDDevices
' collection along with that serial. The class keeps a little state of its own: the cached RF
' channel, the last correct-answer string and the current polling mode. The Channel setter needs
' that mode to stop and then restart the same kind of polling around a channel switch, so
' StartPolling, StartCorrectPolling and EndPolling must keep it up to date.
Imports Lorvonia.LorvoniaControls
Imports LorvoniaHID

Friend Class HIDReceiver
   Implements iReceiver

#Region "Member Variables"
   ''' <summary>
   ''' Taken from the parent and shared with it, so every call from this class names sSerial to
   ''' select this receiver on that object.
   ''' </summary>
   Private oHID As HIDDevice
   Private oParent As HIDDevices

   Private sSerial As String
   ''' <summary>
   ''' Answer string from the last StartCorrectPolling call, passed again when a channel change
   ''' restarts correct polling.
   ''' </summary>
   Private sValid As String = ""

   Private _Channel As String
   ''' <summary>
   ''' Set once the channel has been read from the device; nothing in this class clears it, so later
   ''' reads return the cached _Channel.
   ''' </summary>
   Private bStillGood As Boolean = False
   Private Enum ePollingMode
      Closed
      Standard
      Correct
   End Enum
   ''' <summary>
   ''' Starts as Closed, so changing the channel before any polling starts only sets the channel.
   ''' </summary>
   Private iPollingMode As ePollingMode = ePollingMode.Closed
#End Region

#Region "Constructor..."

   Public Sub New(ByVal Parent As HIDDevices, ByVal SerialNumber As String)
      oHID = Parent.oHID
      oParent = Parent
      sSerial = SerialNumber
   End Sub

#End Region

#Region "Methods..."

   ''' <summary>
   ''' Disconnects the device first, then drops this receiver from the parent collection.
   ''' </summary>
   Public Sub Disconnect() Implements iReceiver.Disconnect
      oHID.Disconnect(sSerial)
      oParent.Remove(Me)
   End Sub

#End Region

#Region "Properties..."

#Region "Channel"
   Public Property Channel() As String Implements iReceiver.Channel
      Get
         ' Only the first read asks the device; after that the cached value is returned, including
         ' any value written by the setter.
         If bStillGood Then
            Return _Channel
         Else
            _Channel = oHID.GetRFChannel(sSerial)
            bStillGood = True
            Return _Channel
         End If
      End Get
      Set(ByVal value As String)
         ' Non-numeric input is ignored without any error or change.
         If IsNumeric(value) Then

            If iPollingMode = ePollingMode.Correct Then
               'End Correct polling
               oHID.EndCorrectPolling(sSerial)
            ElseIf iPollingMode = ePollingMode.Standard Then
               'End Standard polling
               oHID.StopPolling(sSerial)
            End If
            ' Pauses 40 ms after stopping polling and again after setting the channel, before
            ' polling restarts.
            Threading.Thread.Sleep(40)

            'Set the new channel
            oHID.SetRFChannel(sSerial, CInt(value).ToString.PadLeft(2, "0"))
            Threading.Thread.Sleep(40)
            ' CInt rounds and PadLeft pads to at least two characters without truncating, so "7"
            ' is stored as "07" and "123" stays "123".
            _Channel = CInt(value).ToString.PadLeft(2, "0")

            If iPollingMode = ePollingMode.Correct Then
               'Restart if we are correct polling
               oHID.StartCorrectPolling(sValid, sSerial)
            ElseIf iPollingMode = ePollingMode.Standard Then
               'Restart if we are Standard polling
               Dim ci As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
               ' Polling restarts under the invariant culture, as in StartPolling, and the
               ' caller's culture is put back afterwards.
               Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
               oHID.StartPolling(sSerial)
               Threading.Thread.CurrentThread.CurrentCulture = ci
            End If
         End If
      End Set
   End Property
#End Region

   Public ReadOnly Property IsFTDI() As Boolean Implements iReceiver.IsFTDI
      Get
         Return False
      End Get
   End Property

#End Region

#Region "Functions..."
   Public Function Close() As Boolean Implements iReceiver.Close
      Return True
   End Function

   Public ReadOnly Property Description() As String Implements iReceiver.Description
      Get
         Return ""
      End Get
   End Property

   Public Function EndPolling() As Boolean Implements iReceiver.EndPolling
      ' Marking the mode Closed stops later channel changes from restarting polling.
      iPollingMode = ePollingMode.Closed
      oHID.StopPolling(sSerial)
      Return True
   End Function

   Public Event Feedback As iReceiver.FeedbackEventHandler Implements iReceiver.Feedback

   Public ReadOnly Property IsOpen() As Boolean Implements iReceiver.IsOpen
      Get
         Return True
      End Get
   End Property

   Public Function Open() As Boolean Implements iReceiver.Open
      Return True
   End Function

   Public Event PacketError As iReceiver.PacketErrorEventHandler Implements iReceiver.PacketError
   Public Event Response As iReceiver.ResponseEventHandler Implements iReceiver.Response
   Public Event MultiDigitResponse As iReceiver.MultiDigitResponseEventHandler Implements iReceiver.MultiDigitResponse
   Public Event PresentationData As iReceiver.PresentationDataEventHandler Implements iReceiver.PresentationData
   Public ReadOnly Property SerialNumber() As String Implements iReceiver.SerialNumber
      Get
         Return sSerial
      End Get
   End Property

   ''' <summary>
   ''' Records the mode and answer string before polling starts, so a later channel change can
   ''' restart correct polling with the same answers.
   ''' </summary>
   Public Function StartCorrectPolling(ByVal Valid As String) As Boolean Implements iReceiver.StartCorrectPolling
      iPollingMode = ePollingMode.Correct
      sValid = Valid

      'Set all parent variables...
      oHID.SetReceiveMode(sSerial, oParent.ReceiveMode)
      oHID.SetAdvReceiveMode(sSerial, oParent.AdvancedReceiveMode)
      oHID.SetZeroBased(sSerial, oParent.ZeroBased)
      oHID.SetAllowDuplicates(sSerial, oParent.AllowDuplicates)
      ' The round trip through ASCII turns Valid into a char array, and any non-ASCII character
      ' becomes '?'.
      oHID.StartCorrectPolling(System.Text.Encoding.ASCII.GetChars(System.Text.Encoding.ASCII.GetBytes(Valid)), sSerial)

      oHID.ModifyPolling(sSerial, 112, True)
      Return True
   End Function

   ''' <summary>
   ''' Handles both StartPolling and StartUserDataPolling, so user-data polling takes exactly this
   ''' path.
   ''' </summary>
   Public Function StartPolling() As Boolean Implements iReceiver.StartPolling, iReceiver.StartUserDataPolling
      oHID.SetReceiveMode(sSerial, oParent.ReceiveMode)
      oHID.SetAdvReceiveMode(sSerial, oParent.AdvancedReceiveMode)
      oHID.SetZeroBased(sSerial, oParent.ZeroBased)
      oHID.SetAllowDuplicates(sSerial, oParent.AllowDuplicates)
      iPollingMode = ePollingMode.Standard

      Dim ci As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
      ' The device's StartPolling call runs under the invariant culture, and the thread's culture
      ' is restored right after.
      Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
      oHID.StartPolling(sSerial)
      Threading.Thread.CurrentThread.CurrentCulture = ci
      Return True
   End Function

   Public Function ToggleTestStart(ByVal bShouldAllow As Boolean) As Boolean Implements iReceiver.ToggleTestStart
      ' Turns the test-question polling flag on or off, using the same ModifyPolling call as
      ' StartCorrectPolling.
      oHID.ModifyPolling(sSerial, HIDDevice.NXT_TEST_QUESTION_ENABLED, bShouldAllow)
      Return True
   End Function

   Public Event TestData As iReceiver.TestDataEventHandler Implements iReceiver.TestData

   Public ReadOnly Property Type() As String Implements iReceiver.Type
      Get
         Return oHID.GetType(sSerial)
      End Get
   End Property

   Public ReadOnly Property USBSerialNumber() As String Implements iReceiver.USBSerialNumber
      Get
         ' Returns the same serial as SerialNumber.
         Return sSerial
      End Get
   End Property

   Public ReadOnly Property UserArea() As String Implements iReceiver.UserArea
      Get
         Return oHID.GetUserArea(sSerial)
      End Get
   End Property

   Public Event UserData As iReceiver.UserDataEventHandler Implements iReceiver.UserData

   Public ReadOnly Property Version() As String Implements iReceiver.Version
      Get
         Return oHID.GetVersion(sSerial)
      End Get
   End Property

   Public ReadOnly Property LicenseData() As Byte() Implements iReceiver.LicenseData
      Get
         Return oHID.GetLicenseData(sSerial)
      End Get
   End Property

   Public Sub WriteLicense(license() As Byte)
      oHID.SetLicenseData(sSerial, license)
   End Sub
#End Region

End Class
