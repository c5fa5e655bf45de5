' Holds a camera control's image and acquisition settings in three nested structures. InteriorType
' and BCG_Type give each setting its own SpinLock field and a Temp backing field, so a read or
' write of one setting never waits on another. NI_Pattern keeps matching parameters (offsets,
' score, search rectangle, exposure, gain, algorithm) as plain unlocked fields. It writes them out
' with GetString as one tab-separated line of label:value fields, and SetObj reads them back by
' position, so the field order, label lengths and field count in the two methods must change
' together.
Imports System.Enum
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.Analysis

Imports Kintai.Repository
Imports Kintai.Repository.FreeSql
Imports Kintai.Distributed.ID
Partial Public Class NiCamera
    Inherits System.Windows.Forms.UserControl

    Friend Partial Structure InteriorType
        ''' <summary>
        ''' Every property in this structure uses the same pattern. A local lockTaken flag starts
        ''' False, the property enters that property's own spin lock, touches the Temp field, and
        ''' exits in Finally only if the lock was actually acquired. Each lock guards a single
        ''' field, so two settings are never read together as one consistent snapshot.
        ''' </summary>
        Public Property Ratio As Double
            Get
                ' SpinLock.Enter requires the flag to be False when it is called. Declaring it
                ' fresh on each call keeps that true.
                Dim lockTaken As Boolean = False
                Try
                    ' Enter sets lockTaken to True only once the lock is held. The Finally block
                    ' relies on that flag to decide whether Exit is allowed.
                    Ratio_sl.Enter(lockTaken)
                    Return Ratio_Temp
                Catch ex As Exception
                    ' If Enter throws, the error is written to the console and the getter still
                    ' returns the backing value, read without holding the lock. Callers never see
                    ' the exception.
                    Console.WriteLine(ex.ToString)
                    Return Ratio_Temp
                Finally
                    ' Calling Exit on a lock this thread does not hold would throw, so the flag
                    ' check is what keeps the failure path from raising a second exception.
                    If lockTaken Then Ratio_sl.Exit()
                End Try
            End Get
            Set(value As Double)
                ' The setter mirrors the getter, with the same per-call flag and the same lock, so
                ' reads and writes of Ratio are serialized against each other.
                Dim lockTaken As Boolean = False
                Try
                    Ratio_sl.Enter(lockTaken)
                    Ratio_Temp = value
                Catch ex As Exception
                    ' When Enter throws, the assignment above it never runs. The new value is
                    ' dropped after being logged, and the caller is not told.
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then Ratio_sl.Exit()
                End Try
            End Set
        End Property
        ''' <summary>
        ''' Uses the same lock-per-field pattern, guarded by Er_sl.
        ''' </summary>
        Public Property Er As Integer
            Get
                Dim lockTaken As Boolean = False
                Try
                    Er_sl.Enter(lockTaken)
                    Return Er_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return Er_Temp
                Finally
                    If lockTaken Then Er_sl.Exit()
                End Try
            End Get
            Set(value As Integer)
                ' The flag is fresh per call, as in every setter here. A failed Enter leaves
                ' Er_Temp unchanged.
                Dim lockTaken As Boolean = False
                Try
                    Er_sl.Enter(lockTaken)
                    Er_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then Er_sl.Exit()
                End Try
            End Set
        End Property
        ''' <summary>
        ''' Intensify follows the same pattern, with its own lock Intensify_sl, independent of the
        ''' other properties.
        ''' </summary>
        Public Property Intensify As Integer
            Get
                Dim lockTaken As Boolean = False
                Try
                    Intensify_sl.Enter(lockTaken)
                    Return Intensify_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return Intensify_Temp
                Finally
                    If lockTaken Then Intensify_sl.Exit()
                End Try
            End Get
            Set(value As Integer)
                Dim lockTaken As Boolean = False
                Try
                    Intensify_sl.Enter(lockTaken)
                    Intensify_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then Intensify_sl.Exit()
                End Try
            End Set
        End Property
        ''' <summary>
        ''' MorphologySize has its own lock. Changing it does not also lock MorphologyMode, so the
        ''' two can be observed out of step by another thread.
        ''' </summary>
        Public Property MorphologySize As Integer
            Get
                Dim lockTaken As Boolean = False
                Try
                    MorphologySize_sl.Enter(lockTaken)
                    Return MorphologySize_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return MorphologySize_Temp
                Finally
                    If lockTaken Then MorphologySize_sl.Exit()
                End Try
            End Get
            Set(value As Integer)
                Dim lockTaken As Boolean = False
                Try
                    MorphologySize_sl.Enter(lockTaken)
                    MorphologySize_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then MorphologySize_sl.Exit()
                End Try
            End Set
        End Property
        ''' <summary>
        ''' The value is an NI Vision MorphologyMethod enum. It is stored and returned as is, with
        ''' no range check.
        ''' </summary>
        Public Property MorphologyMode As NationalInstruments.Vision.Analysis.MorphologyMethod
            Get
                Dim lockTaken As Boolean = False
                Try
                    MorphologyMode_sl.Enter(lockTaken)
                    Return MorphologyMode_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return MorphologyMode_Temp
                Finally
                    If lockTaken Then MorphologyMode_sl.Exit()
                End Try
            End Get
            Set(value As NationalInstruments.Vision.Analysis.MorphologyMethod)
                Dim lockTaken As Boolean = False
                Try
                    MorphologyMode_sl.Enter(lockTaken)
                    MorphologyMode_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then MorphologyMode_sl.Exit()
                End Try
            End Set
        End Property
        ''' <summary>
        ''' Exposure is stored as a Double, with no conversion or limit applied here.
        ''' </summary>
        Public Property Exposure As Double
            Get
                Dim lockTaken As Boolean = False
                Try
                    Exposure_sl.Enter(lockTaken)
                    Return Exposure_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return Exposure_Temp
                Finally
                    If lockTaken Then Exposure_sl.Exit()
                End Try
            End Get
            Set(value As Double)
                Dim lockTaken As Boolean = False
                Try
                    Exposure_sl.Enter(lockTaken)
                    Exposure_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then Exposure_sl.Exit()
                End Try
            End Set
        End Property
        ''' <summary>
        ''' This Gamma is separate from BCG_Type.Gamma and NI_Pattern.Gamma. Each is kept and locked
        ''' independently.
        ''' </summary>
        Public Property Gamma As Double
            Get
                Dim lockTaken As Boolean = False
                Try
                    Gamma_sl.Enter(lockTaken)
                    Return Gamma_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return Gamma_Temp
                Finally
                    If lockTaken Then Gamma_sl.Exit()
                End Try
            End Get
            Set(value As Double)
                Dim lockTaken As Boolean = False
                Try
                    Gamma_sl.Enter(lockTaken)
                    Gamma_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then Gamma_sl.Exit()
                End Try
            End Set
        End Property
        ''' <summary>
        ''' Gain is an Integer here, matching the Integer Gain field in NI_Pattern.
        ''' </summary>
        Public Property Gain As Integer
            Get
                Dim lockTaken As Boolean = False
                Try
                    Gain_sl.Enter(lockTaken)
                    Return Gain_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return Gain_Temp
                Finally
                    If lockTaken Then Gain_sl.Exit()
                End Try
            End Get
            Set(value As Integer)
                Dim lockTaken As Boolean = False
                Try
                    Gain_sl.Enter(lockTaken)
                    Gain_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then Gain_sl.Exit()
                End Try
            End Set
        End Property
        ''' <summary>
        ''' The property holds an OperatorsType value under OperatorsSelect_sl.
        ''' </summary>
        Public Property OperatorsSelect As OperatorsType
            Get
                Dim lockTaken As Boolean = False
                Try
                    OperatorsSelect_sl.Enter(lockTaken)
                    Return OperatorsSelect_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return OperatorsSelect_Temp
                Finally
                    If lockTaken Then OperatorsSelect_sl.Exit()
                End Try
            End Get
            Set(value As OperatorsType)
                Dim lockTaken As Boolean = False
                Try
                    OperatorsSelect_sl.Enter(lockTaken)
                    OperatorsSelect_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then OperatorsSelect_sl.Exit()
                End Try
            End Set
        End Property
        ''' <summary>
        ''' OperatorsValue has its own lock, separate from OperatorsSelect, so a selection and its
        ''' value are updated in two separate steps.
        ''' </summary>
        Public Property OperatorsValue As Integer
            Get
                Dim lockTaken As Boolean = False
                Try
                    OperatorsValue_sl.Enter(lockTaken)
                    Return OperatorsValue_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return OperatorsValue_Temp
                Finally
                    If lockTaken Then OperatorsValue_sl.Exit()
                End Try
            End Get
            Set(value As Integer)
                Dim lockTaken As Boolean = False
                Try
                    OperatorsValue_sl.Enter(lockTaken)
                    OperatorsValue_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then OperatorsValue_sl.Exit()
                End Try
            End Set
        End Property
        ''' <summary>
        ''' QueueEn is an Integer, not a Boolean, and is guarded by QueueEn_sl.
        ''' </summary>
        Public Property QueueEn As Integer
            Get
                Dim lockTaken As Boolean = False
                Try
                    QueueEn_sl.Enter(lockTaken)
                    Return QueueEn_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return QueueEn_Temp
                Finally
                    If lockTaken Then QueueEn_sl.Exit()
                End Try
            End Get
            Set(value As Integer)
                Dim lockTaken As Boolean = False
                Try
                    QueueEn_sl.Enter(lockTaken)
                    QueueEn_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then QueueEn_sl.Exit()
                End Try
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Brightness, contrast and gamma, each paired with a private backing field and its own
    ''' SpinLock, using the same enter/exit pattern as InteriorType.
    ''' </summary>
    Public Structure BCG_Type
        Private brightness_Temp As Double
        ''' <summary>
        ''' The lock is a field of the structure and starts at its default value. No constructor
        ''' sets it up.
        ''' </summary>
        Private brightness_sl As System.Threading.SpinLock
        Public Property Brightness As Double
            Get
                Dim lockTaken As Boolean = False
                Try
                    brightness_sl.Enter(lockTaken)
                    Return brightness_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    ' As in InteriorType, a failed Enter is logged and the unlocked value is still
                    ' returned.
                    Return brightness_Temp
                Finally
                    If lockTaken Then brightness_sl.Exit()
                End Try
            End Get
            Set(value As Double)
                Dim lockTaken As Boolean = False
                Try
                    brightness_sl.Enter(lockTaken)
                    brightness_Temp = value
                Catch ex As Exception
                    ' A failed Enter means brightness_Temp keeps its old value.
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then brightness_sl.Exit()
                End Try
            End Set
        End Property
        Private contrast_Temp As Double
        Private contrast_sl As System.Threading.SpinLock
        Public Property Contrast As Double
            Get
                Dim lockTaken As Boolean = False
                Try
                    contrast_sl.Enter(lockTaken)
                    Return contrast_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return contrast_Temp
                Finally
                    If lockTaken Then contrast_sl.Exit()
                End Try
            End Get
            Set(value As Double)
                Dim lockTaken As Boolean = False
                Try
                    contrast_sl.Enter(lockTaken)
                    contrast_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then contrast_sl.Exit()
                End Try
            End Set
        End Property
        Private gamma_Temp As Double
        Private gamma_sl As System.Threading.SpinLock
        ''' <summary>
        ''' Same lock pattern as Brightness, with gamma_sl guarding only gamma_Temp.
        ''' </summary>
        Public Property Gamma As Double
            Get
                Dim lockTaken As Boolean = False
                Try
                    gamma_sl.Enter(lockTaken)
                    Return gamma_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return gamma_Temp
                Finally
                    If lockTaken Then gamma_sl.Exit()
                End Try
            End Get
            Set(value As Double)
                Dim lockTaken As Boolean = False
                Try
                    gamma_sl.Enter(lockTaken)
                    gamma_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then gamma_sl.Exit()
                End Try
            End Set
        End Property
    End Structure

    Partial Public Structure NI_Pattern
        ''' <summary>
        ''' The fields below are plain public fields with no locking. They are filled by SetObj and
        ''' serialized by GetString.
        ''' </summary>
        Public X_Offset As Integer
        Public Y_Offset As Integer
        Public MinScore As Integer
        Public SearchNum As Integer
        Public RotationAngleRange As Integer
        Public Level As Integer
        Public LevelLimit As Integer
        Public SubPixelAccuracy As Boolean
        Public Search_Top As Integer
        Public Search_Left As Integer
        Public Search_Width As Integer
        Public Search_High As Integer
        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN As Boolean
        Public MorphologyEN As Boolean
        Public DefaultEN As Boolean
        Public Algorithm As MatchingAlgorithm

        ''' <summary>
        ''' Returns True only when the text has the expected marker in its first tab-separated field
        ''' and exactly 20 fields in total. In every other case it returns False without changing
        ''' any field. Conversion errors are not caught and propagate to the caller. Fields assigned
        ''' before the failing one keep their new values.
        ''' </summary>
        Public Function SetObj(Str As String) As Boolean
            ' The text is split on tab characters, the separator GetString uses between fields.
            Dim NI_Str() = Split(Str, vbTab)
            If NI_Str.Count > 0 Then
                ' The first field must equal the marker GetString writes first. Any other text
                ' takes Case Else.
                Select Case NI_Str(0)
                    Case "图形匹配"
                        ' The 20 fields are the marker plus the 19 label:value pairs, in
                        ' GetString's order.
                        If NI_Str.Count = 20 Then
                            ' Remove(0, 9) drops the label by length only; the label text itself
                            ' is never checked. For example, "X_Offset:12.4" becomes "12.4", which
                            ' CDbl then CInt turns into 12. CInt rounds half to even, so "12.5"
                            ' gives 12.
                            X_Offset = CInt(CDbl(NI_Str(1).Remove(0, 9)))
                            Y_Offset = CInt(CDbl(NI_Str(2).Remove(0, 9)))
                            MinScore = CInt(CDbl(NI_Str(3).Remove(0, 9)))
                            ' The 19 removed characters are the length of "RotationAngleRange:".
                            RotationAngleRange = CInt(CDbl(NI_Str(4).Remove(0, 19)))
                            SearchNum = CInt(CDbl(NI_Str(5).Remove(0, 10)))
                            Level = CInt(CDbl(NI_Str(6).Remove(0, 6)))
                            LevelLimit = CInt(CDbl(NI_Str(7).Remove(0, 11)))
                            ' The value goes through CDbl first, so "1" or "1.0" gives True and
                            ' "0" gives False.
                            SubPixelAccuracy = CBool(CDbl(NI_Str(8).Remove(0, 17)))
                            ' From here on, the string is assigned straight to the Integer or
                            ' Double field and converted implicitly. A text that is not numeric
                            ' throws instead of returning False.
                            Search_Top = NI_Str(9).Remove(0, 11)
                            Search_Left = NI_Str(10).Remove(0, 12)
                            Search_Width = NI_Str(11).Remove(0, 13)
                            Search_High = NI_Str(12).Remove(0, 12)
                            ' The 9 removed characters cover "Exposure:". The rest is converted
                            ' implicitly to Double.
                            Exposure = NI_Str(13).Remove(0, 9)
                            Gamma = NI_Str(14).Remove(0, 6)
                            Gain = NI_Str(15).Remove(0, 5)
                            ' GetString writes the Boolean as 1 or 0, and CInt then CBool turns
                            ' that back into True or False.
                            ErEN = CBool(CInt(NI_Str(16).Remove(0, 5)))
                            MorphologyEN = CBool(CInt(NI_Str(17).Remove(0, 13)))
                            DefaultEN = CBool(CInt(NI_Str(18).Remove(0, 10)))
                            ' The text after "Algorithm:" is converted implicitly into the
                            ' MatchingAlgorithm enum.
                            Algorithm = NI_Str(19).Remove(0, 10)
                            Return True
                        Else
                            Return False
                        End If
                    ' Covers any first field other than the marker, including input with no tab at
                    ' all.
                    Case Else
                        Return False
                End Select
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Builds the line that SetObj parses: the marker, then 19 label:value fields separated by
        ''' tabs, in a fixed order.
        ''' </summary>
        Public Function GetString() As String
            ' CInt(True) is -1 in Visual Basic, so Math.Abs makes Booleans serialize as 1 or 0.
            ' For example, SubPixelAccuracy True gives "SubPixelAccuracy:1", which SetObj reads
            ' back as True.
            Return "图形匹配" & vbTab & "X_Offset:" & X_Offset & vbTab & "Y_Offset:" & Y_Offset & vbTab & "MinScore:" & MinScore & vbTab & "RotationAngleRange:" & RotationAngleRange & vbTab & "SearchNum:" & SearchNum & vbTab & "Level:" & Level & vbTab & "LevelLimit:" & LevelLimit & vbTab & "SubPixelAccuracy:" & Math.Abs(CInt(SubPixelAccuracy)) & vbTab & "Search_Top:" & Search_Top & vbTab & "Search_Left:" & Search_Left & vbTab & "Search_Width:" & Search_Width & vbTab & "Search_High:" & Search_High & vbTab & "Exposure:" & Exposure & vbTab & "Gamma:" & Gamma & vbTab & "Gain:" & Gain & vbTab & "ErEN:" & Math.Abs(CInt(ErEN)) & vbTab & "MorphologyEN:" & Math.Abs(CInt(MorphologyEN)) & vbTab & "DefaultEN:" & Math.Abs(CInt(DefaultEN)) & vbTab & "Algorithm:" & Algorithm
        End Function
    End Structure
End Class
