Option Strict Off
Option Explicit On
''' <summary>
''' Keeps probes as SOLRAZOPin records in a VB Collection, with 1-based indexes.
''' </summary>
Class Probes
	Implements System.Collections.IEnumerable
	'local variable to hold collection
	Private mCol As Collection
	
	''' <summary>
	''' Each field is set once from the passed strings, unvalidated. Errors are reported, not
	''' raised, so callers can receive Nothing.
	''' </summary>
	Public Function Add(ByRef PinNumber As String, ByRef GeometryName As String, ByRef Rotation As String, ByRef Side As String, ByRef PinName As String, ByRef AccessSurface As String, ByRef NetName As String, ByRef NetPotential As String, ByRef PinFunction As String, ByRef PinDirection As String, ByRef XLoc As String, ByRef YLoc As String, ByRef XSize As String, ByRef YSize As String, ByRef PadShape As String, ByRef Technology As String, ByRef DrillSize As String, ByRef Comment As String, ByRef RefDes As String, Optional ByRef sKey As String = "") As SOLRAZOPin
		'create a new object
		On Error GoTo AddErr
		
		Dim objNewMember As SOLRAZOPin
		
		objNewMember = New SOLRAZOPin
		
		'set the properties passed into the method
		
		objNewMember.PinNumber = PinNumber
		objNewMember.GeometryName = GeometryName
		objNewMember.Rotation = Rotation
		objNewMember.Side = Side
		objNewMember.PinName = PinName
		objNewMember.AccessSurface = AccessSurface
		objNewMember.NetName = NetName
		objNewMember.NetPotential = NetPotential
		objNewMember.PinFunction = PinFunction
		objNewMember.PinDirection = PinDirection
		objNewMember.XLoc = XLoc
		objNewMember.YLoc = YLoc
		objNewMember.XSize = XSize
		objNewMember.YSize = YSize
		objNewMember.PadShape = PadShape
		objNewMember.Technology = Technology
		objNewMember.DrillSize = DrillSize
		objNewMember.Comment = Comment
		objNewMember.RefDes = RefDes
		
		' Keyed only when sKey is non-empty. A duplicate key makes the add fail, and no probe is
		' stored.
		If Len(sKey) = 0 Then
			mCol.Add(objNewMember)
		Else
			mCol.Add(objNewMember, sKey)
		End If
		
		'return the object created
		Add = objNewMember
		objNewMember = Nothing
		
		
		Exit Function
		
		'
AddErr: 
		Call DisplayError("SOLRAZO IMPORT", "Probes Add")
	End Function
	
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZOPin
		Get
			'used when referencing an element in the collection
			'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
			On Error GoTo ItemErr
			
			' The 1-based index must lie within 1..Count. Otherwise an error is shown and Nothing
			' returned.
			Item = mCol.Item(vntIndexKey)
			
			Exit Property
			
			'
ItemErr: 
			Call DisplayError("SOLRAZO IMPORT", "Probes Get Item")
		End Get
	End Property
	
	Public ReadOnly Property Count() As Integer
		Get
			'used when retrieving the number of elements in the
			'collection. Syntax: Debug.Print x.Count
			On Error GoTo CountErr
			
			Count = mCol.Count
			
			Exit Property
			
			'
CountErr: 
			Call DisplayError("SOLRAZO IMPORT", "Probes Get Count")
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		
		GetEnumerator = mCol.GetEnumerator
		
	End Function
	
	Public Sub Remove(ByRef vntIndexKey As Integer)
		'used when removing an element from the collection
		'Syntax: x.Remove(xyz)
		
		On Error GoTo RemoveErr
		' Removing a probe renumbers those after it downward by one.
		mCol.Remove(vntIndexKey)
		
		Exit Sub
		
		'
RemoveErr: 
		Call DisplayError("SOLRAZO IMPORT", "Probes Remove")
	End Sub
	
	Public Sub New()
		'creates the collection when this class is created
		mCol = New Collection
	End Sub
End Class
