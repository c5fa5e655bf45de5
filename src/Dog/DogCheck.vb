Namespace Dog
    ''' <summary>
    ''' Wraps every session with the SuperDog dongle: verifying the key, reading licence data,
    ''' storing a bound MAC string in dongle file 65524, and a timer-driven check that stops the run
    ''' when the checks fail.
    ''' </summary>
    Public Class DogCheck
        ''' <summary>
        ''' Every method that opens a dongle session locks on this object, so Init, the timer tick
        ''' and direct callers never have two logins open at once; Show takes no lock.
        ''' </summary>
        Private Shared ReadOnly Dog_sl As New Object

        ''' <summary>
        ''' False until EN_Run's full check passes; it chooses which path each tick takes, and a
        ''' failed GetDogInfo on a later tick sets it back to False so the full check runs again.
        ''' </summary>
        Private Shared PLC_EN As Boolean

        ''' <summary>
        ''' Declared WithEvents so EN_Run is attached to its Tick; when Init assigns a new instance,
        ''' VB moves the handler from the old instance to the new one.
        ''' </summary>
        Friend Shared WithEvents EN_DoWork As PLC_Timer

        ''' <summary>
        ''' Holds the last Show task so a new message box is started only when none has run yet or
        ''' the previous one has completed.
        ''' </summary>
        Private Shared Task1 As Task

        ''' <summary>
        ''' Starts at -1, which Show treats as "not yet read" and ignores.
        ''' </summary>
        Private Shared SurplusDay_Temp As Integer = -1

        Private Shared DogID_Temp As New LockString("")
        ''' <summary>
        ''' 锁机天数
        ''' </summary>
        Public Shared Property SurplusDay As Integer
            Get
                Return SurplusDay_Temp
            End Get
            Set(value As Integer)
                SurplusDay_Temp = value
            End Set
        End Property
        ''' <summary>
        ''' 加密狗ID
        ''' </summary>
        Public Shared Property DogID As String
            Get
                Return DogID_Temp.Value
            End Get
            Set(value As String)
                DogID_Temp.Value = value
            End Set
        End Property
        ''' <summary>
        ''' Returns True when the key round-trip and the licence read both succeed, or when a
        ''' terminal-service session is reported; with T_Start it also starts the periodic check,
        ''' whatever the result.
        ''' </summary>
        Public Shared Function Init(Optional ByVal T_Start As Boolean = False) As Boolean
            Try
                Select Case CheckKey()
                    Case SuperDog.DogStatus.StatusOk
                        ' SurplusDay and DogID are properties passed ByRef, so VB copies their
                        ' values in and calls the setters with GetDogInfo's results when it
                        ' returns.
                        If GetDogInfo(SurplusDay, DogID) = SuperDog.DogStatus.StatusOk Then
                            Return True
                        Else
                            Return False

                        End If
                    Case SuperDog.DogStatus.TerminalServiceDetected
                        ' No licence data is read on this path, so the day count is set to 999
                        ' directly.
                        SurplusDay = 999
                        Return True
                    Case Else
                        Return False
                End Select

            Catch ex As Exception
                Return False
            Finally
                ' Runs inside Finally, so the timer is created and started even when the check
                ' fails or throws; the timer is built with an empty name and 60000.
                If T_Start = True Then
                    EN_DoWork = New PLC_Timer("", 60000)
                    EN_DoWork.Start()

                End If
            End Try

        End Function

        ''' <summary>
        ''' Logs in, then has the dongle encrypt and decrypt 16 bytes taken from a randomly chosen
        ''' table row; only a dongle that restores the original bytes gives StatusOk.
        ''' </summary>
        Private Shared Function CheckKey() As SuperDog.DogStatus
            Dim dog As SuperDog.Dog
            Dim status As SuperDog.DogStatus
            Dim message As String
            Dim Encryption As New EncryptionArray
            Dim randomValue As New Random()
            Dim randomInt As Integer
            Dim i As Integer
            message = GlobalVar.密码
            Try
                SyncLock Dog_sl
                    dog = New SuperDog.Dog(New SuperDog.DogFeature(SuperDog.DogFeature.FromFeature(1).Feature))
                    status = dog.Login(GlobalVar.用户ID, message)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return status
                    End If
                    ' Next(500) yields 0 to 499, the row index used both to fill the buffer and to
                    ' compare it afterwards.
                    randomInt = randomValue.Next(500)
                    Dim c = New Byte(15) {}
                    For i = 0 To 15
                        c(i) = Encryption.encryptionArray(randomInt, 0)(i)
                    Next
                    ' Encrypt and Decrypt work on the array in place, so after both calls c should
                    ' hold the original bytes again.
                    status = dog.Encrypt(c)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return status
                    End If
                    status = dog.Decrypt(c)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return status
                    End If
                    ' XOR of two equal bytes is 0, so any nonzero result means the round trip
                    ' changed the data.
                    For i = 0 To 15
                        Dim res = c(i) Xor Encryption.encryptionArray(randomInt, 0)(i)
                        If res <> 0 Then
                            dog.Logout()
                            ' A mismatch returns the fixed code 699 cast to DogStatus, after
                            ' logging out.
                            Return CType(699, SuperDog.DogStatus)
                        End If
                    Next
                    status = dog.Logout()
                    dog.Dispose()
                    Return status
                End SyncLock

            Catch
                Return status
            End Try
        End Function
        ''' <summary>
        ''' Turns up to 16 characters into bytes, encrypts them on the dongle and writes the 16-byte
        ''' block to file 65524; DecryptRead reads the same file back.
        ''' </summary>
        Public Shared Function EncryptWrite(ByVal Str As String) As SuperDog.DogStatus
            Dim dog As SuperDog.Dog
            Dim status As SuperDog.DogStatus
            Dim clearText = New Byte(15) {}
            Dim message As String
            message = GlobalVar.密码
            Try
                SyncLock Dog_sl
                    ' Only the first 16 characters are kept; a shorter string leaves the rest of
                    ' clearText as zero, so "AB" becomes 65, 66 followed by fourteen zeros.
                    If Str.Length > 16 Then
                        For i = 0 To 15
                            ' A character whose Asc value lies outside 0 to 255 makes CByte throw,
                            ' and the Catch then returns whatever status was last set.
                            clearText(i) = CByte(Asc(Str.Substring(i, 1)))
                        Next i
                    Else
                        For i = 0 To Str.Length - 1
                            clearText(i) = CByte(Asc(Str.Substring(i, 1)))
                        Next i
                    End If
                    dog = New SuperDog.Dog(New SuperDog.DogFeature(SuperDog.DogFeature.FromFeature(1).Feature))
                    status = dog.Login(GlobalVar.用户ID, message)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return status
                    End If
                    status = dog.Encrypt(clearText)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return status
                    End If
                    ' File 65524 is the same file DecryptRead reads, so this write replaces the
                    ' value EN_Run compares MAC addresses against.
                    Dim file = dog.GetFile(65524)
                    status = file.Write(clearText, 0, clearText.Length)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return status
                    End If
                    status = dog.Logout()
                    dog.Dispose()
                    file.Dispose()
                    Return status
                End SyncLock
            Catch
                Return status
            End Try
        End Function
        ''' <summary>
        ''' Reads the 16-byte block written by EncryptWrite, decrypts it on the dongle and returns
        ''' its printable ASCII characters through Str.
        ''' </summary>
        Public Shared Function DecryptRead(ByRef Str As String) As SuperDog.DogStatus
            Dim dog As SuperDog.Dog
            Dim filesize As Integer = 0
            Dim status As SuperDog.DogStatus
            Dim message As String, i As Integer
            message = GlobalVar.密码
            Try
                SyncLock Dog_sl
                    dog = New SuperDog.Dog(New SuperDog.DogFeature(SuperDog.DogFeature.FromFeature(1).Feature))
                    status = dog.Login(GlobalVar.用户ID, message)
                    If status <> SuperDog.DogStatus.StatusOk Then Return status
                    Dim file = dog.GetFile(65524)
                    status = file.FileSize(filesize)
                    If status <> SuperDog.DogStatus.StatusOk Then Return status
                    Dim fileData = New Byte(15) {}
                    status = file.Read(fileData, 0, fileData.Length)
                    ' A failed read returns StatusOk and leaves Str as it came in; EN_Run passes
                    ' "", so this case looks like an unwritten file there.
                    If status <> SuperDog.DogStatus.StatusOk Then Return SuperDog.DogStatus.StatusOk
                    ' A first byte of 0 is taken to mean nothing has been stored, and Str becomes
                    ' "" without decrypting.
                    If fileData(0) > 0 Then
                        status = dog.Decrypt(fileData)
                        If status <> SuperDog.DogStatus.StatusOk Then Return status
                        If fileData.Length > 0 Then
                            Str = ""
                            For i = 0 To fileData.Length - 1
                                ' Only bytes 1 to 127 become characters, so the zero padding added
                                ' by EncryptWrite is dropped.
                                If (fileData(i) > 0 And fileData(i) < 128) Then
                                    Str += Chr(fileData(i))
                                End If
                            Next
                        Else
                            Str = ""
                        End If
                    Else
                        Str = ""
                    End If
                    status = dog.Logout()
                    dog.Dispose()
                    file.Dispose()
                    Return status
                End SyncLock
            Catch
                Return status
            End Try
        End Function
        ''' <summary>
        ''' Logs in, reads the dongle clock and the licence XML, and derives the remaining days from
        ''' the licence type found at a fixed position in the XML; DogID comes from an attribute in
        ''' the same document.
        ''' </summary>
        Public Shared Function GetDogInfo(ByRef Day As Integer, ByRef DogID As String) As SuperDog.DogStatus
            Dim dog As SuperDog.Dog
            Dim status As SuperDog.DogStatus
            Dim Times As DateTime
            Dim message As String
            Dim NetUtcValue As Long
            Dim ReferenceTime As New DateTime(2017, 12, 11)
            Dim XDaysTime As Integer
            Dim CurrentDaysTime As Integer
            Dim xmlStr As String = ""
            message = GlobalVar.密码
            Dim criteria As String = GlobalVar.SetLccenceRetrieval_2
            Try
                SyncLock Dog_sl
                    dog = New SuperDog.Dog(New SuperDog.DogFeature(SuperDog.DogFeature.FromFeature(1).Feature))
                    ' Set before login, so a caller passing SurplusDay ByRef gets 0 back when any
                    ' later step fails.
                    Day = 0
                    status = dog.Login(GlobalVar.用户ID, message)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return status
                    End If
                    status = dog.GetTime(Times)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return status
                    End If
                    ' The dongle clock value is moved by the local base UTC offset so it can be
                    ' compared with the expiry dates computed below.
                    Times = Times.Add(TimeZoneInfo.Local.BaseUtcOffset)
                    status = SuperDog.Dog.GetInfo(message, criteria, GlobalVar.用户ID, xmlStr)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return status
                    End If
                    If xmlStr.Length > 0 Then
                        Dim InfoXmlDoc = New Xml.XmlDocument
                        InfoXmlDoc.LoadXml(xmlStr)
                        ' The licence entry is read by position: in the second child of the root,
                        ' the first child's first element holds the licence type and its second
                        ' element holds the value.
                        If InfoXmlDoc.DocumentElement.ChildNodes(1).ChildNodes(0).ChildNodes.Count > 0 Then
                            Dim str_time As String = InfoXmlDoc.DocumentElement.ChildNodes(1).ChildNodes(0).ChildNodes(0).FirstChild.Value
                            Select Case str_time
                                Case GlobalVar.License_1
                                    Day = 9999
                                Case GlobalVar.license_2
                                    ' For this type the stored value is used directly as the day
                                    ' count.
                                    Dim NumberOfDays As Integer = CType(InfoXmlDoc.DocumentElement.ChildNodes(1).ChildNodes(0).ChildNodes(1).FirstChild.Value, Integer)
                                    Day = NumberOfDays
                                Case GlobalVar.license_3
                                    ' The value is read as seconds since 1970-01-01, so the
                                    ' remaining days are expiry minus dongle time; an expiry 10.5
                                    ' days after the dongle time gives Day = 10.
                                    NetUtcValue = CType(InfoXmlDoc.DocumentElement.ChildNodes(1).ChildNodes(0).ChildNodes(1).FirstChild.Value, Long)
                                    ReferenceTime = New DateTime(1970, 1, 1)
                                    ReferenceTime = ReferenceTime.AddSeconds(NetUtcValue)
                                    Day = (ReferenceTime - Times).Days
                                Case GlobalVar.license_4
                                    ' Elements are processed in document order, so the
                                    ' SetLccenceRetrieval_4 element must come before
                                    ' SetLccenceRetrieval_5; otherwise the subtraction uses the
                                    ' 2017-12-11 starting value of ReferenceTime.
                                    For i = 1 To InfoXmlDoc.DocumentElement.ChildNodes(1).ChildNodes(0).ChildNodes.Count - 1
                                        Select Case InfoXmlDoc.DocumentElement.ChildNodes(1).ChildNodes(0).ChildNodes(i).Name
                                            Case GlobalVar.SetLccenceRetrieval_4
                                                NetUtcValue = CType(InfoXmlDoc.DocumentElement.ChildNodes(1).ChildNodes(0).ChildNodes(i).FirstChild.Value, Long)
                                                ' Seconds times 10,000,000 gives FILETIME ticks
                                                ' counted from 1601; adding 369 years shifts that to
                                                ' 1970, so 86400 gives 1970-01-02 UTC.
                                                ReferenceTime = System.DateTime.FromFileTimeUtc(NetUtcValue * 10000000).AddYears(369)
                                                ReferenceTime = ReferenceTime.Add(TimeZoneInfo.Local.BaseUtcOffset)
                                            Case GlobalVar.SetLccenceRetrieval_5
                                                ' Seconds are turned into days, with banker's
                                                ' rounding from CType; 2592000 gives 30 days, and if
                                                ' 10 days have passed since the start time, Day
                                                ' becomes 20.
                                                XDaysTime = CType(CDbl(InfoXmlDoc.DocumentElement.ChildNodes(1).ChildNodes(0).ChildNodes(i).FirstChild.Value) / 86400, Integer)
                                                CurrentDaysTime = (Times - ReferenceTime).Days
                                                Day = XDaysTime - CurrentDaysTime
                                        End Select
                                    Next

                            End Select
                            ' DogID is set only when the licence entry exists; otherwise the
                            ' copy-back writes the caller's old value unchanged.
                            DogID = InfoXmlDoc.DocumentElement.ChildNodes(2).Attributes(0).Value
                        End If
                    End If
                    status = dog.Logout()
                    dog.Dispose()
                    Return status
                End SyncLock
            Catch
                Return status
            End Try
        End Function
        ''' <summary>
        ''' Reads an entire dongle file by id and returns its printable ASCII characters; every
        ''' failure path returns False and leaves Str as it was.
        ''' </summary>
        Public Shared Function ReadFileSurplus(ByVal fileId As Integer, ByRef Str As String) As Boolean
            Dim message As String
            message = GlobalVar.密码
            Dim dog As New SuperDog.Dog(New SuperDog.DogFeature(SuperDog.DogFeature.FromFeature(1).Feature))
            Dim filesize As Integer = 0
            Dim i As Integer
            Try
                SyncLock Dog_sl
                    Dim status = dog.Login(GlobalVar.用户ID, message)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return False
                    End If
                    Dim dogFile = dog.GetFile(fileId)

                    If Not dogFile.IsLoggedIn() Then
                        Return False
                    End If
                    status = dogFile.FileSize(filesize)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return False
                    End If
                    ' The buffer matches the reported size; a size of 0 makes New Byte(-1), an
                    ' empty array, so Str becomes "".
                    Dim fileData = New Byte(filesize - 1) {}
                    status = dogFile.Read(fileData, 0, fileData.Length)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return False
                    End If
                    If fileData.Length > 0 Then
                        Str = ""
                        For i = 0 To fileData.Length - 1
                            If (fileData(i) > 0 And fileData(i) < 128) Then
                                Str += Chr(fileData(i))
                            End If
                        Next
                    Else
                        Str = ""
                    End If

                    dog.Logout()
                    dog.Dispose()
                    dogFile.Dispose()
                    Return True
                End SyncLock
            Catch
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Writes Str to the given file as a fixed 128-byte block, padded with zeros; strings
        ''' longer than 128 bytes are rejected before anything is written.
        ''' </summary>
        Public Shared Function WriteFileSurplus(ByVal fileId As Integer, ByVal Str As String) As Boolean
            Dim message As String
            message = GlobalVar.密码
            Dim dog As New SuperDog.Dog(New SuperDog.DogFeature(SuperDog.DogFeature.FromFeature(1).Feature))
            Dim i As Integer

            Try
                SyncLock Dog_sl
                    Dim status = dog.Login(GlobalVar.用户ID, message)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return False
                    End If
                    Dim dogFile = dog.GetFile(fileId)
                    If Not dogFile.IsLoggedIn() Then
                        Return False
                    End If
                    ' Write to the file
                    Dim data = New Byte(127) {}
                    ' ASCII encoding turns characters outside 0 to 127 into '?', so each character
                    ' is one byte and the 128 limit is a character limit.
                    Dim clearText = Text.Encoding.ASCII.GetBytes(Str)
                    If clearText.Length > 128 Then
                        Return False
                    End If
                    For i = 0 To clearText.Length - 1
                        data(i) = clearText(i)
                    Next
                    ' All 128 bytes are written every time, so shorter text overwrites older
                    ' content with zeros, which ReadFileSurplus then drops.
                    status = dogFile.Write(data, 0, data.Length)
                    If status <> SuperDog.DogStatus.StatusOk Then
                        Return False
                    End If

                    dog.Logout()
                    dog.Dispose()
                    dogFile.Dispose()
                    Return True
                End SyncLock
            Catch
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Shows the remaining-days message once SurplusDay is 30 or less; -1 and values above 30
        ''' show nothing.
        ''' </summary>
        Friend Shared Sub Show()
            Select Case SurplusDay
                ' -1 is the initial value of SurplusDay_Temp, so nothing is shown before a licence
                ' read has stored a number.
                Case -1

                Case 16 To 30
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            MsgBox(GlobalVar.公司名称 & SurplusDay & GlobalVar.English_19_to_7)
                        Case Else
                            MsgBox(GlobalVar.公司名称 & SurplusDay & GlobalVar.中文_19_to_7)
                    End Select
                Case 7 To 15
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            MsgBox(GlobalVar.公司名称 & SurplusDay & GlobalVar.English_19_to_7)
                        Case Else
                            MsgBox(GlobalVar.公司名称 & SurplusDay & GlobalVar.中文_19_to_7)
                    End Select
                Case 3 To 6
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            MsgBox(GlobalVar.公司名称 & SurplusDay & GlobalVar.English_19_to_7)

                        Case Else
                            MsgBox(GlobalVar.公司名称 & SurplusDay & GlobalVar.中文_19_to_7)
                    End Select
                ' Select Case takes the first matching branch, and 3 already matches the 3 To 6
                ' branch, so only 2 reaches this one.
                Case 2 To 3
                    Select Case SysLanguage
                        Case LanguageEnum.英文

                            MsgBox(GlobalVar.公司名称 & SurplusDay & GlobalVar.English_19_to_7)
                        Case Else
                            MsgBox(GlobalVar.公司名称 & SurplusDay & GlobalVar.中文_19_to_7)
                    End Select

                ' Everything below 2 except -1 ends here, including 0, which GetDogInfo stores
                ' after a failed read.
                Case Is < 2
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            MsgBox(GlobalVar.公司名称 & SurplusDay & GlobalVar.English_19_to_7)
                        Case Else
                            MsgBox(GlobalVar.公司名称 & SurplusDay & GlobalVar.中文_19_to_7)
                    End Select
            End Select
        End Sub

        ''' <summary>
        ''' Runs on every timer tick: before a check has passed it runs the full key, licence and
        ''' MAC check, and afterwards it only refreshes the licence and shows the expiry message.
        ''' </summary>
        Friend Shared Sub EN_Run(ByVal Name As String, ByVal Interval As Integer) Handles EN_DoWork.Tick
            Dim i As SuperDog.DogStatus
            ' Fast path: a successful GetDogInfo keeps PLC_EN True, and only IDs not listed below
            ' get the Show message.
            If PLC_EN = True Then
                i = GetDogInfo(SurplusDay, DogID)
                If i = SuperDog.DogStatus.StatusOk Then

                    ' The listed IDs match without doing anything, so no message appears for them;
                    ' State_Suzhou_3_21 is listed here but not in the MAC-binding exemption list
                    ' further down.
                    Select Case DogID
                        Case GlobalVar.State_XWRS_6_18
                        Case GlobalVar.State_BWR_7_18
                        Case GlobalVar.State_GZ_1_18
                        Case GlobalVar.State_NJ_2_18
                        Case GlobalVar.State_SZ_3_18
                        Case GlobalVar.State_CS_4_18
                        Case GlobalVar.State_SJZ_5_18
                        Case GlobalVar.State_SX_6_18
                        Case GlobalVar.State_CC_7_18
                        Case GlobalVar.State_ZZ_8_18
                        Case GlobalVar.State_CQ_9_18
                        Case GlobalVar.State_PDS_10_18
                        Case GlobalVar.State_Kunshan_9_18
                        Case GlobalVar.State_Langfang_1_19
                        Case GlobalVar.State_BJ_2_19
                        Case GlobalVar.State_Nanchong_2_19
                        Case GlobalVar.State_Shanxi_4_19
                        Case GlobalVar.State_Beijing_4_19
                        Case GlobalVar.State_Chengdu_4_19
                        Case GlobalVar.State_Yinchuan_4_19
                        Case GlobalVar.State_Xian_4_19
                        Case GlobalVar.State_WuXi_4_19
                        Case GlobalVar.State_Changsha_6_19
                        Case GlobalVar.State_NanNing_6_19
                        Case GlobalVar.State_Harbin_6_19
                        Case GlobalVar.State_Suzhou_3_21
                        Case Else

                            ' A new Show task starts only if none exists or the previous one
                            ' completed, so a message box still open on the next tick does not get
                            ' a second copy.
                            If Task1 Is Nothing OrElse Task1?.Status = TaskStatus.RanToCompletion Then


                                Task1 = Task.Run(AddressOf Show)
                            End If

                    End Select

                Else
                    ' Clearing the flag makes the next tick run the full CheckKey path again.
                    PLC_EN = False
                End If
            Else
                ' A terminal-service status leaves PLC_EN False and shows nothing, so the check
                ' repeats on the next tick.
                i = CheckKey()
                If i = SuperDog.DogStatus.StatusOk Then
                    i = GetDogInfo(SurplusDay, DogID)
                    If i = SuperDog.DogStatus.StatusOk Then
                        ' When HardwareCheck is False, MAC binding is skipped and a passing key
                        ' and licence read are enough.
                        If HardwareCheck = True Then
                            Select Case DogID
                                Case GlobalVar.State_XWRS_6_18,
                                     GlobalVar.State_BWR_7_18,
                                     GlobalVar.State_GZ_1_18,
                                     GlobalVar.State_NJ_2_18,
                                     GlobalVar.State_SZ_3_18,
                                     GlobalVar.State_CS_4_18,
                                     GlobalVar.State_SJZ_5_18,
                                     GlobalVar.State_SX_6_18,
                                     GlobalVar.State_CC_7_18,
                                     GlobalVar.State_ZZ_8_18,
                                     GlobalVar.State_CQ_9_18,
                                     GlobalVar.State_PDS_10_18,
                                     GlobalVar.State_Kunshan_9_18,
                                     GlobalVar.State_Langfang_1_19,
                                     GlobalVar.State_BJ_2_19,
                                     GlobalVar.State_Nanchong_2_19,
                                     GlobalVar.State_Shanxi_4_19,
                                     GlobalVar.State_Beijing_4_19,
                                     GlobalVar.State_Chengdu_4_19,
                                     GlobalVar.State_Yinchuan_4_19,
                                     GlobalVar.State_Xian_4_19,
                                     GlobalVar.State_WuXi_4_19,
                                     GlobalVar.State_Changsha_6_19,
                                     GlobalVar.State_NanNing_6_19
                                    ' These IDs are exempt from MAC binding.
                                    PLC_EN = True
                                Case Else
                                    ' Other IDs are bound to a network adapter: the first MAC seen
                                    ' is stored on the dongle, and later runs must find a MAC that
                                    ' starts with the stored text.
                                    Dim objinfo As New ComputerInfo
                                    Dim Str As String = ""
                                    objinfo.GetMacAddress()
                                    If objinfo.MacAddress.Length > 0 Then

                                        ' EncryptWrite stores at most 16 characters, so Str holds
                                        ' at most the first 16 characters of the MAC that was
                                        ' bound.
                                        DecryptRead(Str)
                                        ' An empty result means nothing is bound yet, so the first
                                        ' listed MAC is stored and the run is allowed.
                                        If Str = "" Then
                                            EncryptWrite(objinfo.MacAddress(0))
                                            PLC_EN = True
                                        Else
                                            ' The loop runs one step past the last index; reaching
                                            ' temp = Length means no MAC matched, so that step
                                            ' logs the stored value, stops the run and asks for a
                                            ' licence.
                                            For temp = 0 To objinfo.MacAddress.Length
                                                If temp = objinfo.MacAddress.Length Then
                                                    IO.File.AppendAllText(AppDataPath + String_Key_log, Now.ToString + Chr(13) + Chr(10) + Str + Chr(13) + Chr(10))
                                                    Run_Stop()
                                                    PLCRun = False

                                                    Select Case SysLanguage
                                                        Case LanguageEnum.英文
                                                            MsgBox(String_Please_purchase_a_license)
                                                        Case Else
                                                            MsgBox(GlobalVar.请购买License)
                                                    End Select
                                                Else
                                                    ' StartsWith is used because the stored text may be
                                                    ' a 16-character prefix of the full MAC string.
                                                    If objinfo.MacAddress(temp).StartsWith(Str) Then
                                                        PLC_EN = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Else
                                        ' With no MAC addresses available, binding cannot be
                                        ' checked, so the run is stopped.
                                        Run_Stop()
                                        PLCRun = False
                                        Select Case SysLanguage
                                            Case LanguageEnum.英文
                                                MsgBox(String_Failed_to_obtain_the_computer)
                                            Case Else
                                                MsgBox(GlobalVar.获取计算机网卡信息失败)
                                        End Select
                                    End If


                            End Select
                        Else
                            ' HardwareCheck is off, so the key and licence checks alone enable the
                            ' run.
                            PLC_EN = True
                        End If
                    End If

                ElseIf i = SuperDog.DogStatus.TerminalServiceDetected Then
                Else
                    ' Any other CheckKey failure, including the 699 round-trip mismatch, stops the
                    ' run and reports that no dongle was found.
                    Run_Stop()
                    PLCRun = False
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            MsgBox(GlobalVar.NO_ACCSS_DONGLE)
                        Case Else
                            MsgBox(GlobalVar.未找到加密狗)
                    End Select
                End If
            End If
        End Sub

    End Class
End Namespace
