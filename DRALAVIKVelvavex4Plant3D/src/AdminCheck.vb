' Answers whether the current process runs as an administrator or could be elevated, and switches
' one named privilege on or off in the process token. Administrator membership comes from the
' current user's role. The elevation check opens the process token for query and reads its
' elevation type through GetTokenInformation, treating any exception as not elevatable.
' SetPrivilege looks up the privilege's LUID, opens the token and adjusts it, turning each failure
' into a Win32Exception with the last Win32 error. Once the token is opened, it is closed on
' success and on error.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Friend Class AdminCheck
    <DllImport("kernel32.dll", EntryPoint:="GetCurrentProcess")>
    Private Shared Function GetCurrentProcess() As IntPtr
    End Function
    <DllImport("advapi32.dll", EntryPoint:="OpenProcessToken", SetLastError:=True)>
    Private Shared Function OpenProcessToken(ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As UInt32, ByRef TokenHandle As IntPtr) As Boolean
    End Function
    <DllImport("advapi32.dll", EntryPoint:="GetTokenInformation", SetLastError:=True)>
    Private Shared Function GetTokenInformation(ByVal TokenHandle As IntPtr, ByVal TokenInformationClass As TOKEN_INFO_CLASS, ByVal TokenInformation As IntPtr, ByVal TokenInformationLength As Int32, ByRef ReturnLength As UInt32) As Boolean
    End Function
    <DllImport("advapi32.dll", EntryPoint:="LookupPrivilegeValue", SetLastError:=True)>
    Private Shared Function LookupPrivilegeValue(ByVal lpSystemName As String, ByVal lpName As String, ByRef lpLuid As LUID) As Boolean
    End Function
    ''' <summary>
    ''' This second overload differs only in the access type: a UInt32 argument such as TOKEN_QUERY
    ''' binds the earlier declaration, while the Integer literal in SetPrivilege binds this one.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="OpenProcessToken", SetLastError:=True)>
    Private Shared Function OpenProcessToken(ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As Int32, ByRef TokenHandle As IntPtr) As Boolean
    End Function
    <DllImport("kernel32.dll", EntryPoint:="CloseHandle", SetLastError:=True)>
    Private Shared Function CloseHandle(ByVal hHandle As IntPtr) As Boolean
    End Function
    <DllImport("advapi32.dll", EntryPoint:="AdjustTokenPrivileges", SetLastError:=True)>
    Private Shared Function AdjustTokenPrivileges(ByVal TokenHandle As IntPtr, ByVal DisableAllPrivileges As Boolean, ByRef NewState As TOKEN_PRIVILEGES, ByVal BufferLength As Int32, ByRef PreviousState As TOKEN_PRIVILEGES, ByRef ReturnLength As IntPtr) As Boolean
    End Function

    Private Const TOKEN_QUERY As UInt32 = 8
    ''' <summary>
    ''' Byte size of the unmanaged buffer that receives the elevation type, which is read back as
    ''' one 32-bit integer.
    ''' </summary>
    Private Const INT_SIZE As Int32 = 4

    ''' <summary>
    ''' Members after TokenUser take consecutive values, so TokenElevationType is 18; the numbers go
    ''' straight to GetTokenInformation, so inserting or reordering members changes which class is
    ''' queried.
    ''' </summary>
    Private Enum TOKEN_INFO_CLASS As Integer
        TokenUser = 1
        TokenGroups
        TokenPrivileges
        TokenOwner
        TokenPrimaryGroup
        TokenDefaultDacl
        TokenSource
        TokenType
        TokenImpersonationLevel
        TokenStatistics
        TokenRestrictedSids
        TokenSessionId
        TokenGroupsAndPrivileges
        TokenSessionReference
        TokenSandBoxInert
        TokenAuditPolicy
        TokenOrigin
        TokenElevationType
        TokenLinkedToken
        TokenElevation
        TokenHasRestrictions
        TokenAccessInformation
        TokenVirtualizationAllowed
        TokenVirtualizationEnabled
        TokenIntegrityLevel
        TokenUIAccess
        TokenMandatoryPolicy
        TokenLogonSid
        MaxTokenInfoClass
    End Enum
    Private Enum TOKEN_ELEVATION_TYPE As Integer
        TokenElevationTypeDefault = 1
        TokenElevationTypeFull
        TokenElevationTypeLimited
    End Enum
    Private Structure LUID
        Public LowPart As UInteger
        Public HighPart As UInteger
    End Structure

    Private Structure LUID_AND_ATTRIBUTES
        Public Luid As LUID
        Public Attributes As UInteger
    End Structure

    Private Structure TOKEN_PRIVILEGES
        Public PrivilegeCount As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Public Privileges() As LUID_AND_ATTRIBUTES
    End Structure

    Public Shared Function IsRunningAsAdmin() As Boolean
        Return My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator)
    End Function

    ''' <summary>
    ''' Returns True at once for an administrator. Otherwise, on OS major version 6 or above, it
    ''' returns True only when the token's elevation type is Limited or Full, so a Default token
    ''' gives False. On older versions the else branch returns IsAdmin, which is already known to be
    ''' False there.
    ''' </summary>
    Public Shared Function CanElevateToAdmin() As Boolean
        Dim RetVal As Boolean
        Dim IsAdmin As Boolean = IsRunningAsAdmin()
        If IsAdmin = True Then
            Return True
        End If
        Dim ReturnLengt As UInt32
        Dim ElvType As TOKEN_ELEVATION_TYPE
        Dim hToken As IntPtr
        If Environment.OSVersion.Version.Major > 5 Then
            Try
                Dim hElvTypeResult As IntPtr = Marshal.AllocHGlobal(INT_SIZE)
                OpenProcessToken(GetCurrentProcess(), TOKEN_QUERY, hToken)
                GetTokenInformation(hToken, TOKEN_INFO_CLASS.TokenElevationType, hElvTypeResult, INT_SIZE, ReturnLengt)
                ElvType = CType(Marshal.ReadInt32(hElvTypeResult), TOKEN_ELEVATION_TYPE)
                Marshal.FreeHGlobal(hElvTypeResult)
                ' A raw value of 3 maps to Limited and yields True, while 1 (Default) yields
                ' False.
                RetVal = (ElvType = TOKEN_ELEVATION_TYPE.TokenElevationTypeLimited OrElse ElvType = TOKEN_ELEVATION_TYPE.TokenElevationTypeFull)
            Catch ex As Exception
                ' Any managed exception from the token calls or the marshalling is reported as not
                ' elevatable rather than thrown.
                RetVal = False
            End Try
        Else
            Return IsAdmin
        End If
        Return RetVal
    End Function

    Public Shared Function RunningStandardButCanElevate() As Boolean
        ' And does not short-circuit, so both operands are evaluated; the result is True only for
        ' a non-administrator whose token type is Limited or Full.
        Return (CanElevateToAdmin() And (Not IsRunningAsAdmin()))
    End Function

    ''' <summary>
    ''' Enables or disables one privilege by name in the current process token; each of the three
    ''' native steps that fails throws a Win32Exception carrying its error code.
    ''' </summary>
    Public Shared Sub SetPrivilege(ByVal PrivilegeName As String, ByVal EnablePrivilege As Boolean)
        Dim hproc As IntPtr, htok As IntPtr
        Dim ReturnedErrorCode As Int32 = 0

        Dim PrivLuid As LUID
        If LookupPrivilegeValue(Nothing, PrivilegeName, PrivLuid) = False Then
            ReturnedErrorCode = Marshal.GetLastWin32Error()
            Throw New Win32Exception(ReturnedErrorCode, "LookupPrivilegeValue failed with error " + ReturnedErrorCode.ToString() + ".")
        End If

        hproc = Process.GetCurrentProcess().Handle

        If OpenProcessToken(hproc, 40, htok) = False Then
            ReturnedErrorCode = Marshal.GetLastWin32Error()
            Throw New Win32Exception(ReturnedErrorCode, "OpenProcessToken failed with error " + ReturnedErrorCode.ToString() + ".")
        End If

        Try
            Dim p As New LUID_AND_ATTRIBUTES()
            p.Luid = PrivLuid

            If EnablePrivilege = True Then
                p.Attributes = 2UI
            Else
                p.Attributes = 0UI
            End If
            Dim tp As New TOKEN_PRIVILEGES()
            tp.PrivilegeCount = 1
            ' Upper bound 0 gives a one-element array, which matches PrivilegeCount and the
            ' marshalled SizeConst of 1.
            tp.Privileges = New LUID_AND_ATTRIBUTES(0) {}
            tp.Privileges(0) = p
            Dim tokPrev As New TOKEN_PRIVILEGES
            tokPrev.Privileges = New LUID_AND_ATTRIBUTES(tp.PrivilegeCount) {}

            ' BufferLength comes from the marshalled size of TOKEN_PRIVILEGES, 16 bytes, not from
            ' the managed array length.
            ' It also succeeds when the privilege is not held; its last error is then 1300
            ' (ERROR_NOT_ALL_ASSIGNED).
            If AdjustTokenPrivileges(htok, False, tp, Marshal.SizeOf(tokPrev), tokPrev, Nothing) = False OrElse Marshal.GetLastWin32Error() = 1300 Then
                ReturnedErrorCode = Marshal.GetLastWin32Error()
                Throw New Win32Exception(ReturnedErrorCode, "AdjustTokenPrivileges failed with error " + ReturnedErrorCode.ToString() + ".")
            End If
        Finally
            ' Runs whether or not the adjustment threw, so the token handle opened above is
            ' released on error paths too.
            CloseHandle(htok)
        End Try
    End Sub

End Class
