' Shares a named block of memory between processes. Open creates or attaches to a paging-file
' mapping called MemoryName, maps it into this process, and reports whether this process created
' the companion named mutex (Master) or found it already there (Subsidiary). The block starts with
' a 4-byte header that DataExists reads and ResetMemory clears; every Read and Write offset is
' counted from just past that header, so StartIndex 0 is the fifth byte of the view. The typed
' Read and Write methods each take Mu, turn SharePoint into an address in the width of the
' process, access the memory through Marshal, release Mu in Finally, and turn any exception into a
' default return; ReadBitmap and the image Write are built from those methods. Open must succeed
' before any other member is used, and Close releases the view, the mutex and the mapping handle.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading

Public Class SharedMemory
    ''' <summary>
    ''' Base address of the mapped view, pointing at the 4-byte header, so a data address is
    ''' SharePoint + 4 + StartIndex. It stays zero until Open maps a view, which is what InitDone
    ''' tests.
    ''' </summary>
    Friend SharePoint As IntPtr '実体へのポインタ

    ''' <summary>
    ''' Mapping handle in 32-bit processes. Only one of the two handle fields is used, chosen by
    ''' Environment.Is64BitProcess in both Open and Close, and zero means no handle is held.
    ''' </summary>
    Private FileHandle_x86 As Int32 '実体へのファイルハンドル
    ''' <summary>
    ''' Mapping handle in 64-bit processes, held at the width the Int64 overloads of the API calls
    ''' take.
    ''' </summary>
    Private FileHandle_x64 As Int64 '実体へのファイルハンドル
    ''' <summary>
    ''' Named mutex MemoryName &amp; ShareMemConst.MUEX, shared by every process that opens the same
    ''' memory. Whether it already existed decides Master or Subsidiary in Open, and each typed read
    ''' or write holds it for one access.
    ''' </summary>
    Friend Mu As Mutex '多重書込制御用ミューテックス

    '実体の生成
#Region "CreateFileMapping"
    ''' <summary>
    ''' With hFile = -1 the mapping is backed by the system paging file rather than a disk file, and
    ''' if a mapping named lpName already exists the call opens that one instead, so all processes
    ''' using the name share one block. The overload is picked by the type of the first argument, -1
    ''' or -1L.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="CreateFileMapping", CharSet:=CharSet.Unicode)>
    Private Shared Function CreateFileMapping(ByVal hFile As Integer,
                                              ByVal lpFileMappigAttributes As Int32,
                                              ByVal flProtect As Int32,
                                              ByVal dwMaximumSizeHigh As Int32,
                                              ByVal dwMaximumSizeLow As Int32,
                                              ByVal lpName As String) As Int32
    End Function
    <DllImport("kernel32.dll", EntryPoint:="CreateFileMapping", CharSet:=CharSet.Unicode)>
    Private Shared Function CreateFileMapping(ByVal hFile As Int64,
                                              ByVal lpFileMappigAttributes As Int32,
                                              ByVal flProtect As Int32,
                                              ByVal dwMaximumSizeHigh As Int32,
                                              ByVal dwMaximumSizeLow As Int32,
                                              ByVal lpName As String) As Int32
    End Function
#End Region
    '実体へポインタの取得
#Region "MapViewOfFile"
    ''' <summary>
    ''' A byte count of 0 maps the whole mapping from offset 0, so the view covers the header and
    ''' all DataLength bytes.
    ''' </summary>
    Private Declare Function MapViewOfFile Lib "kernel32" Alias "MapViewOfFile" (ByVal hFileMappingObject As Int32,
                                                                                 ByVal dwDesiredAccess As Int32,
                                                                                 ByVal dwFileOffsetHigh As Int32,
                                                                                 ByVal dwFileOffsetLow As Int32,
                                                                                 ByVal dwNumberOfBytesToMap As Int32) As IntPtr
    Private Declare Function MapViewOfFile Lib "kernel32" Alias "MapViewOfFile" (ByVal hFileMappingObject As Int64,
                                                                                 ByVal dwDesiredAccess As Int32,
                                                                                 ByVal dwFileOffsetHigh As Int32,
                                                                                 ByVal dwFileOffsetLow As Int32,
                                                                                 ByVal dwNumberOfBytesToMap As Int32) As IntPtr
#End Region
    'ファイルハンドルのクローズ
    Private Declare Function CloseHandle Lib "kernel32" Alias "CloseHandle" (ByVal hObject As Int32) As Int32
    Private Declare Function CloseHandle Lib "kernel32" Alias "CloseHandle" (ByVal hObject As Int64) As Int32
    'ポインタのクローズ
    Private Declare Function UnmapViewOfFile Lib "kernel32" Alias "UnmapViewOfFile" (ByVal lpBaseAddress As IntPtr) As Int32
    ''' <summary>
    ''' Does nothing; the object cannot be used until Open succeeds, because every accessor
    ''' dereferences SharePoint and Mu.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Result of Open, numbered as in its summary.
    ''' </summary>
    Public Enum ReturnType
        Master = 0
        Subsidiary = 1
        Fail = 2
    End Enum
    ''' <summary>
    ''' 実体の生成
    ''' </summary>
    ''' <param name="MemoryName">実体の名称</param>
    ''' <param name="DataLength">実体のサイズ</param>
    ''' <returns>  0:マスタープロセス
    '''            1:サブプロセス
    '''            2:エラー</returns>
    Public Function Open(ByVal MemoryName As String, ByVal DataLength As Integer) As ReturnType
        ' The branch picks the declaration overloads and handle field that match the pointer size
        ' of the process; both halves run the same steps.
        If Environment.Is64BitProcess() = True Then
            ' The size is DataLength plus the 4-byte header. For example, DataLength 100 gives 104
            ' bytes, so StartIndex 0 to 99 is in range for a byte and 0 to 96 for an Int32.
            FileHandle_x64 = CreateFileMapping(-1L, 0, &H4, 0, DataLength + 4, MemoryName)
            ' Zero is the failure result of CreateFileMapping; nothing is mapped and no mutex is
            ' made in that case.
            If FileHandle_x64 <> 0 Then
                SharePoint = MapViewOfFile(FileHandle_x64, &HF001F, 0, 0, 0) '実体へのポインタの取得
                ' The first process to reach this finds no mutex, creates it unowned and becomes
                ' Master; later processes open it and become Subsidiary. The mapping itself is
                ' shared either way.
                If Mutex.TryOpenExisting(MemoryName & ShareMemConst.MUEX, Mu) Then
                    Return ReturnType.Subsidiary
                Else
                    Mu = New Mutex(False, MemoryName & ShareMemConst.MUEX)
                    Return ReturnType.Master
                End If
            Else
                Return ReturnType.Fail
            End If
        Else
            ' Same sequence as the 64-bit branch, using the Int32 overloads and handle field.
            FileHandle_x86 = CreateFileMapping(-1, 0, &H4, 0, DataLength + 4, MemoryName)
            If FileHandle_x86 <> 0 Then
                SharePoint = MapViewOfFile(FileHandle_x86, &HF001F, 0, 0, 0) '実体へのポインタの取得
                If Mutex.TryOpenExisting(MemoryName & ShareMemConst.MUEX, Mu) Then
                    Return ReturnType.Subsidiary
                Else
                    Mu = New Mutex(False, MemoryName & ShareMemConst.MUEX)
                    Return ReturnType.Master
                End If
            Else
                Return ReturnType.Fail
            End If
        End If
    End Function

    ''' <summary>
    ''' 実体のクローズ
    ''' </summary>
    Public Sub Close()

        ' The view is released first, then the mutex, and the mapping handle last. Once every
        ' process has closed its view and handle, the system frees the paging-file memory.
        UnmapViewOfFile(SharePoint) 'ファイルマッピングの解放

        ' Mu is Nothing when Open returned Fail or was never called, so it is only disposed when
        ' set.
        If Not IsNothing(Mu) Then
            Mu.Dispose()  'ミューテックスの解放
        End If

        If Environment.Is64BitProcess() = True Then
            ' Zeroing the handle lets a second Close skip CloseHandle.
            If FileHandle_x64 <> 0 Then
                CloseHandle(FileHandle_x64) 'ファイルハンドルのクローズ
                FileHandle_x64 = 0
            End If
        Else
            If FileHandle_x86 <> 0 Then
                CloseHandle(FileHandle_x86) 'ファイルハンドルのクローズ
                FileHandle_x86 = 0
            End If
        End If

    End Sub
    ''' <summary>
    ''' 共有メモリの消去
    ''' </summary>
    Public Sub ResetMemory()
        ' A zero header is the state DataExists reports as no data, on 64-bit and 32-bit alike.
        ' This write is made without taking Mu.
        Marshal.WriteInt32(SharePoint, 0) '初期状態を示す書込み完了フラグのセット
    End Sub
    ''' <summary>
    ''' 共有メモリ書込み完了の確認
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property DataExists As Boolean

        Get
            ' The header is read while Mu is held, so a writer using the same mutex is never seen
            ' halfway through. Any exception is written to the debug output and gives False.
            Try
                Mu.WaitOne()
                ' ReadInt32 returns an Integer used as a condition, so any nonzero header value,
                ' positive or negative, counts as data present.
                If Marshal.ReadInt32(SharePoint) Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Debug.WriteLine(ex.ToString)
                Return False
            Finally
                Mu.ReleaseMutex()
            End Try

        End Get
    End Property
    ''' <summary>
    ''' 共有メモリ初期化の確認
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property InitDone As Boolean
        Get
            Try
                Mu.WaitOne()
                If Environment.Is64BitProcess() = True Then
                    ' Only the pointer is tested, not the memory. A mapped view makes SharePoint
                    ' above zero, while a failed or missing MapViewOfFile leaves it at zero and
                    ' gives False.
                    Return SharePoint.ToInt64 > &H0&
                Else
                    Return SharePoint.ToInt32 > &H0&
                End If
            Catch ex As Exception
                Debug.WriteLine(ex.ToString)
                Return False
            Finally
                Mu.ReleaseMutex()
            End Try
        End Get
    End Property
    ''' <summary>
    ''' 任意サイズの読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="length">サイズ</param>
    ''' <returns></returns>
    Public Function ReadBytes(ByVal StartIndex As Integer, ByVal length As Integer) As Byte()
        Try
            Mu.WaitOne()
            ' Upper bound length - 1 gives exactly length bytes; length 0 gives an empty array and
            ' copies nothing.
            Dim Wkdata(length - 1) As Byte
            If Environment.Is64BitProcess() = True Then
                ' Bytes are copied from the end of the header plus StartIndex. For example,
                ' StartIndex 10 with length 3 copies bytes 14 to 16 of the view.
                Marshal.Copy(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), Wkdata, 0, Wkdata.Length)
            Else
                Marshal.Copy(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), Wkdata, 0, Wkdata.Length)
            End If
            Return Wkdata
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            ' Callers get Nothing, not an empty array, when the copy fails.
            Return Nothing
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function

    ''' <summary>
    ''' ブール型の読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="No">Bit位置+(バイト位置*8)</param>
    ''' <returns></returns>
    Public Function ReadBoolean(ByVal StartIndex As Integer, ByVal No As Byte) As Boolean
        Try
            Mu.WaitOne()
            Dim ShareMem As Byte
            If Environment.Is64BitProcess() = True Then
                ' No selects one bit across consecutive bytes: byte No \ 8 after StartIndex, and
                ' bit No Mod 8 within it, counting from the least significant bit. For example, No
                ' = 13 reads byte StartIndex + 1 and tests mask 1 << 5 = 32. Because No is a Byte,
                ' the reachable bits span 32 bytes.
                ShareMem = Marshal.ReadByte(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex + (No \ 8)))
            Else
                ShareMem = Marshal.ReadByte(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex + (No \ 8)))
            End If
            Return (ShareMem And 1 << (No Mod 8)) > 0
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' バイト型(8Bit)の読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <returns></returns>
    Public Function ReadByte(ByVal StartIndex As Integer) As Byte
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' On failure the 0 returned cannot be told apart from a stored 0.
                Return Marshal.ReadByte(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex))
            Else
                Return Marshal.ReadByte(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex))
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return 0
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Char型(8Bit)の読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <returns></returns>
    Public Function ReadChar(ByVal StartIndex As Integer) As Char
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' Chr maps the byte to a character: 0 to 127 give the matching ASCII character,
                ' and higher values go through the current ANSI code page, the reverse of Asc in
                ' the Char Write.
                Return Chr(Marshal.ReadByte(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex)))
            Else
                Return Chr(Marshal.ReadByte(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex)))
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            ' Nothing as a Char is the null character ChrW(0).
            Return Nothing
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function

    ''' <summary>
    ''' Int16型(16Bit)の読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <returns></returns>
    Public Function ReadInt16(ByVal StartIndex As Integer) As Int16
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' Marshal reads in native byte order, the same order the Int16 Write uses. Because
                ' the header is 4 bytes, wider values are generally not aligned to their size, and
                ' Marshal reads accept unaligned addresses.
                Return Marshal.ReadInt16(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex))
            Else
                Return Marshal.ReadInt16(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex))
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            ' Nothing converts to 0 for value-type results, here and in the other numeric reads.
            Return Nothing
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' UInt16型(16Bit)の読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <returns></returns>
    Public Function ReadUInt16(ByVal StartIndex As Integer) As UInt16
        Dim Wkdata As New BaseStructure.Bit16_Base
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' The raw 16 bits are stored in Wkdata.S and the result is taken from Wkdata.U,
                ' the reverse of the UInt16 Write. A plain CUShort of the Int16 read would throw
                ' for any negative value.
                Wkdata.S = Marshal.ReadInt16(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex))
            Else
                Wkdata.S = Marshal.ReadInt16(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex))
            End If
            Return Wkdata.U
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return Nothing
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Int32型(32Bit)の読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <returns></returns>
    Public Function ReadInt32(ByVal StartIndex As Integer) As Int32
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' Four bytes at StartIndex to StartIndex + 3, so the last StartIndex in range is
                ' DataLength - 4.
                Return Marshal.ReadInt32(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex))
            Else
                Return Marshal.ReadInt32(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex))
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return Nothing
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' UInt32型(32Bit)の読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <returns></returns>
    Public Function ReadUInt32(ByVal StartIndex As Integer) As UInt32
        Dim Wkdata As New BaseStructure.Bit32_Base
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' Reads back what the UInt32 Write stored, passing through the same Bit32_Base
                ' fields in reverse order.
                Wkdata.L = Marshal.ReadInt32(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex))
            Else
                Wkdata.L = Marshal.ReadInt32(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex))
            End If
            Return Wkdata.D
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return Nothing
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Single型(32Bit 浮動小数点)の読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <returns></returns>
    Public Function ReadSingle(ByVal StartIndex As Integer) As Single
        Dim Wkdata As New BaseStructure.Bit32_Base
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' Pairs with the Single Write: four raw bytes go in through Wkdata.L and the
                ' result comes out of Wkdata.F.
                Wkdata.L = Marshal.ReadInt32(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex))
            Else
                Wkdata.L = Marshal.ReadInt32(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex))
            End If
            Return Wkdata.F
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return Nothing
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Int64型(64Bit)の読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <returns></returns>
    Public Function ReadLong(ByVal StartIndex As Integer) As Long
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' Eight bytes at StartIndex to StartIndex + 7, so the last StartIndex in range is
                ' DataLength - 8.
                Return Marshal.ReadInt64(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex))
            Else
                Return Marshal.ReadInt64(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex))
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return Nothing
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' UInt64型(64Bit)の読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <returns></returns>
    Public Function ReadULong(ByVal StartIndex As Integer) As ULong
        Dim Wkdata As New BaseStructure.Bit64_Base
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' Counterpart of the UInt64 Write, through Wkdata.Lng and Wkdata.ULng.
                Wkdata.Lng = Marshal.ReadInt64(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex))
            Else
                Wkdata.Lng = Marshal.ReadInt64(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex))
            End If
            Return Wkdata.ULng
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return Nothing
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Double型(64Bit 浮動小数点)の読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <returns></returns>
    Public Function ReadDouble(ByVal StartIndex As Integer) As Double
        Dim Wkdata As New BaseStructure.Bit64_Base
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' Counterpart of the Double Write: the eight bytes go in as Wkdata.Lng and the
                ' result is read from Wkdata.DF.
                Wkdata.Lng = Marshal.ReadInt64(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex))
            Else
                Wkdata.Lng = Marshal.ReadInt64(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex))
            End If
            Return Wkdata.DF
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return Nothing
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' 文字列の読込み
    ''' </summary>
    ''' <param name="StartIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <returns></returns>
    Public Function ReadString(ByVal StartIndex As Integer) As String
        Try
            Dim Length As Int32
            Dim Wkdata() As Byte
            Mu.WaitOne()

            If Environment.Is64BitProcess() = True Then
                ' The layout is a 4-byte byte count at StartIndex followed by the text bytes at
                ' StartIndex + 4, which is why the text address is the view base + 8.
                Length = Marshal.ReadInt32(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex)) '文字列長の取得
                Select Case Length
                    ' Only counts from 1 to 512 are decoded. A count of 0, a negative count or a
                    ' larger count returns an empty string, so a string that the Write stored with
                    ' more than 512 bytes reads back as empty.
                    Case 1 To 512
                        ReDim Wkdata(Length - 1)
                        Marshal.Copy(New IntPtr(SharePoint.ToInt64 + 8 + StartIndex), Wkdata, 0, Wkdata.Length)
                    Case Else
                        Return ""
                End Select
            Else
                Length = Marshal.ReadInt32(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex)) '文字列長の取得
                Select Case Length
                    Case 1 To 512
                        ReDim Wkdata(Length - 1)
                        Marshal.Copy(New IntPtr(SharePoint.ToInt32 + 8 + StartIndex), Wkdata, 0, Wkdata.Length)
                    Case Else
                        Return ""
                End Select
            End If


            ' Encoding.Default is the same encoding the String Write uses, so text round-trips
            ' within one runtime. For example, a count of 3 decodes exactly the three bytes after
            ' it.
            Return System.Text.Encoding.Default.GetString(Wkdata)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return ""
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' イメージの読込み
    ''' </summary>
    ''' <param name="startIndex">読込位置先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <returns></returns>
    Public Function ReadBitmap(ByVal startIndex As Int32) As Drawing.Bitmap
        Dim imagedata() As Byte
        Dim imOutput As New MemoryStream '出力書込み先
        Try
            ' Width and then height sit in the first 8 bytes, as the image Write lays them out.
            ' Each must be from 1 to 10000, so X * Y is at most 100,000,000 and stays within
            ' Int32.
            Dim X As Int32 = ReadInt32(startIndex)
            Dim Y As Int32 = ReadInt32(startIndex + 4)
            If (X < 1 OrElse X > 10000) OrElse
               (Y < 1 OrElse Y > 10000) Then
                Return Nothing
            End If
            ' The pixel bytes follow at startIndex + 8. Each of these three reads takes and
            ' releases Mu on its own.
            imagedata = ReadBytes(startIndex + 8, X * Y) '幅と高さ分を除いたデータを取得
            imOutput = New MemoryStream(imagedata)
            Dim Wkdata As Bitmap
            ' The bytes are the raw 8-bit pixels that the image write stores, row after row, so
            ' they are copied into a grey bitmap of X by Y whose rows are Stride bytes apart. Any
            ' exception here, including the one raised when ReadBytes returned Nothing, gives
            ' Nothing.
            Wkdata = New Bitmap(X, Y, PixelFormat.Format8bppIndexed)
            ' An 8-bit indexed bitmap shows palette colours, so entry i is set to grey level i; a
            ' byte of 0 shows black and 255 shows white.
            Dim Grey As ColorPalette = Wkdata.Palette
            For i = 0 To 255
                Grey.Entries(i) = Color.FromArgb(i, i, i)
            Next
            ' Palette returns a copy, so the edited palette must be assigned back to take effect.
            Wkdata.Palette = Grey
            ' GDI+ pads each row to a multiple of 4 bytes, so rows are copied one at a time. For X
            ' = 10 the Stride is 12: source row r starts at byte 10 * r, but destination row r
            ' starts at 12 * r.
            Dim Bits As BitmapData = Wkdata.LockBits(New Rectangle(0, 0, X, Y), ImageLockMode.WriteOnly, Wkdata.PixelFormat)
            For Row = 0 To Y - 1
                Marshal.Copy(imagedata, Row * X, New IntPtr(Bits.Scan0.ToInt64 + Row * Bits.Stride), X)
            Next
            ' UnlockBits commits the copied pixels to the bitmap.
            Wkdata.UnlockBits(Bits)
            Return Wkdata
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return Nothing
        Finally
            imOutput.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Bitでの書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="No">Bit位置+(バイト位置*8)</param>
    ''' <param name="Data">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal No As Byte, ByVal Data As Boolean) As Boolean
        Try
            ' Reading, changing and writing the byte all happen within one hold of Mu. A change
            ' that another process makes to a different bit of the same byte through these methods
            ' therefore cannot be lost in between.
            Mu.WaitOne()
            Dim ShareMem As Byte

            If Environment.Is64BitProcess() = True Then
                ShareMem = Marshal.ReadByte(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex + (No \ 8)))
            Else
                ShareMem = Marshal.ReadByte(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex + (No \ 8)))
            End If

            If Data Then
                ' For example, No = 13 sets bit 5 of byte StartIndex + 1 with mask 32.
                ShareMem = ShareMem Or (1 << (No Mod 8))
            Else
                ' Xor &HFF inverts the mask, so 32 becomes 223, and And then clears only that bit
                ' while keeping the other seven.
                ShareMem = ShareMem And ((1 << (No Mod 8)) Xor &HFF)
            End If

            If Environment.Is64BitProcess() = True Then
                Marshal.WriteByte(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex + (No \ 8)), ShareMem)
            Else
                Marshal.WriteByte(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex + (No \ 8)), ShareMem)
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function

    ''' <summary>
    ''' Bytea[]データの書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="Data">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal Data() As Byte) As Boolean
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' Copies the whole array. A Data of Nothing throws at Data.Length, which gives
                ' False.
                Marshal.Copy(Data, 0, New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), Data.Length)
            Else
                Marshal.Copy(Data, 0, New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), Data.Length)
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Copies length bytes, starting at Data(Index), to StartIndex. An Index or length beyond the
    ''' bounds of the array makes Marshal.Copy throw, which gives False.
    ''' </summary>
    Public Function Write(ByVal StartIndex As Integer, ByVal Data() As Byte, ByVal Index As Integer, ByVal length As Int32) As Boolean
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                Marshal.Copy(Data, Index, New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), length)
            Else
                Marshal.Copy(Data, Index, New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), length)
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Bytea型(8Bit)の書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="Data">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal Data As Byte) As Boolean
        ' The type of Data picks the overload and so the width written: a Byte writes one byte,
        ' while an untyped Integer literal reaches the Int32 overload and writes four.
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                Marshal.WriteByte(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), Data)
            Else
                Marshal.WriteByte(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), Data)
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Char型(8Bit)の書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="Data">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal Data As Char) As Boolean
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' Asc gives the character's code in the current ANSI code page, the reverse of Chr
                ' in ReadChar, and it is stored as one byte.
                Marshal.WriteByte(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), Asc(Data))
            Else
                Marshal.WriteByte(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), Asc(Data))
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function

    ''' <summary>
    ''' Int16型(16Bit)の書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="Data">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal Data As Int16) As Boolean
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess = True Then
                ' Written in native byte order, matching ReadInt16.
                Marshal.WriteInt16(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), Data)
            Else
                Marshal.WriteInt16(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), Data)
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' UInt16型(16Bit)の書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="Data">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal Data As UInt16) As Boolean
        Dim Wkdata As New BaseStructure.Bit16_Base
        Try
            Mu.WaitOne()
            ' The value is set into Wkdata.U and written as Wkdata.S, the counterpart of
            ' ReadUInt16. A CShort of the UInt16 would throw for values above 32767.
            Wkdata.U = Data
            If Environment.Is64BitProcess = True Then
                Marshal.WriteInt16(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), Wkdata.S)
            Else
                Marshal.WriteInt16(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), Wkdata.S)
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Int32型(32Bit)の書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="Data">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal Data As Int32) As Boolean
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess = True Then
                ' Four bytes at StartIndex to StartIndex + 3. The image Write uses this overload
                ' for its width and height.
                Marshal.WriteInt32(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), Data)
            Else
                Marshal.WriteInt32(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), Data)
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' UInt32型(32Bit)の書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="Data">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal Data As UInt32) As Boolean
        Dim Wkdata As New BaseStructure.Bit32_Base
        Try
            Mu.WaitOne()
            ' Counterpart of ReadUInt32, passing through the same Bit32_Base fields.
            Wkdata.D = Data
            If Environment.Is64BitProcess = True Then
                Marshal.WriteInt32(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), Wkdata.L)
            Else
                Marshal.WriteInt32(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), Wkdata.L)
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Single型(32Bit 浮動小数点)の書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="Data">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal Data As Single) As Boolean
        Dim Wkdata As New BaseStructure.Bit32_Base
        Try
            Mu.WaitOne()
            ' The Single goes in as Wkdata.F and is written as the Int32 in Wkdata.L; ReadSingle
            ' reverses this.
            Wkdata.F = Data
            If Environment.Is64BitProcess = True Then
                Marshal.WriteInt32(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), Wkdata.L)
            Else
                Marshal.WriteInt32(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), Wkdata.L)
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Int64型(64Bit)の書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="Data">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal Data As Int64) As Boolean
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' Eight bytes at StartIndex to StartIndex + 7.
                Marshal.WriteInt64(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), Data)
            Else
                Marshal.WriteInt64(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), Data)
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' UInt64型(64Bit)の書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="Data">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal Data As UInt64) As Boolean
        Dim Wkdata As New BaseStructure.Bit64_Base
        Try
            Mu.WaitOne()
            ' Counterpart of ReadULong, through Wkdata.ULng and Wkdata.Lng.
            Wkdata.ULng = Data
            If Environment.Is64BitProcess() = True Then
                Marshal.WriteInt64(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), Wkdata.Lng)
            Else
                Marshal.WriteInt64(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), Wkdata.Lng)
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Double型(64Bit 浮動小数点)の書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="Data">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal Data As Double) As Boolean
        Dim Wkdata As New BaseStructure.Bit64_Base
        Try
            Mu.WaitOne()
            ' Counterpart of ReadDouble: the value goes in as Wkdata.DF and its bits are written
            ' as Wkdata.Lng.
            Wkdata.DF = Data
            If Environment.Is64BitProcess() = True Then
                Marshal.WriteInt64(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), Wkdata.Lng)
            Else
                Marshal.WriteInt64(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), Wkdata.Lng)
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' 文字列の書込み
    ''' </summary>
    ''' <param name="StartIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="Str">書込みデータ</param>
    ''' <returns></returns>
    Public Function Write(ByVal StartIndex As Integer, ByVal Str As String) As Boolean
        Dim WkData() As Byte = {}
        ' A Nothing string keeps the empty array, so a count of zero is written and ReadString
        ' returns an empty string for it.
        If Not Str Is Nothing Then
            WkData = System.Text.Encoding.Default.GetBytes(Str) '文字列をbyte情報に変換
        End If
        Try
            Mu.WaitOne()
            If Environment.Is64BitProcess() = True Then
                ' The count is in bytes, not characters, and the text follows it at StartIndex +
                ' 4. For example, a 3-byte encoding occupies StartIndex to StartIndex + 6, and
                ' both the count and the text are written within one hold of Mu.
                Marshal.WriteInt32(New IntPtr(SharePoint.ToInt64 + 4 + StartIndex), WkData.Length) '文字列長の書込み
                If WkData.Length > 0 Then
                    Marshal.Copy(WkData, 0, New IntPtr(SharePoint.ToInt64 + 8 + StartIndex), WkData.Length) '文字列データの書込み
                End If
            Else
                Marshal.WriteInt32(New IntPtr(SharePoint.ToInt32 + 4 + StartIndex), WkData.Length) '文字列長の書込み
                If WkData.Length > 0 Then
                    Marshal.Copy(WkData, 0, New IntPtr(SharePoint.ToInt32 + 8 + StartIndex), WkData.Length) '文字列データの書込み
                End If
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Mu.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' イメージの書込み
    ''' </summary>
    ''' <param name="startIndex">書込み先頭アドレス(書込み完了データ分を除いたアドレス)</param>
    ''' <param name="ImageByte">書込みイメージ</param>
    ''' <returns></returns>
    Public Function Write(ByVal startIndex As Int32, ByVal ImageByte(,) As Byte) As Boolean
        Dim imOutput As New MemoryStream '出力書込み先
        Try
            ' Pinning keeps the array from moving while its address is used. A rectangular array's
            ' elements are contiguous in row-major order, so element (r, c) is copied to byte r *
            ' width + c.
            Dim Pinned As GCHandle = GCHandle.Alloc(ImageByte, GCHandleType.Pinned) 'オブジェクトをメモリ中に固定する.他でメモリ中の場所を動かされない
            Dim Source As IntPtr = Pinned.AddrOfPinnedObject '確保したメモリを指す(ポインタ)を取得する
            Dim Wkdata(ImageByte.Length - 1) As Byte
            Marshal.Copy(Source, Wkdata, 0, Wkdata.Length)
            Pinned.Free() '固定の解除
            ' Dimension 1 is written as the width X and dimension 0 as the height Y, the order
            ' ReadBitmap expects. For example, an array declared (2, 3) is 3 rows of 4, so 4 and
            ' then 3 are written, followed by 12 pixel bytes from startIndex + 8.
            Write(startIndex, CInt(ImageByte.GetLongLength(1)))
            Write(startIndex + 4, CInt(ImageByte.GetLongLength(0)))
            Write(startIndex + 8, Wkdata)
            ' The three Write calls above take Mu one after another, not as a single hold.
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            imOutput.Dispose()
        End Try
    End Function
End Class
