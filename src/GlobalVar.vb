''' <summary>
''' The dongle check's strings. Credentials, licence names, dongle IDs and the expiry texts are the
''' maker's hidden values and stay empty here; the messages whose name is their text keep it.
''' </summary>
Public Module GlobalVar
    ''' <summary>
    ''' ReadOnly module fields get their values once, when the module is first used, and no other
    ''' code can reassign them.
    ''' </summary>
    Public ReadOnly 密码 As String = ""
    ''' <summary>
    ''' This is the only value here read from another type rather than written out. It is evaluated
    ''' when the module initialises, so an exception from Dog.VendorCode.strVendorCode would surface
    ''' as a TypeInitializationException at the first access to any GlobalVar member.
    ''' </summary>
    Public ReadOnly 用户ID As String = Dog.VendorCode.strVendorCode
    Public ReadOnly SetLccenceRetrieval_2 As String = ""
    Public ReadOnly SetLccenceRetrieval_4 As String = ""
    Public ReadOnly SetLccenceRetrieval_5 As String = ""
    Public ReadOnly License_1 As String = ""
    Public ReadOnly license_2 As String = ""
    Public ReadOnly license_3 As String = ""
    Public ReadOnly license_4 As String = ""
    Public ReadOnly State_XWRS_6_18 As String = ""
    Public ReadOnly State_BWR_7_18 As String = ""
    Public ReadOnly State_GZ_1_18 As String = ""
    Public ReadOnly State_NJ_2_18 As String = ""
    Public ReadOnly State_SZ_3_18 As String = ""
    Public ReadOnly State_CS_4_18 As String = ""
    Public ReadOnly State_SJZ_5_18 As String = ""
    Public ReadOnly State_SX_6_18 As String = ""
    Public ReadOnly State_CC_7_18 As String = ""
    Public ReadOnly State_ZZ_8_18 As String = ""
    Public ReadOnly State_CQ_9_18 As String = ""
    Public ReadOnly State_PDS_10_18 As String = ""
    Public ReadOnly State_Kunshan_9_18 As String = ""
    Public ReadOnly State_Langfang_1_19 As String = ""
    Public ReadOnly State_BJ_2_19 As String = ""
    Public ReadOnly State_Nanchong_2_19 As String = ""
    Public ReadOnly State_Shanxi_4_19 As String = ""
    Public ReadOnly State_Beijing_4_19 As String = ""
    Public ReadOnly State_Chengdu_4_19 As String = ""
    Public ReadOnly State_Yinchuan_4_19 As String = ""
    Public ReadOnly State_Xian_4_19 As String = ""
    Public ReadOnly State_WuXi_4_19 As String = ""
    Public ReadOnly State_Changsha_6_19 As String = ""
    Public ReadOnly State_NanNing_6_19 As String = ""
    Public ReadOnly State_Harbin_6_19 As String = ""
    Public ReadOnly State_Suzhou_3_21 As String = ""
    Public ReadOnly 公司名称 As String = ""
    Public ReadOnly English_19_to_7 As String = ""
    Public ReadOnly 中文_19_to_7 As String = ""
    ''' <summary>
    ''' The messages come in Chinese and English pairs: 未找到加密狗 with NO_ACCSS_DONGLE, 请购买License with
    ''' String_Please_purchase_a_license, and 获取计算机网卡信息失败 with String_Failed_to_obtain_the_computer.
    ''' </summary>
    Public ReadOnly NO_ACCSS_DONGLE As String = "No dongle found"
    Public ReadOnly 未找到加密狗 As String = "未找到加密狗"
    Public ReadOnly 获取计算机网卡信息失败 As String = "获取计算机网卡信息失败"
    Public ReadOnly 请购买License As String = "请购买License"
    ''' <summary>
    ''' Starts with a backslash, so plain concatenation joins it to a folder path that has no
    ''' trailing separator.
    ''' </summary>
    Public ReadOnly String_Key_log As String = "\Key.log"
    Public ReadOnly String_Please_purchase_a_license As String = "Please purchase a license"
    Public ReadOnly String_Failed_to_obtain_the_computer As String = "Failed to obtain the computer's network card information"
    ''' <summary>Binds the licence to this computer's network card.</summary>
    Public HardwareCheck As Boolean = True
End Module

''' <summary>Challenge blocks for the dongle's encrypt and decrypt round trip.</summary>
Public Class EncryptionArray
    ''' <summary>
    ''' Each read builds a new 16-byte array, so a caller that changes it changes nothing for later
    ''' reads. The seed is Row * 31 + Col, and a seeded Random repeats its sequence, so the same Row
    ''' and Col give the same bytes each time. Different pairs can share a seed: (0, 31) and (1, 0)
    ''' both give 31 and so the same block.
    ''' </summary>
    Public ReadOnly Property encryptionArray(Row As Integer, Col As Integer) As Byte()
        Get
            Dim b(15) As Byte
            Call New Random(Row * 31 + Col).NextBytes(b)
            Return b
        End Get
    End Property
End Class
