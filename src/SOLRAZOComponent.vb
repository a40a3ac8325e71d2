''' <summary>
''' Holds the data for one component taken from the import: reference designator, part and package
''' details, placement, tolerances, a comment, a pin collection and a sequence number. Apart from
''' the pins and the sequence number, every value is kept as the String it was given, so this class
''' does no parsing, unit handling or range checking. The pin collection is created empty on first
''' read, so callers can add pins through the property without assigning one first.
''' </summary>
Class SOLRAZOComponent
	
	
	''' <summary>
	''' Created on the first read of Pins, so it stays Nothing only until something reads the
	''' property.
	''' </summary>
	Private mvarPins As Pins
	Private mvarRefDes As String
	Private mvarDeviceClass As String
	Private mvarGeometryName As String
	Private mvarPartNumber As String
	Private mvarBoundaryScan As String
	Private mvarPackage As String
	Private mvarValue As String
	''' <summary>
	''' PTol and NTol are separate text fields, and nothing in this class checks one against the
	''' other.
	''' </summary>
	Private mvarPTol As String
	Private mvarNTol As String
	''' <summary>
	''' Held as text and not derived from the Pins collection; nothing in this class keeps it in
	''' step with how many pins were added.
	''' </summary>
	Private mvarNumberOfPins As String
	''' <summary>
	''' Coordinates are stored as given, so "12.5" stays the string "12.5"; an unset one reads back
	''' as Nothing, not 0 as on SOLRAZOBoard.
	''' </summary>
	Private mvarXLoc As String
	Private mvarYLoc As String
	Private mvarRotation As String
	Private mvarSide As String
	Private mvarHeight As String
	Private mvarTest As String
	Private mvarComment As String
	''' <summary>
	''' The only numeric field; it reads 0 until set, so an unset sequence and an explicit 0 look
	''' the same.
	''' </summary>
	Private mvarOptomizeSequence As Integer
	
	
	Public Property OptomizeSequence() As Integer
		Get
			On Error GoTo ErrHandler
	OptomizeSequence = mvarOptomizeSequence
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Optomize Sequence")
		End Get
		Set(ByVal Value As Integer)
	On Error GoTo ErrHandler
	' The argument is converted to Integer before the setter runs, so an out-of-range value such
	' as 3000000000 passed as a Long raises an overflow at the call site and never reaches this
	' handler.
	mvarOptomizeSequence = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Optomize Sequence")
		End Set
	End Property
	
	
	Public Property Comment() As String
		Get
			On Error GoTo ErrHandler
	Comment = mvarComment
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Comment")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarComment = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Comment")
		End Set
	End Property
	
	
	Public Property Test() As String
		Get
			On Error GoTo ErrHandler
	Test = mvarTest
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Test")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarTest = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Test")
		End Set
	End Property
	
	
	Public Property Height() As String
		Get
			On Error GoTo ErrHandler
	' Stored as text like the placement fields, with no unit or numeric check.
	Height = mvarHeight
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Height")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarHeight = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Height")
		End Set
	End Property
	
	
	Public Property Side() As String
		Get
			On Error GoTo ErrHandler
	Side = mvarSide
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Side")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarSide = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Side")
		End Set
	End Property
	
	
	Public Property Rotation() As String
		Get
			On Error GoTo ErrHandler
	' Returned as the same text that was set, with no normalising, so "90" and "90.0" stay
	' different values.
	Rotation = mvarRotation
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Rotation")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarRotation = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Rotation")
		End Set
	End Property
	
	
	Public Property YLoc() As String
		Get
			On Error GoTo ErrHandler
	YLoc = mvarYLoc
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Y Loc")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarYLoc = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Y Loc")
		End Set
	End Property
	
	
	Public Property XLoc() As String
		Get
			On Error GoTo ErrHandler
	XLoc = mvarXLoc
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get X Loc")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarXLoc = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let X Loc")
		End Set
	End Property
	
	
	Public Property NumberOfPins() As String
		Get
			On Error GoTo ErrHandler
	NumberOfPins = mvarNumberOfPins
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Number Of Pins")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarNumberOfPins = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Number Of Pins")
		End Set
	End Property
	
	
	Public Property NTol() As String
		Get
			On Error GoTo ErrHandler
	NTol = mvarNTol
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get N Tol")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarNTol = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let N Tol")
		End Set
	End Property
	
	
	Public Property PTol() As String
		Get
			On Error GoTo ErrHandler
	PTol = mvarPTol
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get P Tol")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarPTol = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let P Tol")
		End Set
	End Property
	
	
	Public Property Value() As String
		Get
			On Error GoTo ErrHandler
	' Inside Get, the bare name Value is the property's return value, so this line sets what the
	' getter returns.
	Value = mvarValue
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Value")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	' Inside Set, the parameter named Value shadows the property, so this stores the argument and
	' does not call the property again.
	mvarValue = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Value")
		End Set
	End Property
	
	
	Public Property Package() As String
		Get
			On Error GoTo ErrHandler
	Package = mvarPackage
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Package")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarPackage = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Package")
		End Set
	End Property
	
	
	Public Property BoundaryScan() As String
		Get
			On Error GoTo ErrHandler
	BoundaryScan = mvarBoundaryScan
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Boundary Scan")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarBoundaryScan = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Boundary Scan")
		End Set
	End Property
	
	
	Public Property PartNumber() As String
		Get
			On Error GoTo ErrHandler
	PartNumber = mvarPartNumber
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Part Number")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarPartNumber = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Part Number")
		End Set
	End Property
	
	
	Public Property GeometryName() As String
		Get
			On Error GoTo ErrHandler
	GeometryName = mvarGeometryName
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Geometry Name")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarGeometryName = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Geometry Name")
		End Set
	End Property
	
	
	Public Property DeviceClass() As String
		Get
			On Error GoTo ErrHandler
	DeviceClass = mvarDeviceClass
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Device Class")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarDeviceClass = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Device Class")
		End Set
	End Property
	
	
	Public Property RefDes() As String
		Get
			On Error GoTo ErrHandler
	RefDes = mvarRefDes
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Ref Des")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarRefDes = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Ref Des")
		End Set
	End Property
	
	
	Public Property Pins() As Pins
		Get
			On Error GoTo ErrHandler
    ' The first read builds an empty Pins and later reads return the same instance, so pins added
    ' through one read stay visible on the next.
    If mvarPins Is Nothing Then
    mvarPins = New Pins
    End If
    
   Pins = mvarPins
	Exit Property
	ErrHandler: 
	
	' If creation fails, the handler runs and the getter returns Nothing instead of an empty
	' collection.
	Call DisplayError("SOLRAZO IMPORT", "Boards Let Pins")
		End Get
		Set(ByVal Value As Pins)
	On Error GoTo ErrHandler
	' Stores the caller's reference, so later changes through either side are shared; assigning
	' Nothing makes the next read build a new empty Pins.
	mvarPins = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Get Pins")
		End Set
	End Property
	
	
End Class
