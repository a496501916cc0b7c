Imports System.Runtime.InteropServices
Imports System.Text

' Win32 declarations used by the cache
Friend Class ApiHelper
    ''' <summary>
    ''' Page protection flag for CreateFileMapping, giving read and write access to the view.
    ''' </summary>
    Friend Const PAGE_READWRITE As Integer = 4
    Friend Const SECURITY_WORLD_RID As Integer = 0
    Friend Const ACL_REVISION As Byte = 2
    ''' <summary>
    ''' WRITE_DAC, WRITE_OWNER and GENERIC_ALL are single access-mask bits, so they can be combined
    ''' with Or into the mask passed to the ACE functions.
    ''' </summary>
    Friend Const WRITE_DAC As Integer = &H40000
    Friend Const WRITE_OWNER As Integer = &H80000
    Friend Const GENERIC_ALL As Integer = &H10000000
    Friend Const SECURITY_DESCRIPTOR_REVISION As Integer = 1
    Friend Const SYNCHRONIZE As Integer = &H100000
    Friend Const STANDARD_RIGHTS_REQUIRED As Integer = &HF0000
    Friend Const MUTANT_QUERY_STATE As Integer = 1
    ''' <summary>
    ''' Equals STANDARD_RIGHTS_REQUIRED Or SYNCHRONIZE Or MUTANT_QUERY_STATE, that is &amp;HF0000 Or
    ''' &amp;H100000 Or 1 = &amp;H1F0001.
    ''' </summary>
    Friend Const MUTEX_ALL_ACCESS As Integer = &H1F0001
    Friend Const MUTEX_MODIFY_STATE As Integer = 1
    Friend Const STATUS_ABANDONED_WAIT_0 As Integer = &H80
    Friend Const STATUS_WAIT_0 As Integer = 0
    Friend Const WAIT_TIMEOUT As Integer = &H102
    ''' <summary>
    ''' Same value as STATUS_ABANDONED_WAIT_0; Mutex.Wait compares the WaitForSingleObject result
    ''' against this one.
    ''' </summary>
    Friend Const WAIT_ABANDONED As Integer = &H80
    Friend Const WAIT_OBJECT_0 As Integer = 0
    ''' <summary>
    ''' As a signed Integer, -1 has all 32 bits set, which WaitForSingleObject reads as waiting with
    ''' no time limit.
    ''' </summary>
    Friend Const INFINITE As Integer = -1
    Private Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = &H1000

    ''' <summary>
    ''' Returns nonzero on success; Mutex.Create throws on a zero result.
    ''' </summary>
    Friend Declare Function InitializeSecurityDescriptor Lib "advapi32.dll" (ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, ByVal dwRevision As Integer) As Integer

    ''' <summary>
    ''' The BOOL arguments are passed as Integer, so 1 and 0 stand for true and false.
    ''' </summary>
    Friend Declare Function SetSecurityDescriptorDacl Lib "advapi32.dll" (ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, ByVal bDaclPresent As Integer, ByVal pDacl As IntPtr, ByVal bDaclDefaulted As Integer) As Integer

    ''' <summary>
    ''' Only the first nSubAuthorityCount of the eight sub-authorities are used; the SID returned
    ''' through lpPSid has to be released with FreeSid.
    ''' </summary>
    Friend Declare Function AllocateAndInitializeSid Lib "advapi32.dll" (ByRef pIdentifierAuthority As SID_IDENTIFIER_AUTHORITY, ByVal nSubAuthorityCount As Byte, ByVal nSubAuthority0 As Integer, ByVal nSubAuthority1 As Integer, ByVal nSubAuthority2 As Integer, ByVal nSubAuthority3 As Integer, ByVal nSubAuthority4 As Integer, ByVal nSubAuthority5 As Integer, ByVal nSubAuthority6 As Integer, ByVal nSubAuthority7 As Integer, ByRef lpPSid As IntPtr) As Integer

    Friend Declare Function GetLengthSid Lib "advapi32.dll" (ByVal pSid As IntPtr) As Integer

    Friend Declare Function IsValidSid Lib "advapi32.dll" (ByVal pSid As IntPtr) As Integer

    ''' <summary>
    ''' Callers pass the first element of a byte buffer so the native call receives its address;
    ''' nAclLength gives that buffer's size in bytes.
    ''' </summary>
    Friend Declare Function InitializeAcl Lib "advapi32.dll" (ByRef pAcl As Byte, ByVal nAclLength As Integer, ByVal dwAclRevision As Integer) As Integer

    Friend Declare Function AddAccessDeniedAce Lib "advapi32.dll" (ByRef pAcl As Byte, ByVal dwAceRevision As Integer, ByVal AccessMask As Integer, ByVal pSid As IntPtr) As Integer

    Friend Declare Function AddAccessAllowedAce Lib "advapi32.dll" (ByRef pAcl As Byte, ByVal dwAceRevision As Integer, ByVal AccessMask As Integer, ByVal pSid As IntPtr) As Integer

    ''' <summary>
    ''' Declare marshals strings as ANSI by default, which matches the A entry point. Returns the
    ''' handle as an Integer, zero on failure.
    ''' </summary>
    Friend Declare Function CreateMutex Lib "kernel32" Alias "CreateMutexA" (ByRef lpMutexAttributes As SECURITY_ATTRIBUTES, ByVal bInitialOwner As Integer, ByVal lpName As String) As Integer

    Friend Declare Sub FreeSid Lib "advapi32.dll" (ByVal pSid As IntPtr)

    Friend Declare Function GetSidIdentifierAuthority Lib "advapi32.dll" (ByVal pSid As IntPtr) As IntPtr

    Friend Declare Function ReleaseMutex Lib "kernel32" (ByVal hMutex As Integer) As Integer

    Friend Declare Function OpenMutex Lib "kernel32" Alias "OpenMutexA" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal lpName As String) As Integer

    Friend Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer

    ''' <summary>
    ''' The maximum size is split into a high and a low 32-bit half; a named mapping that already
    ''' exists is opened rather than created.
    ''' </summary>
    Public Declare Function CreateFileMapping Lib "kernel32" Alias "CreateFileMappingA" (ByVal hFile As IntPtr, ByRef lpFileMappingAttributes As SECURITY_ATTRIBUTES, ByVal flProtect As Integer, ByVal dwMaximumSizeHigh As Integer, ByVal dwMaximumSizeLow As Integer, ByVal lpName As String) As Integer

    Public Declare Function OpenFileMapping Lib "kernel32" Alias "OpenFileMappingA" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal lpName As String) As Integer

    ''' <summary>
    ''' SetLastError lets Marshal.GetLastWin32Error read the failure code after an IntPtr.Zero
    ''' result.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="MapViewOfFile", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function MapViewOfFile(ByVal hFileMappingObject As Integer, ByVal dwDesiredAccess As Integer, ByVal dwFileOffsetHigh As Integer, ByVal dwFileOffsetLow As Integer, ByVal dwNumberOfBytesToMap As Integer) As IntPtr
    End Function

    <DllImport("kernel32", EntryPoint:="UnmapViewOfFile")> _
    Friend Shared Function UnmapViewOfFile(ByVal lpBaseAddress As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Mutex passes its Integer handle wrapped in a new IntPtr.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="CloseHandle", SetLastError:=True)> _
    Friend Shared Function CloseHandle(ByVal hFile As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Reached only through GetWin32ErrorMessage, which supplies a StringBuilder of the capacity
    ''' given in nSize.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="FormatMessage")> _
    Private Shared Function FormatMessage(ByVal dwFlags As Integer, ByVal lpSource As IntPtr, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As StringBuilder, ByVal nSize As Integer, ByVal Arguments As IntPtr) As Integer
    End Function

    ' Returns the address of a pinned copy of the object. The copy stays pinned until the caller
    ' frees lcHandle, once the native call that reads it has returned.
    Friend Shared Function VarPtr(ByVal o As Object, ByRef lcHandle As GCHandle) As IntPtr
        ' Pinning needs an object with a blittable layout; otherwise Alloc throws
        ' ArgumentException.
        lcHandle = GCHandle.Alloc(o, GCHandleType.Pinned)
        Return lcHandle.AddrOfPinnedObject()
    End Function

    ' Returns the system message of a Win32 error code
    Friend Shared Function GetWin32ErrorMessage(ByVal lcError As Integer) As String
        Dim lcLength As Integer
        Dim lcBuffer As New StringBuilder(1024)
        ' Language id 0 lets the system choose the message language; 1024 is the same as the
        ' buffer's capacity.
        lcLength = FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, IntPtr.Zero, lcError, 0, lcBuffer, 1024, IntPtr.Zero)
        ' FormatMessage returns the number of characters written, so the text is cut to that
        ' length; on failure it returns 0 and the result is an empty string.
        Return lcBuffer.ToString(0, lcLength)
    End Function

    ''' <summary>
    ''' The SID begins at SidStart and continues past the end of the structure, inside the same ACL
    ''' buffer.
    ''' </summary>
    Friend Structure ACCESS_ALLOWED_ACE
        Friend Header As ACE_HEADER
        Friend Mask As Integer
        Friend SidStart As Integer
    End Structure

    Friend Structure ACCESS_DENIED_ACE
        Friend Header As ACE_HEADER
        Friend Mask As Integer
        Friend SidStart As Integer
    End Structure

    Friend Structure ACE_HEADER
        Friend AceStructure As Byte
        Friend AceFlags As Byte
        ''' <summary>
        ''' AceSize is the total size of the ACE, including its SID.
        ''' </summary>
        Friend AceSize As Short
    End Structure

    ''' <summary>
    ''' Header of an ACL buffer; its ACEs follow it in the same buffer, and AclSize covers the whole
    ''' buffer.
    ''' </summary>
    Friend Structure ACL
        Friend AclRevision As Byte
        Friend Sbz1 As Byte
        Friend AclSize As Short
        Friend AceCount As Short
        Friend Sbz2 As Short
    End Structure

    Friend Structure SECURITY_ATTRIBUTES
        Friend nLength As Integer
        Friend lpSecurityDescriptor As IntPtr
        Friend bInheritHandle As Integer
    End Structure

    Friend Structure SECURITY_DESCRIPTOR
        Friend Revision As Byte
        Friend Sbz1 As Byte
        Friend Control As Integer
        Friend Owner As Integer
        Friend Group As Integer
        Friend Sacl As ACL
        Friend Dacl As ACL
    End Structure

    Friend Structure SID_IDENTIFIER_AUTHORITY
        ''' <summary>
        ''' ByValArray with SizeConst 6 marshals Value inline as six bytes, the layout of the native
        ''' identifier authority.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6, ArraySubType:=UnmanagedType.U1)> _
        Friend Value() As Byte
    End Structure
End Class
