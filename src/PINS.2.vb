Option Strict Off
Option Explicit On
''' <summary>
''' Keeps component pins as SOLRAZOPin records in a VB Collection, with 1-based indexes.
''' </summary>
Class Pins
	Implements System.Collections.IEnumerable
	'local variable to hold collection
	Private mCol As Collection
	
	''' <summary>
	''' Fields are stored as given strings and nothing is parsed. Failures are shown through
	''' DisplayError, and Nothing is returned instead of a pin.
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
		
		' Adds without a key when sKey is empty. A key already in use raises an error and skips
		' the add.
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
		Call DisplayError("SOLRAZO IMPORT", "Pins Add")
	End Function
	
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZOPin
		Get
			'used when referencing an element in the collection
			'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
			On Error GoTo ItemErr
			
			' Reads by 1-based position. An invalid position gives an error message and Nothing.
			Item = mCol.Item(vntIndexKey)
			
			Exit Property
			
			'
ItemErr: 
			Call DisplayError("SOLRAZO IMPORT", "Pins Get Item")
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
			Call DisplayError("SOLRAZO IMPORT", "Pins Get Count")
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		
		GetEnumerator = mCol.GetEnumerator
		
	End Function
	
	Public Sub Remove(ByRef vntIndexKey As Integer)
		'used when removing an element from the collection
		'Syntax: x.Remove(xyz)
		
		On Error GoTo RemoveErr
		' Every pin after the removed one shifts down one index.
		mCol.Remove(vntIndexKey)
		
		Exit Sub
		
		'
RemoveErr: 
		Call DisplayError("SOLRAZO IMPORT", "Pins Remove")
	End Sub
	
	Public Sub New()
		'creates the collection when this class is created
		mCol = New Collection
	End Sub
	
End Class
