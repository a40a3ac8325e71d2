''' <summary>
''' Holds one net entry with a pin name and a Double X/Y position; the common-net searches match on
''' NetName and measure distance from XLocation and YLocation. Every accessor traps runtime errors
''' and reports them through DisplayError with a tag naming the property and direction.
''' </summary>
Friend Class SOLRAZONet

    'local variable(s) to hold property value(s)
    Private mvarNetName As String
    Private mvarPinName As String
    Private mvarXLocation As Double
    Private mvarYLocation As Double
    ''' <summary>
    ''' Integer sequence number, 0 until assigned.
    ''' </summary>
    Private mvarOptomizeSequence As Integer

    Public Property OptomizeSequence() As Integer
        Get
            ' If the read fails, the handler reports it and Exit Property returns the Integer
            ' default of 0.
            On Error GoTo EH

            OptomizeSequence = mvarOptomizeSequence

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Optomize Sequence")
            Exit Property
        End Get
        Set(ByVal val As Integer)
            ' A failed assignment is reported and the field keeps its previous value.
            On Error GoTo EH


            mvarOptomizeSequence = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Optomize Sequence")
        End Set
    End Property

    ''' <summary>
    ''' Stored as Double, unlike the text coordinates on SOLRAZOPin, so the spacing test can subtract
    ''' the values directly.
    ''' </summary>
    Public Property YLocation() As Double
        Get
            On Error GoTo EH

            YLocation = mvarYLocation

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Y Location")
            Exit Property
        End Get
        Set(ByVal val As Double)
            On Error GoTo EH


            mvarYLocation = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Y Location")
        End Set
    End Property

    Public Property XLocation() As Double
        Get
            On Error GoTo EH

            XLocation = mvarXLocation

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get X Location")
            Exit Property
        End Get
        Set(ByVal val As Double)
            On Error GoTo EH


            mvarXLocation = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let X Location")
        End Set
    End Property

    Public Property PinName() As String
        Get
            On Error GoTo EH
            PinName = mvarPinName
            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Pin Name")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH
            mvarPinName = val
            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Pin Name")
        End Set
    End Property

    ''' <summary>
    ''' Compared with the = operator against the common net name, so the exact stored text decides a
    ''' match.
    ''' </summary>
    Public Property NetName() As String
        Get
            On Error GoTo EH

            NetName = mvarNetName

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Get Net Name")
            Exit Property
        End Get
        Set(ByVal val As String)
            On Error GoTo EH

            mvarNetName = val

            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "SOLRAZO Net Let Net Name")
        End Set
    End Property

End Class
