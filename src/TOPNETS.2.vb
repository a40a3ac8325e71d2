Option Strict Off
Option Explicit On
''' <summary>
''' Keeps net entries as SOLRAZONet records in a VB Collection, with 1-based indexes.
''' </summary>
Class TopNets
	Implements System.Collections.IEnumerable
	'local variable to hold collection
	Private mCol As Collection
	
	''' <summary>
	''' Unlike the pin lists, locations here are Double, not text. Errors are displayed and not
	''' raised, so the result may be Nothing.
	''' </summary>
	Public Function Add(ByRef NetName As String, ByRef PinName As String, ByRef XLocation As Double, ByRef YLocation As Double, Optional ByRef sKey As String = "") As SOLRAZONet
		'create a new object
		On Error GoTo AddErr
		
		Dim objNewMember As SOLRAZONet
		
		objNewMember = New SOLRAZONet
		
		'set the properties passed into the method
		
		objNewMember.NetName = NetName
		objNewMember.PinName = PinName
		objNewMember.XLocation = XLocation
		objNewMember.YLocation = YLocation
		
		' Keyed only for a non-empty sKey. A duplicate key fails, and the net is not added.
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
		Call DisplayError("SOLRAZO IMPORT", "Top Nets Add")
	End Function
	
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZONet
		Get
			'used when referencing an element in the collection
			'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
			On Error GoTo ItemErr
			
			' Position is 1-based. An invalid one shows an error and yields Nothing.
			Item = mCol.Item(vntIndexKey)
			
			Exit Property
			
			'
ItemErr: 
			Call DisplayError("SOLRAZO IMPORT", "Top Nets Get Item")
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
			Call DisplayError("SOLRAZO IMPORT", "Top Nets Get Count")
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		
		GetEnumerator = mCol.GetEnumerator
		
	End Function
	
	Public Sub Remove(ByRef vntIndexKey As Integer)
		'used when removing an element from the collection
		'Syntax: x.Remove(xyz)
		
		On Error GoTo RemoveErr
		' Later nets move down one index once an entry is removed.
		mCol.Remove(vntIndexKey)
		
		Exit Sub
		
		'
RemoveErr: 
		Call DisplayError("SOLRAZO IMPORT", "Top Nets Remove")
	End Sub
	
	Public Sub New()
		'creates the collection when this class is created
		mCol = New Collection
	End Sub
End Class
