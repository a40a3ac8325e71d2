''' <summary>
''' One board placement read from the import file. It records which board type sits where, along
''' with its size, rotation and side. Location, size and rotation are held as Double, unlike the
''' text fields of SOLRAZOComponent.
''' </summary>
Class SOLRAZOBoard
	
	
	Private mvarXLocation As Double
	Private mvarBoardType As String
	Private mvarID As String
	Private mvarYLocation As Double
	Private mvarRotation As Double
	Private mvarSide As String
	Private mvarXSize As Double
	Private mvarYSize As Double
	
	
	Public Property YSize() As Double
		Get
			' Every accessor here follows the same pattern. A runtime error is reported under "SOLRAZO
			' IMPORT" and the property then ends normally, so a failed get returns 0 or Nothing
			' instead of raising to the caller.
			On Error GoTo ErrHandler
			YSize = mvarYSize
			
			Exit Property
ErrHandler: 
			
			Call DisplayError("SOLRAZO IMPORT", "Board Get YSize")
		End Get
		Set(ByVal Value As Double)
			On Error GoTo ErrHandler
			mvarYSize = Value
			
			Exit Property
ErrHandler: 
			Call DisplayError("SOLRAZO IMPORT", "Board Set YSize")
		End Set
	End Property
	
	
	Public Property XSize() As Double
		Get
			On Error GoTo ErrHandler
	XSize = mvarXSize
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Board Get XSize")
		End Get
		Set(ByVal Value As Double)
	On Error GoTo ErrHandler
	mvarXSize = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Board Set XSize")
		End Set
	End Property
	
	
	Public Property Side() As String
		Get
			On Error GoTo ErrHandler
	Side = mvarSide
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Board Get Side")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarSide = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Board Set Side")
		End Set
	End Property
	
	
	Public Property Rotation() As Double
		Get
			On Error GoTo ErrHandler
	Rotation = mvarRotation
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Board Get Rotation")
		End Get
		Set(ByVal Value As Double)
	On Error GoTo ErrHandler
	mvarRotation = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Board Set Rotation")
		End Set
	End Property
	
	
	Public Property YLocation() As Double
		Get
			On Error GoTo ErrHandler
	YLocation = mvarYLocation
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Board Get Ylocation")
		End Get
		Set(ByVal Value As Double)
	On Error GoTo ErrHandler
	mvarYLocation = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Board Set Ylocation")
		End Set
	End Property
	
	
	''' <summary>
	''' RefDes reads and writes mvarID; there is no field of its own for it.
	''' </summary>
	Public Property RefDes() As String
		Get
			On Error GoTo ErrHandler
	RefDes = mvarID
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Board Get RefDes")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarID = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Board Set RefDes")
		End Set
	End Property
	
	
	Public Property BoardType() As String
		Get
			On Error GoTo ErrHandler
	BoardType = mvarBoardType
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Board Get Board Type")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarBoardType = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Board Set Board Type")
		End Set
	End Property
	
	
	Public Property XLocation() As Double
		Get
			On Error GoTo ErrHandler
	XLocation = mvarXLocation
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Board Get XLocation")
		End Get
		Set(ByVal Value As Double)
	On Error GoTo ErrHandler
	mvarXLocation = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Board Set XLocation")
		End Set
	End Property
End Class
