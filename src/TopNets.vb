''' <summary>
''' Ordered, 1-based list of SOLRAZONet records, each pairing a net name and pin name with a numeric X/Y
''' location, held in a VB Collection.
''' </summary>
Class TopNets
    Implements System.Collections.IEnumerable

    Private mCol As Collection
    ''' <summary>
    ''' Unlike the pin lists, the locations are passed as Double and stored without conversion. A
    ''' repeated non-empty sKey makes the add fail with an error message and a return of Nothing.
    ''' </summary>
    Public Function Add(ByRef NetName As String, ByRef PinName As String, ByRef XLocation As Double, ByRef YLocation As Double, Optional ByRef sKey As String = "") As SOLRAZONet
        'create a new object
        On Error GoTo AllErrors
        Dim objNewMember As SOLRAZONet
        objNewMember = New SOLRAZONet
        'set the properties passed into the method
        objNewMember.NetName = NetName
        objNewMember.PinName = PinName
        objNewMember.XLocation = XLocation
        objNewMember.YLocation = YLocation
        'add to the collection
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sKey)
        End If
        'return the object created
        Add = objNewMember
        objNewMember = Nothing
        Exit Function
AllErrors:       DisplayError("SOLRAZO IMPORT", "Top Nets Add")
    End Function

    ''' <summary>
    ''' Index 1 is the first net added. Values outside 1 to Count show an error and return Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZONet
        Get
            On Error GoTo AllErrors
            Item = mCol.Item(vntIndexKey)
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Top Nets Get Item")
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            On Error GoTo AllErrors
            Count = mCol.Count()
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Top Nets Get Count")
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator()
    End Function

    ''' <summary>
    ''' Nets after the removed one shift down one position. A bad index shows an error and leaves
    ''' the list unchanged.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Integer)
        On Error GoTo AllErrors
        mCol.Remove(vntIndexKey)
        Exit Sub
AllErrors:       DisplayError("SOLRAZO IMPORT", "Top Nets Remove")
    End Sub

    Public Sub New()
        ' Created here so mCol exists before any other member runs.
        mCol = New Collection
    End Sub

End Class
