''' <summary>
''' Holds two coordinate pairs (X1, Y1 and X2, Y2), two more pairs with the _p suffix, a value C and
''' two completion flags. Each value sits in its own LockDouble or LockBoolean holder, and the
''' public properties read and write it through that holder's Value. Init resets the record and Copy
''' transfers it into another instance. Neither of them touches C, so C keeps whatever value was
''' last set.
''' </summary>
<Serializable>
Public Class CCDPosition
    ''' <summary>
    ''' Every holder is created with the instance, so the properties can be used without a null
    ''' check; the fields hold the holders, not the numbers themselves.
    ''' </summary>
    Private X1_Temp As LockDouble = New LockDouble
    Private Y1_Temp As LockDouble = New LockDouble
    Private X2_Temp As LockDouble = New LockDouble
    Private Y2_Temp As LockDouble = New LockDouble
    Private X1_p_Temp As LockDouble = New LockDouble
    Private Y1_p_Temp As LockDouble = New LockDouble
    Private X2_p_Temp As LockDouble = New LockDouble
    Private Y2_p_Temp As LockDouble = New LockDouble
    ''' <summary>
    ''' C has no counterpart in Init or Copy, so it survives a reset and must be carried over
    ''' separately when it is needed.
    ''' </summary>
    Private C_Temp As LockDouble = New LockDouble

    Private Complete1_Temp As LockBoolean = New LockBoolean
    Private Complete2_Temp As LockBoolean = New LockBoolean

    Public Property X1() As Double
        Get
            Return X1_Temp.Value
        End Get
        Set(ByVal value As Double)
            X1_Temp.Value = value
        End Set
    End Property

    Public Property Y1() As Double
        Get
            Return Y1_Temp.Value
        End Get
        Set(ByVal value As Double)
            Y1_Temp.Value = value
        End Set
    End Property

    Public Property X2() As Double
        Get
            Return X2_Temp.Value
        End Get
        Set(ByVal value As Double)
            X2_Temp.Value = value
        End Set
    End Property

    Public Property Y2() As Double
        Get
            Return Y2_Temp.Value
        End Get
        Set(ByVal value As Double)
            Y2_Temp.Value = value
        End Set
    End Property

    Public Property X1_p() As Double
        Get
            Return X1_p_Temp.Value
        End Get
        Set(ByVal value As Double)
            X1_p_Temp.Value = value
        End Set
    End Property

    Public Property Y1_p() As Double
        Get
            Return Y1_p_Temp.Value
        End Get

        Set(ByVal value As Double)
            Y1_p_Temp.Value = value
        End Set
    End Property

    Public Property X2_p() As Double
        Get
            Return X2_p_Temp.Value
        End Get
        Set(ByVal value As Double)
            X2_p_Temp.Value = value
        End Set
    End Property

    Public Property Y2_p() As Double
        Get
            Return Y2_p_Temp.Value
        End Get
        Set(ByVal value As Double)
            Y2_p_Temp.Value = value
        End Set
    End Property

    Public Property C() As Double
        Get
            Return C_Temp.Value
        End Get
        Set(ByVal value As Double)
            C_Temp.Value = value
        End Set
    End Property

    Public Property Complete1() As Boolean
        Get
            Return Complete1_Temp.Value
        End Get
        Set(ByVal value As Boolean)
            Complete1_Temp.Value = value
        End Set
    End Property

    Public Property Complete2() As Boolean
        Get
            Return Complete2_Temp.Value
        End Get
        Set(ByVal value As Boolean)
            Complete2_Temp.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Sets all eight coordinates to 0 and both Complete flags to False through the properties,
    ''' while C keeps its current value.
    ''' </summary>
    Public Sub Init()
        Me.X1 = 0
        Me.Y1 = 0
        Me.X2 = 0
        Me.Y2 = 0

        Me.X1_p = 0
        Me.Y1_p = 0
        Me.X2_p = 0
        Me.Y2_p = 0

        Me.Complete1 = False
        Me.Complete2 = False

    End Sub

    ''' <summary>
    ''' Writes this instance's values field by field into the existing Data object rather than
    ''' replacing the reference, so Data must already be constructed; C is not copied, and Data
    ''' keeps its own C.
    ''' </summary>
    Public Sub Copy(ByRef Data As CCDPosition)
        Data.X1 = Me.X1
        Data.Y1 = Me.Y1
        Data.X2 = Me.X2
        Data.Y2 = Me.Y2

        Data.X1_p = Me.X1_p
        Data.Y1_p = Me.Y1_p
        Data.X2_p = Me.X2_p
        Data.Y2_p = Me.Y2_p

        Data.Complete1 = Me.Complete1
        Data.Complete2 = Me.Complete2
    End Sub

End Class
