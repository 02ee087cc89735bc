' Stand-in for Bonjour's DNS-SD service (DNSSDService, DNSSDEventManager, TXTRecord): registrations live in this process and are reported through the event manager.
Public Enum DNSSDFlags
    kDNSSDFlagsNone = 0
End Enum

Public Enum DNSSDError
    kDNSSDError_NoError = 0
End Enum

Public Class TXTRecord
End Class

Public Class DNSSDEventManager
    Public Event ServiceRegistered(ByVal service As DNSSDService, ByVal flags As DNSSDFlags, ByVal name As String, ByVal regtype As String, ByVal domain As String)
    Public Event ServiceFound(ByVal browser As DNSSDService, ByVal flags As DNSSDFlags, ByVal ifIndex As UInteger, ByVal serviceName As String, ByVal regtype As String, ByVal domain As String)
    Public Event ServiceLost(ByVal browser As DNSSDService, ByVal flags As DNSSDFlags, ByVal ifIndex As UInteger, ByVal serviceName As String, ByVal regtype As String, ByVal domain As String)
    Public Event ServiceResolved(ByVal service As DNSSDService, ByVal flags As DNSSDFlags, ByVal ifIndex As UInteger, ByVal fullname As String, ByVal hostname As String, ByVal port As UShort, ByVal record As TXTRecord)
    Public Event OperationFailed(ByVal service As DNSSDService, ByVal [error] As DNSSDError)

    Friend Sub Registered(ByVal service As DNSSDService)
        RaiseEvent ServiceRegistered(service, DNSSDFlags.kDNSSDFlagsNone, service.Name, service.RegType, service.Domain)
    End Sub
End Class

Public Class DNSSDService
    Private Shared ReadOnly oRegistered As New List(Of DNSSDService)
    Private oRegistration As DNSSDService

    Public Name As String
    Public RegType As String
    Public Domain As String
    Public Port As UShort

    ''' <summary>The services registered now (what a browser on this machine would find).</summary>
    Public Shared Function Registered() As List(Of DNSSDService)
        SyncLock oRegistered
            Return New List(Of DNSSDService)(oRegistered)
        End SyncLock
    End Function

    ''' <summary>Registers name.regtype.domain on the port and reports it to the event manager.</summary>
    Public Function Register(ByVal flags As DNSSDFlags, ByVal ifIndex As UInteger, ByVal name As String, ByVal regtype As String, ByVal domain As String, ByVal host As String, ByVal port As UShort, ByVal record As TXTRecord, ByVal eventManager As DNSSDEventManager) As DNSSDService
        Dim s As New DNSSDService With {.Name = name, .RegType = regtype, .Domain = If(domain, "local."), .Port = port}
        SyncLock oRegistered
            oRegistered.Add(s)
        End SyncLock
        oRegistration = s
        If eventManager IsNot Nothing Then eventManager.Registered(s)
        Return s
    End Function

    ''' <summary>Ends the registration made through this object, or this registration itself.</summary>
    Public Sub [Stop]()
        SyncLock oRegistered
            oRegistered.Remove(Me)
            If oRegistration IsNot Nothing Then oRegistered.Remove(oRegistration)
        End SyncLock
    End Sub
End Class
