Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices

' Ajout basique d'un cache
Public NotInheritable Class Cache
    Implements IDisposable

    ''' Nom du cache
    Private m_strCacheName As String = ""

    ''' Liste des caches mis en place
    Private m_objCache As New Hashtable()

    Public Sub New(ByVal lcCacheName As String)
        MyBase.New()

        m_strCacheName = lcCacheName
    End Sub

    ' Ensure the key is not null/empty and not too long.
    Private Sub ValidateKey(ByVal lcKey As String)
        ' Make sure that the lcKey is not null
        If [Object].Equals(lcKey, Nothing) OrElse lcKey.Length = 0 Then
            Throw New ArgumentNullException("lcKey is null or empty.")
        End If

        ' The lcKey cannot exceed 100 characters, to stay compatible
        ' with the Mutex name restrictions.
        lcKey = lcKey.Trim()
        If lcKey.Length > 100 Then
            Throw New ArgumentException("lcKey is too long.")
        End If
    End Sub

    ' Constructs the mutex name given a lcKey name
    Private Function GetMutexHandleName(ByVal lcKey As String) As String
        Return m_strCacheName & "mutex_" & lcKey
    End Function

    ' Constructs the file mapping name given a lcKey name
    Private Function GetFileMappingName(ByVal lcKey As String) As String
        Return m_strCacheName & "mmf_" & lcKey
    End Function

    ' Serializes a given lcKey/lcValue into a MMF
    Public Sub Assign(ByVal lcKey As String, ByVal lcData As Object)
        Dim lcMemoryFormatter As BinaryFormatter = Nothing
        Dim lcStream As MemoryStream = Nothing
        Dim lcMutex As Mutex = Nothing
        Dim hFileMapping As Integer = 0
        Dim located As IntPtr

        ' Ensure a lcKey is provided
        ValidateKey(lcKey)

        ' Ensure a lcValue is provided
        If [Object].Equals(lcData, Nothing) Then
            Throw New ArgumentNullException("lcData is null.")
        End If

        Try
            ' Serialize the lcValue to a MemoryStream
            lcStream = New MemoryStream()
            lcMemoryFormatter = New BinaryFormatter()
            lcMemoryFormatter.Serialize(lcStream, lcData)
            lcStream.Seek(0, SeekOrigin.Begin)

            ' Ensure only one client can access the memory mapped file
            ' at a time. Note that an application could have a Mutex field
            ' for performance. When using a Mutex across threads or 
            ' processes it's a good idea to give it a security descriptor
            ' with reasonable rights.
            lcMutex = New Mutex(GetMutexHandleName(lcKey))
            lcMutex.Wait()


            ' If the file mapping already exists, release it first
            If m_objCache.ContainsKey(GetFileMappingName(lcKey)) Then
                Remove(lcKey)
            End If


            ' CreateFileMapping gives the new MMF the default security
            ' descriptor of the current process token.
            Dim lcSecurityAttrs As New ApiHelper.SECURITY_ATTRIBUTES()
            With lcSecurityAttrs
                .nLength = Marshal.SizeOf(lcSecurityAttrs)
                .bInheritHandle = 0
                .lpSecurityDescriptor = IntPtr.Zero
            End With

            ' Create a MMF with the default access rights of the current
            ' user. Note that the MMF is created with a maximum size
            ' which greatly simplifies the need for size management
            hFileMapping = ApiHelper.CreateFileMapping( _
                New IntPtr(-1), _
                lcSecurityAttrs, _
                ApiHelper.PAGE_READWRITE, _
                0, _
                CInt(lcStream.Length + 4), _
                GetFileMappingName(lcKey) _
                )
            If hFileMapping = 0 Then
                Throw New IOException( _
                    "CreateFileMapping failed: " & _
                    ApiHelper.GetWin32ErrorMessage(Marshal.GetLastWin32Error()))
            End If

            m_objCache(GetFileMappingName(lcKey)) = hFileMapping

            ' Map the file
            located = ApiHelper.MapViewOfFile( _
                hFileMapping, _
                Win32FileMapAccess.FILE_MAP_ALL_ACCESS, _
                0, _
                0, _
                CInt(lcStream.Length) + 4 _
                )

            ' Ensure the viewed file is mapped
            If [Object].Equals(located, IntPtr.Zero) Then
                Throw New IOException( _
                    "MapViewOfFile failed: " & _
                    ApiHelper.GetWin32ErrorMessage(Marshal.GetLastWin32Error()))
            End If

            Marshal.WriteInt32(located, 0, CInt(lcStream.Length))

            ' Write the serialized lcValue to the MMF
            Dim i As Integer
            Dim intWrittenBytes As Integer = 4
            Dim bytData(1023) As Byte

            ' Copy the stream to the MMF
            Do
                i = lcStream.Read(bytData, 0, bytData.Length)
                If i > 0 Then
                    Marshal.Copy(bytData, 0, New IntPtr(located.ToInt64() + intWrittenBytes), i)
                    intWrittenBytes = intWrittenBytes + i
                End If
            Loop While i = bytData.Length
        Finally
            ' Free the memory allocated to view the file
            If Not [Object].Equals(located, IntPtr.Zero) Then
                ApiHelper.UnmapViewOfFile(located)
            End If

            ' Release the mutex
            If Not [Object].Equals(lcMutex, Nothing) Then
                lcMutex.Release()
                lcMutex.Close()
            End If

            ' Close the stream
            If Not [Object].Equals(lcStream, Nothing) Then
                lcStream.Close()
            End If

        End Try
    End Sub


    ' Deserializes a given object from the provided key
    Public Function Contents(ByVal lcKey As String) As Object
        Dim hFileMapping As Integer = 0
        Dim located As IntPtr
        Dim lcMutex As Mutex = Nothing
        Dim retValue As Object = Nothing
        Dim lcStream As MemoryStream = Nothing
        Dim bytData As Byte()

        ' Ensure a lcKey is provided
        ValidateKey(lcKey)


        ' Ensure only one client can access the memory mapped file
        ' at a time
        lcMutex = New Mutex(GetMutexHandleName(lcKey))

        Try
            lcMutex.Wait()

            ' Open the file
            hFileMapping = ApiHelper.OpenFileMapping( _
                Win32FileMapAccess.FILE_MAP_READ, _
                0, _
                GetFileMappingName(lcKey) _
                )

            ' Ensure the MMF was opened and the lcKey could be found
            If hFileMapping <= 0 Then
                Return -1
            End If

            ' Read the lcValue from the memory mapped file
            Dim lcBinaryReader As BinaryReader = Nothing
            Dim lcLength As Integer = 0

            Try
                located = ApiHelper.MapViewOfFile( _
                    hFileMapping, _
                    Win32FileMapAccess.FILE_MAP_READ, _
                    0, _
                    0, _
                    4 _
                    )

                ' Ensure we have a valid pointer
                If [Object].Equals(located, IntPtr.Zero) Then
                    Throw New IOException( _
                        "MapViewOfFailed failed: " & _
                        ApiHelper.GetWin32ErrorMessage(Marshal.GetLastWin32Error()))
                End If

                lcLength = Marshal.ReadInt32(located)
            Finally
                ' Close the reader
                If Not [Object].Equals(lcBinaryReader, Nothing) Then
                    lcBinaryReader.Close()
                End If

                ApiHelper.CloseHandle(New IntPtr(hFileMapping))

                If Not [Object].Equals(located, IntPtr.Zero) Then
                    ApiHelper.UnmapViewOfFile(located)
                End If
            End Try

            ' If lcLength == 0 then the file was just created
            If lcLength = 0 Then
                Return Nothing
            End If

            ' Retrieve live lcValue
            hFileMapping = ApiHelper.OpenFileMapping( _
                Win32FileMapAccess.FILE_MAP_READ, _
                0, _
                GetFileMappingName(lcKey) _
                )

            ' Ensure the MMF was opened and the lcKey could be found
            If hFileMapping <= 0 Then
                Throw New IOException( _
                    "OpenFileMapping failed: " & _
                    ApiHelper.GetWin32ErrorMessage(Marshal.GetLastWin32Error()))
            End If

            Try
                ' Map the length header and the data behind it
                located = ApiHelper.MapViewOfFile( _
                    hFileMapping, _
                    Win32FileMapAccess.FILE_MAP_READ, _
                    0, _
                    0, _
                    lcLength + 4 _
                    )

                ' Ensure we have a valid pointer
                If [Object].Equals(located, IntPtr.Zero) Then
                    Dim lcError As Integer = Marshal.GetLastWin32Error()
                    Throw New IOException(lcError.ToString())
                End If

                bytData = New Byte(lcLength) {}
                Marshal.Copy(New IntPtr(located.ToInt64 + 4), bytData, 0, lcLength)

                ' Once we read a resource, we need to "rewind" the stream 
                ' to the beginning. To avoid complex logic, we will load the
                ' data into a MemoryStream from an array of bytes
                lcStream = New MemoryStream(bytData)
                lcStream.Seek(0, SeekOrigin.Begin)

                Dim lcBinaryFormatter As New BinaryFormatter()
                retValue = lcBinaryFormatter.Deserialize(lcStream)

                lcStream.Close()
            Finally
                ApiHelper.CloseHandle(New IntPtr(hFileMapping))

                If Not [Object].Equals(located, IntPtr.Zero) Then
                    ApiHelper.UnmapViewOfFile(located)
                End If
            End Try

            Return retValue
        Finally
            lcMutex.Release()
            lcMutex.Close()
        End Try
    End Function

    Public Sub Remove(ByVal lcKey As String)
        Dim i As Integer
        Dim lcMutex As Mutex = Nothing

        lcMutex = New Mutex(GetMutexHandleName(lcKey))

        Try
            lcMutex.Wait()

            If m_objCache.ContainsKey(GetFileMappingName(lcKey)) Then
                i = m_objCache(GetFileMappingName(lcKey))
                ApiHelper.CloseHandle(New IntPtr(i))
                m_objCache.Remove(GetFileMappingName(lcKey))
            End If
        Finally
            lcMutex.Release()
            lcMutex.Close()
        End Try
    End Sub

    ' When the object is disposed, walk the lcKey array to remove all the MMF objects
    Public Sub Dispose() Implements IDisposable.Dispose
        ' GC.SuppressFinalize prevents the object's Finalize method
        ' from running, which improves performance. However, failing
        ' to call GC.SuppressFinalize does not affect correctness.
        GC.SuppressFinalize(Me)
        Dispose(True)
    End Sub

    ' The real "dispose"
    Private Sub Dispose(ByVal lcDisposing As Boolean)
        SyncLock Me
            If Not lcDisposing OrElse m_objCache.Count <= 0 Then Return
            Dim lcKeys(m_objCache.Count - 1) As String
            m_objCache.Keys.CopyTo(lcKeys, 0)

            Dim iLoop As Integer

            For iLoop = 0 To lcKeys.GetUpperBound(0)
                Remove(lcKeys(iLoop))
            Next
        End SyncLock
    End Sub

End Class
