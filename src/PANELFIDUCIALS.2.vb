Option Strict Off
Option Explicit On
''' <summary>
''' Keeps panel fiducials as SOLRAZOPin records in a VB Collection, with 1-based indexes.
''' </summary>
Class PanelFiducials
	Implements System.Collections.IEnumerable
	'local variable to hold collection
	Private mCol As Collection
	
	''' <summary>
	''' Every field arrives as text and is stored as given, with no checks. Errors are reported
	''' through DisplayError and not raised, so a failed add returns Nothing.
	''' </summary>
	Public Function Add(ByRef PinNumber As String, ByRef GeometryName As String, ByRef Rotation As String, ByRef Side As String, ByRef PinName As String, ByRef AccessSurface As String, ByRef NetName As String, ByRef NetPotential As String, ByRef PinFunction As String, ByRef PinDirection As String, ByRef XLoc As String, ByRef YLoc As String, ByRef XSize As String, ByRef YSize As String, ByRef PadShape As String, ByRef Technology As String, ByRef DrillSize As String, ByRef Comment As String, ByRef RefDes As String, Optional ByRef sKey As String = "") As SOLRAZOPin
		'create a new object
		On Error GoTo AddErr
		
		Dim objNewMember As SOLRAZOPin
		
		objNewMember = New SOLRAZOPin
		
		With objNewMember
			.RefDes = RefDes
			.GeometryName = GeometryName
			.XLoc = XLoc
			.YLoc = YLoc
			.Rotation = Rotation
			.Side = Side
			.Comment = Comment
		End With
		
		
		'Set the properties passed into the method
		objNewMember.PinNumber = PinNumber
		objNewMember.Rotation = Rotation
		objNewMember.Side = Side
		objNewMember.PinNumber = PinNumber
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
		
		' A key is only set when sKey is non-empty. A duplicate key raises an error, and the
		' member is then not added.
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
		Call DisplayError("SOLRAZO IMPORT", "Panel Fiducials Add")
	End Function
	
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZOPin
		Get
			'used when referencing an element in the collection
			'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
			On Error GoTo ItemErr
			
			' Lookup is by 1-based position only. An index that is out of range shows an error and
			' returns Nothing.
			Item = mCol.Item(vntIndexKey)
			
			Exit Property
			
			'
ItemErr: 
			Call DisplayError("SOLRAZO IMPORT", "Panel Fiducials Get Item")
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
			Call DisplayError("SOLRAZO IMPORT", "Panel Fiducials Get Count")
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		
		GetEnumerator = mCol.GetEnumerator
		
	End Function
	
	Public Sub Remove(ByRef vntIndexKey As Integer)
		'used when removing an element from the collection
		'Syntax: x.Remove(xyz)
		
		On Error GoTo RemoveErr
		' Removing an item shifts every later item down by one position.
		mCol.Remove(vntIndexKey)
		
		Exit Sub
		
		'
RemoveErr: 
		Call DisplayError("SOLRAZO IMPORT", "Panel Fiducials Remove")
	End Sub
	
	Public Sub New()
		'creates the collection when this class is created
		mCol = New Collection
	End Sub
End Class
