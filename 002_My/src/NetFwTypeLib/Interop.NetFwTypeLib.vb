' Declares the Windows Firewall COM interfaces that the firewall module calls. Each is bound by
' its interface GUID and called through IDispatch, so every member is reached by its DispId rather
' than by slot order. The manager yields the local policy, the policy yields the current profile,
' and the profile yields the collections of authorized applications and open ports. New entries
' are added to those collections.
Option Strict On
Option Explicit On

Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Namespace NetFwTypeLib


    ''' <summary>
    ''' Enumerable through IEnumerable; only Add is declared, at DispId 2, and it passes the
    ''' application object as a COM interface pointer.
    ''' </summary>
    <ComImport(), _
     Guid("644EFD52-CCF9-486C-97A2-39F352570B30"), _
     InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface INetFwAuthorizedApplications
        Inherits IEnumerable
        <DispId(2)> Sub Add(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal app As INetFwAuthorizedApplication)
    End Interface


    <ComImport(), _
     Guid("F7898AF5-CAC4-4632-A2EC-DA06E5111AF2"), _
     InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface INetFwMgr
        <DispId(1)> ReadOnly Property LocalPolicy() As INetFwPolicy
    End Interface

    <ComImport(), _
     Guid("C0E9D7FA-E07E-430A-B19A-090CE82D92E2"), _
     InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface INetFwOpenPorts
        Inherits IEnumerable
        <DispId(2)> Sub Add(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal Port As INetFwOpenPort)
    End Interface

    <ComImport(), _
     Guid("D46D2478-9AC9-4008-9DC7-5563CE5536CC"), _
     InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface INetFwPolicy
        <DispId(1)> ReadOnly Property CurrentProfile() As INetFwProfile
    End Interface

    <ComImport(), _
     Guid("174A0DDA-E9F9-449D-993B-21AB667CA456"), _
     InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface INetFwProfile
        ''' <summary>
        ''' The DispIds follow the COM type's dispatch table, not declaration order, so reordering
        ''' these lines changes nothing but altering a number calls a different member.
        ''' </summary>
        <DispId(10)> ReadOnly Property AuthorizedApplications() As INetFwAuthorizedApplications
        <DispId(8)> ReadOnly Property GloballyOpenPorts() As INetFwOpenPorts

    End Interface

    <ComImport(), _
     Guid("E0483BA0-47FF-4D9C-A6D6-7741D0B195F7"), _
     InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface INetFwOpenPort
        <DispId(1)> Property Name() As String
        <DispId(4)> Property Port() As Integer
        <DispId(3)> Property Protocol() As NET_FW_IP_PROTOCOL_
    End Interface

    <ComImport(), _
     Guid("B5E64FFA-C2C5-444E-A301-FB5E00018050"), _
     InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface INetFwAuthorizedApplication
        <DispId(1)> Property Name() As String
        <DispId(2)> Property ProcessImageFileName() As String
    End Interface

    ''' <summary>
    ''' Values are IP protocol numbers, 6 for TCP and 17 for UDP, as the Protocol property expects
    ''' them.
    ''' </summary>
    Public Enum NET_FW_IP_PROTOCOL_
        NET_FW_IP_PROTOCOL_TCP = 6
        NET_FW_IP_PROTOCOL_UDP = 17
    End Enum

End Namespace
