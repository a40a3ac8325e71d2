''' <summary>
''' Ordered, 1-based list of SOLRAZOBoard placements, one per BOARD line of the file, held in a VB
''' Collection.
''' </summary>
Class Boards

    ''' <summary>
    ''' The VB Collection is 1-based. Items added without a key are reached only by position.
    ''' </summary>
    Private mCol As Collection

    ''' <summary>
    ''' The ByRef arguments are only read. If the key is already in use, Collection.Add fails;
    ''' DisplayError reports it and the function returns Nothing.
    ''' </summary>
    Public Function Add(ByRef XLocation As Double, ByRef BoardType As String, ByRef RefDes As String, ByRef YLocation As Double, ByRef Rotation As Double, ByRef Side As String, ByRef XSize As Double, ByRef YSize As Double, Optional ByRef sKey As String = "") As SOLRAZOBoard
        'create a new object
        On Error GoTo AllErrors
        Dim objNewMember As SOLRAZOBoard
        objNewMember = New SOLRAZOBoard
        'set the properties passed into the method
        objNewMember.XLocation = XLocation
        objNewMember.BoardType = BoardType
        objNewMember.RefDes = RefDes
        objNewMember.YLocation = YLocation
        objNewMember.Rotation = Rotation
        objNewMember.Side = Side
        objNewMember.XSize = XSize
        objNewMember.YSize = YSize
        'add to the collection
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sKey)
        End If
        'return the object created
        Add = objNewMember
        ' Clearing the local leaves the returned reference untouched.
        objNewMember = Nothing
        Exit Function
AllErrors:       DisplayError("SOLRAZO IMPORT", "Boards Add")
    End Function

    ''' <summary>
    ''' A position outside 1 to Count fails in Collection.Item. DisplayError reports it and Nothing
    ''' is returned.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZOBoard
        Get
            On Error GoTo AllErrors
            Item = mCol.Item(vntIndexKey)
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Boards Get Item")
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            On Error GoTo AllErrors
            Count = mCol.Count()
            Exit Property
AllErrors:       DisplayError("SOLRAZO IMPORT", "Boards Get Count")
        End Get
    End Property

    ''' <summary>
    ''' Removing an item shifts every later item down one position, so indexes held by callers move.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Integer)
        On Error GoTo AllErrors
        mCol.Remove(vntIndexKey)
        Exit Sub
AllErrors:       DisplayError("SOLRAZO IMPORT", "Boards Remove")
    End Sub

    Public Sub New()
        mCol = New Collection
    End Sub

End Class
