Imports System.Runtime.InteropServices
''' <summary>
''' Crée un objet Mutex pour plusieurs process en windows.
''' </summary>
Friend NotInheritable Class Mutex
    Implements IDisposable

#Region "Properties"

#Region "Private Variables"
    ''' <summary>
    ''' handle de l'objet mutex
    ''' </summary>
    Private mMutex As Integer = 0
    ''' <summary>
    ''' Nom de l'objet créé
    ''' </summary>
    Private mName As String = ""
#End Region

#End Region

    ''' <summary>
    ''' Constructeur
    ''' </summary>
    ''' <param name="lcName">Nom de l'objet créé</param>
    Public Sub New(ByVal lcName As String)
        mName = lcName
    End Sub

    ''' <summary>
    ''' Création de l'objet mutex
    ''' </summary>
    Private Sub Create()
        Dim result As Integer

        Dim sd As ApiHelper.SECURITY_DESCRIPTOR = Nothing

        Dim saNullSecurityAttributes As IntPtr = IntPtr.Zero

        ' The revision is the only one InitializeSecurityDescriptor accepts. A zero result
        ' means failure, and the Win32 error text is thrown.
        result = ApiHelper.InitializeSecurityDescriptor(sd, ApiHelper.SECURITY_DESCRIPTOR_REVISION)
        If result = 0 Then
            Throw New Exception("InitializeSecurityDescriptor failed: " & ApiHelper.GetWin32ErrorMessage(Marshal.GetLastWin32Error()))
        End If

        ' A DACL that is present (1) but null (zero pointer) grants every access, so processes
        ' under other accounts can open the same named mutex.
        result = ApiHelper.SetSecurityDescriptorDacl(sd, 1, IntPtr.Zero, 0)

        If result = 0 Then
            Throw New Exception("SetSecurityDescriptorDacl failed: " & ApiHelper.GetWin32ErrorMessage(Marshal.GetLastWin32Error()))
        End If


        Dim sa As ApiHelper.SECURITY_ATTRIBUTES = New ApiHelper.SECURITY_ATTRIBUTES
        ' nLength must hold the structure size before CreateMutex reads it.
        sa.nLength = Marshal.SizeOf(sa)
        sa.bInheritHandle = 0
        Dim lcHandle As GCHandle
        sa.lpSecurityDescriptor = ApiHelper.VarPtr(sd, lcHandle)

        ' With initial owner 0, creating the mutex takes no ownership; Wait takes it afterwards.
        ' If a mutex of that name already exists, it is opened instead.
        mMutex = ApiHelper.CreateMutex(sa, 0, mName)
        lcHandle.Free()

        If mMutex = 0 Then
            Throw New Exception("CreateMutex failed: " & Marshal.GetLastWin32Error().ToString())
        End If

    End Sub

    ''' <summary>
    ''' Attente de verrouillage de l'objet
    ''' </summary>
    Public Sub Wait()
        Create()

        ' INFINITE waits without limit. WAIT_OBJECT_0 means ownership was obtained; WAIT_ABANDONED
        ' means the previous owner ended without releasing it.
        Dim waitResult As Integer = ApiHelper.WaitForSingleObject(mMutex, ApiHelper.INFINITE)
        Select Case waitResult
            Case ApiHelper.WAIT_OBJECT_0

            Case ApiHelper.WAIT_TIMEOUT
                Throw New Exception("Timed out waiting for mutex-ownership.")
            Case ApiHelper.WAIT_ABANDONED
                Throw New Exception("WAIT_ABANDONED returned by WaitForSingleObject")
            Case Else
                Throw New Exception("Unexpected result returned by WaitForSingleObject")
        End Select
    End Sub

    ''' <summary>
    ''' Déverrouillage de l'objet
    ''' </summary>
    Public Sub Release()
        If mMutex <> 0 Then

            If ApiHelper.ReleaseMutex(mMutex) = 0 Then
                Throw New Exception("ReleaseMutex failed: " & Marshal.GetLastWin32Error().ToString())
            End If
            ' The handle is closed here, since Dispose skips a zeroed handle.
            ApiHelper.CloseHandle(New System.IntPtr(mMutex))
            mMutex = 0

        End If
    End Sub

#Region "IDisposable Members"

    ''' <summary>
    ''' enable the garbage collector to release windows library resources before exiting.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        GC.SuppressFinalize(Me)

        Dispose(True)

    End Sub

    ''' <summary>
    ''' Libération des ressources systèmes demandée par l'objet
    ''' </summary>
    Private Sub Dispose(ByVal lcDisposing As Boolean)
        ' Locking on the instance makes concurrent calls close the handle at most once.
        SyncLock (Me)

            If mMutex <> 0 Then
                ApiHelper.CloseHandle(New System.IntPtr(mMutex))

                mMutex = 0
            End If
        End SyncLock

    End Sub


    Public Sub Close()
        Dispose()
    End Sub

#End Region

End Class
