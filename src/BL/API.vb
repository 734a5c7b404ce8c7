' Declares Win32 interop for two jobs: setting list view column widths through SendMessage, and
' walking network resources through the mpr.dll WNet functions. The WNet calls go in a fixed
' order. WNetOpenEnum starts from a NETRESOURCE_REAL container and returns a handle.
' WNetEnumResource reads entries from that handle into NETRESOURCE buffers. WNetCloseEnum releases
' the handle. The two structures share one field layout, but NETRESOURCE keeps its name fields as
' raw Int32 values where NETRESOURCE_REAL keeps marshaled strings.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices


Namespace BL
Public Class ListViewMsg
    Public Const LVM_FIRST As Int32 = &H1000
    ''' <summary>
    ''' Works out to &amp;H1000 + 30 = &amp;H101E; wParam carries the column index and lParam the
    ''' new width.
    ''' </summary>
    Public Const LVM_SETCOLUMNWIDTH As Int32 = LVM_FIRST + 30
    ''' <summary>
    ''' Passed as the width in lParam, this value sizes the column to fit both its contents and its
    ''' header text.
    ''' </summary>
    Public Const LVSCW_AUTOSIZE_USEHEADER As Int32 = -2
End Class

Public Class API

    ''' <summary>
    ''' The four name fields hold raw Int32 values, not strings, so the caller must marshal each
    ''' name separately after an enumeration call fills the structure.
    ''' </summary>
    Public Structure NETRESOURCE
        Public dwScope As Int32
        Public dwType As Int32
        Public dwDisplayType As Int32
        Public dwUsage As Int32
        Public pLocalName As Int32
        Public pRemoteName As Int32
        Public pComment As Int32
        Public pProvider As Int32
    End Structure

    ''' <summary>
    ''' The runtime marshals the string fields of this structure, which makes it suitable as the
    ''' container passed into WNetOpenEnum.
    ''' </summary>
    Public Structure NETRESOURCE_REAL
        Public dwScope As Int32
        Public dwType As Int32
        Public dwDisplayType As Int32
        Public dwUsage As Int32
        Public sLocalName As String
        Public sRemoteName As String
        Public sComment As String
        Public sProvider As String
    End Structure

    ''' <summary>
    ''' Values for dwScope that select connected, whole-network or remembered resources.
    ''' </summary>
    Public Const RESOURCE_CONNECTED As Integer = &H1
    Public Const RESOURCE_GLOBALNET As Integer = &H2
    Public Const RESOURCE_REMEMBERED As Integer = &H3

    Public Const RESOURCEDISPLAYTYPE_DIRECTORY As Long = &H9
    Public Const RESOURCEDISPLAYTYPE_DOMAIN As Long = &H1
    Public Const RESOURCEDISPLAYTYPE_FILE As Long = &H4
    Public Const RESOURCEDISPLAYTYPE_GENERIC As Long = &H0
    Public Const RESOURCEDISPLAYTYPE_GROUP As Long = &H5
    Public Const RESOURCEDISPLAYTYPE_NETWORK As Long = &H6
    Public Const RESOURCEDISPLAYTYPE_ROOT As Long = &H7
    Public Const RESOURCEDISPLAYTYPE_SERVER As Long = &H2
    Public Const RESOURCEDISPLAYTYPE_SHARE As Long = &H3
    Public Const RESOURCEDISPLAYTYPE_SHAREADMIN As Long = &H8

    Public Const RESOURCETYPE_ANY As Integer = 0
    Public Const RESOURCETYPE_DISK As Integer = &H1
    Public Const RESOURCETYPE_PRINT As Integer = &H2
    Public Const RESOURCETYPE_UNKNOWN As Integer = &HFFFF

    Public Const RESOURCEUSAGE_ALL As Integer = 0
    Public Const RESOURCEUSAGE_CONNECTABLE As Integer = &H1
    Public Const RESOURCEUSAGE_CONTAINER As Integer = &H2
    ''' <summary>
    ''' As an Integer, &amp;H80000000 is -2147483648, so only the sign bit is set.
    ''' </summary>
    Public Const RESOURCEUSAGE_RESERVED As Integer = &H80000000

    Public Const NO_ERROR As Integer = 0
    ''' <summary>
    ''' Passing -1 as lpcCount asks WNetEnumResource to return as many entries as fit in the buffer.
    ''' </summary>
    Public Const RESOURCE_ENUM_ALL As Integer = -1

    <DllImport("user32", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall, EntryPoint:="SendMessage", ExactSpelling:=False, SetLastError:=True)> Public Shared Function SendMessage(ByVal hwnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
    End Function
    ''' <summary>
    ''' The A entry point takes ANSI strings, which matches CharSet.Ansi; the handle comes back in
    ''' lphEnum, and a return of NO_ERROR means success.
    ''' </summary>
    <DllImport("mpr.dll", CallingConvention:=CallingConvention.StdCall, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, EntryPoint:="WNetOpenEnumA", ExactSpelling:=True, SetLastError:=True)> Public Shared Function WNetOpenEnum(ByVal dwScope As Int32, _
       ByVal dwType As Int32, _
       ByVal dwUsage As Int32, _
       ByRef lpNetResource As NETRESOURCE_REAL, _
       ByRef lphEnum As Int32) As Int32
    End Function

    ''' <summary>
    ''' lpcCount and lpBufferSize are in/out values: the buffer size is in bytes, and on return
    ''' lpcCount holds the number of entries actually written.
    ''' </summary>
    <DllImport("mpr.dll", CallingConvention:=CallingConvention.StdCall, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, EntryPoint:="WNetEnumResourceA", ExactSpelling:=True, SetLastError:=True)> Public Shared Function WNetEnumResource(ByVal hEnum As Int32, _
       ByRef lpcCount As Int32, _
       ByRef lpBuffer As NETRESOURCE, _
       ByRef lpBufferSize As Int32) As Int32
    End Function

    ''' <summary>
    ''' Must be called with a handle from WNetOpenEnum once enumeration ends, so that the handle is
    ''' released.
    ''' </summary>
    <DllImport("mpr.dll", CallingConvention:=CallingConvention.StdCall, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, EntryPoint:="WNetCloseEnum", ExactSpelling:=True, SetLastError:=True)> Public Shared Function WNetCloseEnum(ByVal hEnum As Int32) As Int32
    End Function

End Class
End Namespace
