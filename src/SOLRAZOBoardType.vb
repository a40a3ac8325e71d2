''' <summary>
''' Groups everything that belongs to one board design under a BoardID: its components, vias, test
''' points, fiducials, holes and probes, each held as its own collection object. Every collection
''' getter creates an empty collection on first read and keeps it, so callers can add items straight
''' through the property without assigning one first. A setter replaces the held collection with the
''' caller's reference, which both then share.
''' </summary>
Class SOLRAZOBoardType
	
	
	''' <summary>
	''' Unlike the collections, BoardID has no default and reads back as Nothing until it is set.
	''' </summary>
	Private mvarBoardID As String
	Private mvarComponents As Components
	Private mvarVias As Vias
	Private mvarTestPoints As TestPoints
	Private mvarFiducials As Fiducials
	Private mvarHoles As Holes
	Private mvarProbes As Probes
	
	
	Public Property Probes() As Probes
		Get
			On Error GoTo ErrHandler
     ' Lazy creation: the first read builds an empty Probes and every later read returns that same
     ' instance, so items added through one read are seen by the next; the other collection
     ' getters below follow the same pattern.
     If mvarProbes Is Nothing Then
    mvarProbes = New Probes
     End If
   Probes = mvarProbes
   
	Exit Property
	' If creation fails, the handler runs and this getter returns Nothing rather than an empty
	' collection.
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Get Probes")
		End Get
		Set(ByVal Value As Probes)
	On Error GoTo ErrHandler
	' Assigning Nothing here acts as a reset, because the next read then builds a fresh empty
	' Probes.
	mvarProbes = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Set Probes")
		End Set
	End Property
	
	
	Public Property Holes() As Holes
		Get
			On Error GoTo ErrHandler
     If mvarHoles Is Nothing Then
    mvarHoles = New Holes
     End If
   Holes = mvarHoles
   
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Get Holes")
		End Get
		Set(ByVal Value As Holes)
	On Error GoTo ErrHandler
	mvarHoles = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Set Holes")
		End Set
	End Property
	
	
	Public Property Fiducials() As Fiducials
		Get
			On Error GoTo ErrHandler
     If mvarFiducials Is Nothing Then
    mvarFiducials = New Fiducials
     End If
   Fiducials = mvarFiducials
   
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Get Fiducials")
		End Get
		Set(ByVal Value As Fiducials)
	On Error GoTo ErrHandler
	mvarFiducials = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Set Fiducials")
		End Set
	End Property
	
	
	Public Property TestPoints() As TestPoints
		Get
			On Error GoTo ErrHandler
     If mvarTestPoints Is Nothing Then
    mvarTestPoints = New TestPoints
     End If
     TestPoints = mvarTestPoints
     
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Get Test Points")
	        
		End Get
		Set(ByVal Value As TestPoints)
	On Error GoTo ErrHandler
	mvarTestPoints = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Set Test Points")
		End Set
	End Property
	
	
	Public Property Vias() As Vias
		Get
			On Error GoTo ErrHandler
     ' Same lazy creation as Probes; a Vias collection set from outside is returned as is and is
     ' not rebuilt.
     If mvarVias Is Nothing Then
    mvarVias = New Vias
     End If
     Vias = mvarVias
     
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Get Vias")
		End Get
		Set(ByVal Value As Vias)
	On Error GoTo ErrHandler
	mvarVias = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Set Vias")
		End Set
	End Property
	
	
	Public Property Components() As Components
		Get
			On Error GoTo ErrHandler
      If mvarComponents Is Nothing Then
     mvarComponents = New Components
      End If
      Components = mvarComponents
      
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Get Components")
		End Get
		Set(ByVal Value As Components)
	On Error GoTo ErrHandler
	mvarComponents = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Set Components")
		End Set
	End Property
	
	
	Public Property BoardID() As String
		Get
			On Error GoTo ErrHandler
	BoardID = mvarBoardID
	        
	Exit Property
	ErrHandler: 
	
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Get Board ID")
		End Get
		Set(ByVal Value As String)
	On Error GoTo ErrHandler
	mvarBoardID = Value
	
	Exit Property
	ErrHandler: 
	Call DisplayError("SOLRAZO IMPORT", "Boards Type Let Board ID")
		End Set
	End Property
	
	
	
End Class
